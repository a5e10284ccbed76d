Imports DiscUtils

' Stand-in for the program's file-system engine, which no part of src/ holds: it hands the
' reading of FAT and NTFS to DiscUtils, through a Stream over the range's sectors, and builds
' the found tree (uz.FolderEntry / uz.FileEntry) from what DiscUtils gives.
Friend Module FileSystemEngine

    ''' <summary>The root folder of the file system in range, or Nothing when none is recognised.</summary>
    Friend Function ReadVolume(ByVal range As LayoutItem, ByVal volume As Integer, ByRef type As FileSystems.FsType) As FolderEntry
        Dim stream As New LayoutItemStream(range)
        Dim fileSystem As DiscFileSystem
        If Fat.FatFileSystem.Detect(stream) Then
            fileSystem = New Fat.FatFileSystem(stream)
            type = FileSystems.FsType.FAT
        ElseIf Ntfs.NtfsFileSystem.Detect(stream) Then
            fileSystem = New Ntfs.NtfsFileSystem(stream)
            type = FileSystems.FsType.NTFS
        Else
            Return Nothing
        End If
        Dim root As New FolderEntry(range.ToString(), Nothing, volume)
        AddFolder(fileSystem, fileSystem.Root, root)
        Return root
    End Function

    Private Sub AddFolder(ByVal fileSystem As DiscFileSystem, ByVal folder As DiscDirectoryInfo, ByVal entry As FolderEntry)
        For Each file As DiscFileInfo In folder.GetFiles()
            EventPump.DoEvents()
            Dim offset As Long = 0
            ' DiscUtils gives every extent of the file, but only the first one's start is kept as
            ' the offset; a file with no extents keeps 0.
            For Each extent As Streams.StreamExtent In CType(fileSystem, IClusterBasedFileSystem).PathToExtents(file.FullName)
                offset = extent.Start
                Exit For
            Next
            Dim found As New FileEntry(file.Name, file.Length, entry, entry.VolumeIndex, offset)
            found.Created = file.CreationTime
            found.Modified = file.LastWriteTime
            found.Accessed = file.LastAccessTime
        Next
        For Each subfolder As DiscDirectoryInfo In folder.GetDirectories()
            If CancellationCheck.IsCancelled() Then Return
            Dim child As New FolderEntry(subfolder.Name, entry, entry.VolumeIndex)
            child.Created = subfolder.CreationTime
            child.Modified = subfolder.LastWriteTime
            AddFolder(fileSystem, subfolder, child)
        Next
    End Sub

    ''' <summary>A read-only Stream over an item's bytes.</summary>
    Private NotInheritable Class LayoutItemStream
        Inherits IO.Stream
        Private ReadOnly _item As LayoutItem
        Private _position As Long

        Friend Sub New(ByVal item As LayoutItem)
            _item = item
        End Sub

        Public Overrides ReadOnly Property CanRead As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CanSeek As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CanWrite As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property Length As Long
            Get
                Return _item.Capacity
            End Get
        End Property

        Public Overrides Property Position As Long
            Get
                Return _position
            End Get
            Set(ByVal value As Long)
                _position = value
            End Set
        End Property

        Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            Dim got As Integer = _item.ReadAt(_position, buffer, offset, CInt(Math.Max(0, Math.Min(count, Length - _position))))
            _position += got
            Return got
        End Function

        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As IO.SeekOrigin) As Long
            Select Case origin
                Case IO.SeekOrigin.Begin : _position = offset
                Case IO.SeekOrigin.Current : _position += offset
                Case Else : _position = Length + offset
            End Select
            Return _position
        End Function

        Public Overrides Sub Flush()
        End Sub

        Public Overrides Sub SetLength(ByVal value As Long)
            Throw New NotSupportedException()
        End Sub

        Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
            Throw New NotSupportedException()
        End Sub
    End Class
End Module
