''' <summary>The state of a scan and the volumes it found.</summary>
Friend Class VolumeContext
    Friend Shared Current As VolumeContext
    ''' <summary>The user agreed to reset the scan state.</summary>
    Friend Shared gkj As Boolean
    ''' <summary>A scan runs.</summary>
    Friend Shared gki As Boolean
    ''' <summary>The last scan was stopped before its end.</summary>
    Friend Shared gkh As Boolean
    ''' <summary>The stopped scan may be resumed.</summary>
    Friend Shared gjz As Boolean
    ''' <summary>Fraction of the scan done, 0 to 1.</summary>
    Friend Shared gkf As Double
    ''' <summary>Files and file systems found.</summary>
    Friend Shared gjs As Integer
    Friend Shared gjt As Integer
    ''' <summary>The source scanned.</summary>
    Friend Shared gja As LayoutItem
    ''' <summary>The volumes that FileEntry.bhn indexes.</summary>
    Friend Shared gjc As New List(Of LayoutItem)
    Friend Shared gkg As New Object
    ''' <summary>Bytes recovered, bytes to recover, and files recovered.</summary>
    Friend Shared gkk As Long
    Friend Shared gkm As Long
    Friend Shared gkl As Long

    ''' <summary>
    ''' Finds the partitions of a source, then reads the file systems in them, or in the whole
    ''' source when none is found, handing each volume's root folder to found as it is read.
    ''' </summary>
    Friend Shared Sub Scan(ByVal source As LayoutItem, ByVal found As Action(Of FolderEntry))
        Current = New VolumeContext()
        gja = source
        gjc.Clear()
        DiskInfo.Clear()
        uk.gmj.Clear()
        gjs = 0
        gjt = 0
        gkf = 0
        ul.gmq = 0
        jy.dtx = 0
        jy.dty = 0
        jy.dtz = 0
        ul.gnf()
        gki = True
        Try
            Dim sources As New List(Of LayoutItem) From {source}
            Dim ranges As List(Of LayoutItem) = PartitionScanner.ScanPartitionSectors(sources, New List(Of LayoutItem), False).Concat(
                PartitionScanner.CollectGptEntries(sources, New List(Of LayoutItem))).Concat(PartitionScanner.ScanApmPartitions(sources)).ToList()
            PartitionScanner.RemoveDuplicates(ranges)
            If ranges.Count = 0 Then ranges.Add(source)
            For i As Integer = 0 To ranges.Count - 1
                If CancellationCheck.IsCancelled() Then Exit For
                Dim type As FileSystems.FsType
                Dim root As FolderEntry = FileSystemEngine.ReadVolume(ranges(i), gjc.Count, type)
                If root IsNot Nothing Then
                    gjc.Add(ranges(i))
                    DiskInfo.Add(type)
                    gjt += 1
                    Tally(root)
                    uk.FindGroups(root)
                    found(root)
                End If
                gkf = (i + 1) / ranges.Count
                ul.gmq = CLng(gkf * source.SectorCount)
            Next
        Finally
            gkh = CancellationCheck.IsCancelled()
            gki = False
        End Try
    End Sub

    Private Shared Sub Tally(ByVal folder As FolderEntry)
        For Each entry As FileEntry In folder.__n84ba479adf95a5e15d9e507a
            If TypeOf entry Is FolderEntry Then
                jy.dtx += 1
                Tally(CType(entry, FolderEntry))
            Else
                jy.dty += 1
                jy.dtz += entry.fdx
                gjs += 1
            End If
        Next
    End Sub
End Class
