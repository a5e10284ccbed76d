''' <summary>The state of a scan and the volumes it found.</summary>
Friend Class VolumeContext
    Friend Shared Current As VolumeContext
    ''' <summary>The user agreed to reset the scan state.</summary>
    Friend Shared ResetAgreed As Boolean
    ''' <summary>A scan runs.</summary>
    Friend Shared Running As Boolean
    ''' <summary>The last scan was stopped before its end.</summary>
    Friend Shared Stopped As Boolean
    ''' <summary>The stopped scan may be resumed.</summary>
    Friend Shared Resumable As Boolean
    ''' <summary>Fraction of the scan done, 0 to 1.</summary>
    Friend Shared DoneFraction As Double
    ''' <summary>Files and file systems found.</summary>
    Friend Shared FilesFound As Integer
    Friend Shared FileSystemsFound As Integer
    ''' <summary>The source scanned.</summary>
    Friend Shared ScannedSource As LayoutItem
    ''' <summary>The volumes that FileEntry.VolumeIndex indexes.</summary>
    Friend Shared Volumes As New List(Of LayoutItem)
    Friend Shared SyncRoot As New Object
    ''' <summary>Bytes recovered, bytes to recover, and files recovered.</summary>
    Friend Shared BytesRecovered As Long
    Friend Shared BytesToRecover As Long
    Friend Shared FilesRecovered As Long

    ''' <summary>
    ''' Finds the partitions of a source, then reads the file systems in them, or in the whole
    ''' source when none is found, handing each volume's root folder to found as it is read.
    ''' </summary>
    Friend Shared Sub Scan(ByVal source As LayoutItem, ByVal found As Action(Of FolderEntry))
        Current = New VolumeContext()
        ScannedSource = source
        Volumes.Clear()
        DiskInfo.Clear()
        SplitParts.FirstParts.Clear()
        FilesFound = 0
        FileSystemsFound = 0
        DoneFraction = 0
        ul.SectorsRead = 0
        FoundTotals.Folders = 0
        FoundTotals.Files = 0
        FoundTotals.Bytes = 0
        ul.Reset()
        Running = True
        Try
            Dim sources As New List(Of LayoutItem) From {source}
            Dim ranges As List(Of LayoutItem) = PartitionScanner.ScanPartitionSectors(sources, New List(Of LayoutItem), False).Concat(
                PartitionScanner.CollectGptEntries(sources, New List(Of LayoutItem))).Concat(PartitionScanner.ScanApmPartitions(sources)).ToList()
            PartitionScanner.RemoveDuplicates(ranges)
            If ranges.Count = 0 Then ranges.Add(source)
            For i As Integer = 0 To ranges.Count - 1
                If CancellationCheck.IsCancelled() Then Exit For
                Dim type As FileSystems.FsType
                Dim root As FolderEntry = FileSystemEngine.ReadVolume(ranges(i), Volumes.Count, type)
                If root IsNot Nothing Then
                    Volumes.Add(ranges(i))
                    DiskInfo.Add(type)
                    FileSystemsFound += 1
                    Tally(root)
                    SplitParts.FindGroups(root)
                    found(root)
                End If
                DoneFraction = (i + 1) / ranges.Count
                ul.SectorsRead = CLng(DoneFraction * source.SectorCount)
            Next
        Finally
            Stopped = CancellationCheck.IsCancelled()
            Running = False
        End Try
    End Sub

    Private Shared Sub Tally(ByVal folder As FolderEntry)
        For Each entry As FileEntry In folder.Children
            If TypeOf entry Is FolderEntry Then
                FoundTotals.Folders += 1
                Tally(CType(entry, FolderEntry))
            Else
                FoundTotals.Files += 1
                FoundTotals.Bytes += entry.SizeInBytes
                FilesFound += 1
            End If
        Next
    End Sub
End Class
