Imports System.IO
Imports System.Runtime.InteropServices

' Stand-in for the kernel32 file calls (CreateFile, WriteFile, CloseHandle, GetDiskFreeSpaceEx),
' which can't be had here: the same calls done with managed file I/O. A handle is a number
' standing for an open FileStream.
Friend NotInheritable Class NativeFileMethods
    Friend Const InvalidHandleValue As UInteger = &HFFFFFFFFUI
    Private Shared ReadOnly _files As New Dictionary(Of UInteger, FileStream)
    Private Shared _nextHandle As UInteger = 1

    Friend Shared Function GetDiskFreeSpaceEx(ByVal directory As String, ByRef freeBytesAvailable As UInt64, ByRef totalBytes As UInt64, ByRef totalFreeBytes As UInt64) As Boolean
        Try
            Dim drive As New DriveInfo(Path.GetFullPath(directory))
            freeBytesAvailable = CULng(drive.AvailableFreeSpace)
            totalBytes = CULng(drive.TotalSize)
            totalFreeBytes = CULng(drive.TotalFreeSpace)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Access &amp;H40000000 is write; disposition 2 creates or truncates, 3 opens an existing file.</summary>
    Friend Shared Function CreateFile(ByVal name As String, ByVal access As UInteger, ByVal share As UInteger, ByVal security As IntPtr, ByVal disposition As UInteger, ByVal flags As UInteger, ByVal template As IntPtr) As UInteger
        Try
            ' Any disposition other than 2 opens an existing file, so 1 (create new) and 4 (open
            ' always) fail on a missing file, unlike kernel32; flags and template are ignored, and
            ' the share bits are cast straight to FileShare.
            Dim stream As New FileStream(name, If(disposition = 2, FileMode.Create, FileMode.Open), If((access And &H40000000UI) <> 0, FileAccess.ReadWrite, FileAccess.Read), CType(share, FileShare))
            SyncLock _files
                _files.Add(_nextHandle, stream)
                _nextHandle += 1UI
                Return _nextHandle - 1UI
            End SyncLock
        Catch ex As Exception
            Return InvalidHandleValue
        End Try
    End Function

    Friend Shared Function WriteFile(ByVal handle As UInteger, ByVal buffer As IntPtr, ByVal count As Integer, ByRef written As Integer, ByVal overlapped As IntPtr) As Boolean
        written = 0
        Dim stream As FileStream = Nothing
        If Not _files.TryGetValue(handle, stream) Then Return False
        Dim data(count - 1) As Byte
        Marshal.Copy(buffer, data, 0, count)
        Try
            stream.Write(data, 0, count)
            written = count
            Return True
        Catch ex As IOException
            Return False
        End Try
    End Function

    Friend Shared Function CloseHandle(ByVal handle As UInteger) As Boolean
        Dim stream As FileStream = Nothing
        If Not _files.TryGetValue(handle, stream) Then Return False
        _files.Remove(handle)
        stream.Dispose()
        Return True
    End Function
End Class
