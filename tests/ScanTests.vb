''' <summary>
''' Drives the main window through whole scans of disk images built by mkfs and mcopy-style tools,
''' then checks the folder tree, file sizes and file bytes against the files copied in; other tests
''' call the partition scanners and the hex-dump builder directly on disks built in memory. Form
''' tests start the window with StartMainForm and press Start through Scan, then read back tree
''' nodes whose Tag holds a FolderEntry. File bytes are read from VolumeContext.Volumes at each
''' entry's recorded offset. The constructor runs before every test and clears the shared static
''' lists, so each test sees only its own scan.
''' </summary>
Public Class ScanTests
    Public Sub New()
        ' xUnit builds a new instance for each test, so this reset runs before every test.
        Support.Reset()
    End Sub

    Private Shared Function Folders(ByVal node As TreeNode) As String()
        ' Only direct child nodes are returned, in tree order, so assertions on this array also
        ' check the order of folders.
        Return node.Nodes.Cast(Of TreeNode)().Select(Function(child) child.Text).ToArray()
    End Function

    Private Shared Function Files(ByVal folder As FolderEntry) As Dictionary(Of String, FileEntry)
        ' Folders are dropped and the remaining entries keyed by name; ToDictionary throws if two
        ' files in one folder share a name.
        Return folder.Children.Where(Function(entry) Not TypeOf entry Is FolderEntry).ToDictionary(Function(entry) entry.Name)
    End Function

    Private Shared Function Data(ByVal entry As FileEntry) As Byte()
        ' Reads the bytes from the volume the entry was found on, starting at its DataOffset and
        ' taking SizeInBytes bytes, so a wrong offset or size shows up as a byte mismatch.
        Return VolumeContext.Volumes(entry.VolumeIndex).ReadRange(entry.DataOffset, entry.SizeInBytes, False)
    End Function

    <Fact>
    Public Sub StartScansAFatImageIntoTheFilesTree()
        Dim form As FileTreeForm = StartMainForm(FatImage)
        Try
            Scan(form)
            ' A single-volume image must give exactly one root node.
            Dim root As TreeNode = Assert.Single(form.FolderTreeView.Nodes.Cast(Of TreeNode)())
            Assert.Equal({"docs", "parts"}, Folders(root))
            Dim top As Dictionary(Of String, FileEntry) = Files(CType(root.Tag, FolderEntry))
            ' The keys are sorted so the check does not depend on the order in which the scan
            ' found the files.
            Assert.Equal({"a.bin", "hello.bin"}, top.Keys.OrderBy(Function(name) name))
            ' FatImage writes hello.bin with 12 bytes.
            Assert.Equal(12L, top("hello.bin").SizeInBytes)
            ' Nodes(0) is "docs", as the folder order asserted above shows.
            Dim big As FileEntry = Files(CType(root.Nodes(0).Tag, FolderEntry))("big.dat")
            ' big.dat holds 70000 bytes, so this read runs across many sectors, not just the first
            ' one.
            Assert.Equal(IO.File.ReadAllBytes(Path.Combine(Folder, "big.dat")), Data(big))
            Assert.Equal(IO.File.ReadAllBytes(Path.Combine(Folder, "a.bin")), Data(top("a.bin")))
            ' Expects bxk to give 1 for FAT after this single FAT volume has been scanned.
            Assert.Equal(1L, DiskInfo.bxk(FileSystems.FsType.FAT))
            ' The parts folder holds data.001 to data.003, but only data.001 may be recorded in
            ' FirstParts.
            Assert.Equal({"data.001"}, SplitParts.FirstParts.Select(Function(entry) entry.Name))
            Assert.Same(form.FilesTabPage, form.ExplorerTabs.SelectedTab)
        Finally
            ' The form is closed even when an assertion fails, so the next test does not find it
            ' still open.
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ScanReadsAnNtfsImage()
        ' The seeds differ, so the two files have different contents and a mix-up between them
        ' would show.
        MakeFile("ntfs.dat", 50000, 9)
        ' 100 bytes is small enough to fit inside the file's own NTFS record, while 50000 bytes
        ' needs clusters outside it, so both ways of storing data get read.
        MakeFile("note.bin", 100, 10)
        ' Builds a 16 MiB zeroed image, formats it with mkntfs (-F allows a plain file) and copies
        ' both files into its root; Run throws if any step fails.
        Run("dd if=/dev/zero of=ntfs.img bs=1M count=16 status=none && mkntfs -F -q ntfs.img >/dev/null 2>&1 && ntfscp -q ntfs.img ntfs.dat ntfs.dat && ntfscp -q ntfs.img note.bin note.bin")
        Dim form As FileTreeForm = StartMainForm(Path.Combine(Folder, "ntfs.img"))
        Scan(form)
        Dim found As Dictionary(Of String, FileEntry) = Files(CType(form.FolderTreeView.Nodes(0).Tag, FolderEntry))
        Assert.Equal(IO.File.ReadAllBytes(Path.Combine(Folder, "ntfs.dat")), Data(found("ntfs.dat")))
        Assert.Equal(IO.File.ReadAllBytes(Path.Combine(Folder, "note.bin")), Data(found("note.bin")))
        Assert.Equal(1L, DiskInfo.bxk(FileSystems.FsType.NTFS))
        form.Close()
    End Sub

    <Fact>
    Public Sub ScanReadsEachPartitionOfAnMbrDisk()
        MakeFile("one.bin", 2000, 11)
        MakeFile("two.bin", 3000, 12)
        ' The DOS label holds two type-6 partitions: sectors 2048 to 18431 and 20480 to 38911 in a
        ' 40960-sector image. mkfs.vfat counts 1 KiB blocks, so 8192 and 9216 blocks match those
        ' 16384 and 18432 sectors, and the @@1M and @@10M offsets are 2048 × 512 and 20480 × 512
        ' bytes.
        Run("dd if=/dev/zero of=parted.img bs=1M count=20 status=none && printf 'label: dos\nstart=2048, size=16384, type=6\nstart=20480, size=18432, type=6\n' | sfdisk -q parted.img && " &
            "mkfs.vfat --offset 2048 parted.img 8192 >/dev/null 2>&1 && mkfs.vfat --offset 20480 parted.img 9216 >/dev/null 2>&1 && mcopy -i parted.img@@1M one.bin :: && mcopy -i parted.img@@10M two.bin ::")
        Dim form As FileTreeForm = StartMainForm(Path.Combine(Folder, "parted.img"))
        Scan(form)
        ' One root node per partition, in disk order, so Nodes(0) holds one.bin and Nodes(1) holds
        ' two.bin.
        Assert.Equal(2, form.FolderTreeView.Nodes.Count)
        Assert.Equal(IO.File.ReadAllBytes(Path.Combine(Folder, "one.bin")), Data(Files(CType(form.FolderTreeView.Nodes(0).Tag, FolderEntry))("one.bin")))
        Assert.Equal(IO.File.ReadAllBytes(Path.Combine(Folder, "two.bin")), Data(Files(CType(form.FolderTreeView.Nodes(1).Tag, FolderEntry))("two.bin")))
        form.Close()
    End Sub

    <Fact>
    Public Sub ProgressShowsFinishedAndNothingFoundAndANewScanEmptiesTheFileList()
        Dim zero As String = Path.Combine(Folder, "zero.img")
        ' A 1 MiB image of zeros, in which no file system can be found.
        IO.File.WriteAllBytes(zero, New Byte(512 * 2048 - 1) {})
        Dim form As FileTreeForm = StartMainForm(FatImage, zero)
        Using modal As New Modal()
            ' The first scan runs on the FAT image, the first source.
            Scan(form)
            ' Gives the end-of-scan message box time to appear and be answered by Modal.
            Pump(1500)
            form.FolderTreeView.SelectedNode = form.FolderTreeView.Nodes(0)
            ' The root holds hello.bin and a.bin; its two folders do not count in the file list.
            Assert.Equal(2, form.FileList.VirtualListSize)
            form.SourceListView.Items(1).Selected = True
            ' Starts a second scan, this time on the zero image.
            form.Button1.PerformClick()
            Pump(1500)
            ' Each scan must end with exactly one message box.
            Assert.Equal(2, modal.Messages.Count)
            Assert.Contains(StringTable.dbz(-1496899252), modal.Messages(0))
            ' The text carried by the empty image's message must not appear after the successful
            ' scan.
            Assert.DoesNotContain(StringTable.dbz(-1496899209), modal.Messages(0))
            Assert.Contains(StringTable.dbz(-1496899209), modal.Messages(1))
            Assert.Contains(StringTable.dbz(-1496899314), modal.Messages(1))
            ' The status bar shows the tail end of the last message.
            Assert.EndsWith(modal.Messages(1), form.ToolStripStatusLabel2.Text)
            ' Starting the new scan cleared the previous tree and file list, and finding nothing
            ' refilled neither.
            Assert.Empty(form.FolderTreeView.Nodes)
            Assert.Equal(0, form.FileList.VirtualListSize)
            ' ToolStripButton1 is enabled again once the scan has ended.
            Assert.True(form.ToolStripButton1.Enabled)
        End Using
        form.Close()
    End Sub

    <Fact>
    Public Sub StopEndsARunningScan()
        Dim form As FileTreeForm = StartMainForm(FatImage)
        ' The scan keeps the message loop running, so this timer's Tick fires during the scan and
        ' clicks Stop from inside it.
        Using stopper As New Timer With {.Interval = 1}
            AddHandler stopper.Tick, Sub()
                                         ' The timer is stopped first, so Stop is clicked only
                                         ' once.
                                         stopper.Stop()
                                         form.ToolStripButton2.PerformClick()
                                     End Sub
            stopper.Start()
            ' Waits past the 1 ms interval, so the tick is already due when the scan first
            ' processes messages.
            Threading.Thread.Sleep(10)
            Scan(form)
        End Using
        Assert.True(VolumeContext.Stopped)
        Assert.False(VolumeContext.Running)
        ' A stopped scan must leave no partial tree behind.
        Assert.Empty(form.FolderTreeView.Nodes)
        form.Close()
    End Sub

    <Fact>
    Public Sub SelectingAFolderListsItsFilesAndAFileShowsItsHexDump()
        Dim form As FileTreeForm = StartMainForm(FatImage)
        Scan(form)
        PreviewFile(form, form.FolderTreeView.Nodes(0), "hello.bin")
        ' The two files of the root folder.
        Assert.Equal(2, form.FileList.VirtualListSize)
        Dim bytes As Byte() = IO.File.ReadAllBytes(Path.Combine(Folder, "hello.bin"))
        ' The preview must match BuildHexDump applied to the same bytes read straight from the
        ' source file.
        Assert.Equal(BoxedAppBridge.BuildHexDump(New MemoryStream(bytes)), form.PreviewTextBox.Text)
        Assert.Same(form.PreviewTabPage4, form.PreviewTabControl.SelectedTab)
        form.Close()
    End Sub

    ''' <summary>Selects a folder, then the named file in it, and gives the time its preview took.</summary>
    Private Shared Function PreviewFile(ByVal form As FileTreeForm, ByVal folder As TreeNode, ByVal name As String) As TimeSpan
        form.FolderTreeView.SelectedNode = folder
        ' First throws if no row has that text; rows are read through Items because the list is
        ' virtual.
        Dim index As Integer = Enumerable.Range(0, form.FileList.VirtualListSize).First(Function(i) form.FileList.Items(i).Text = name)
        ' Timing starts only after the folder's files are listed, so it covers just the file
        ' selection and its preview.
        Dim watch As Stopwatch = Stopwatch.StartNew()
        form.FileList.SelectedIndices.Add(index)
        ' Lets the selection handlers run, and the preview get built, before the watch is read.
        Application.DoEvents()
        Return watch.Elapsed
    End Function

    <Fact>
    Public Sub PreviewingFilesOneAfterAnotherStaysFast()
        ' As in a new program: once a line shows that its font kerns, Mono's text boxes measure every later line in that font
        ' character by character with all the text before it, for the rest of the process.
        CType(GetType(TextBox).Assembly.GetType("System.Windows.Forms.Line").GetField("kerning_fonts", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing), Hashtable).Clear()
        ' With the kerning cache emptied, any slowdown the previews cause is measured from a clean
        ' start.
        Dim form As FileTreeForm = StartMainForm(FatImage)
        Dim first, again As TimeSpan
        Using New Modal()
            Scan(form)
            Dim root As TreeNode = form.FolderTreeView.Nodes(0)
            ' Nodes(1) is the parts folder, and data.003 there is 500 bytes long.
            first = PreviewFile(form, root.Nodes(1), "data.003")
            ' A different file in between, so the third call replaces the preview text rather than
            ' keeping it.
            PreviewFile(form, root, "hello.bin")
            again = PreviewFile(form, root.Nodes(1), "data.003")
        End Using
        form.Close()
        ' The repeat may take at most 20 times the first preview, with the first counted as at
        ' least 50 ms: a 10 ms first run allows 1000 ms, a 200 ms first run allows 4000 ms.
        Assert.True(again.TotalMilliseconds < 20 * Math.Max(first.TotalMilliseconds, 50), first.ToString() & " then " & again.ToString())
    End Sub

    ''' <summary>A disk in memory whose sectors are set by the test.</summary>
    Private Shared Function Disk(ByVal sectors As Integer, ByVal ParamArray writes() As Tuple(Of Integer, Integer, Byte())) As LayoutItem
        ' Each write is a tuple of sector, byte offset within that sector, and bytes, copied to
        ' sector × 512 + offset; writes apply in order, so later ones overwrite earlier ones.
        Dim bytes(sectors * 512 - 1) As Byte
        For Each write As Tuple(Of Integer, Integer, Byte()) In writes
            Array.Copy(write.Item3, 0, bytes, write.Item1 * 512 + write.Item2, write.Item3.Length)
        Next
        Return New ud.DataChunk(bytes.Length, bytes)
    End Function

    Private Shared Function Entry(ByVal sector As Integer, ByVal slot As Integer, ByVal type As Byte, ByVal start As UInteger, ByVal count As UInteger) As Tuple(Of Integer, Integer, Byte())
        ' Builds one 16-byte MBR slot at offset 446 + 16 × slot (446 for slot 0, 462 for slot 1):
        ' the type byte at position 4, then the start and count as 4-byte values in machine byte
        ' order, which is little-endian on common hardware.
        Return Tuple.Create(sector, 446 + slot * 16, New Byte() {0, 0, 0, 0, type, 0, 0, 0}.Concat(BitConverter.GetBytes(start)).Concat(BitConverter.GetBytes(count)).ToArray())
    End Function

    Private Shared Function Signature(ByVal sector As Integer) As Tuple(Of Integer, Integer, Byte())
        ' Puts the standard two-byte boot signature at bytes 510 and 511 of the sector.
        Return Tuple.Create(sector, 510, New Byte() {85, 170})
    End Function

    <Fact>
    Public Sub BootSectorTablesFollowTheExtendedChain()
        ' Sector 0 holds a type-6 partition and an extended type-5 entry at 8192. The table at
        ' 8192 gives a logical partition at 8192 + 63 = 8255 and a next link at 8192 + 1100 =
        ' 9292. The table at 9292 gives one at 9292 + 63 = 9355, so the expected ranges are
        ' 2048/4096, 8255/1000 and 9355/200.
        Dim item As LayoutItem = Disk(12000, Signature(0), Entry(0, 0, 6, 2048, 4096), Entry(0, 1, 5, 8192, 3000),
                                      Signature(8192), Entry(8192, 0, 11, 63, 1000), Entry(8192, 1, 5, 1100, 1500),
                                      Signature(9292), Entry(9292, 0, 12, 63, 200))
        Dim found As List(Of LayoutItem) = PartitionScanner.ScanPartitionSectors(New List(Of LayoutItem) From {item}, New List(Of LayoutItem), False)
        ' Distinct drops a range that is reported more than once; sorting by first sector makes
        ' the comparison order-free.
        Dim ranges = found.Cast(Of LayoutParser.LinkItem)().Select(Function(link) Tuple.Create(link.FirstSector(), link.SectorCount)).Distinct().OrderBy(Function(range) range.Item1)
        Assert.Equal({Tuple.Create(2048L, 4096L), Tuple.Create(8255L, 1000L), Tuple.Create(9355L, 200L)}, ranges)
        ' Every partition found must be marked as coming from an MBR.
        Assert.All(found, Sub(link) Assert.Equal(PartitionFlag.sourceMbr, link.Flags))
    End Sub

    <Fact>
    Public Sub BootSectorTablesAreRejectedWhole()
        ' The entry is valid, but the sector lacks the signature.
        Dim noSignature As LayoutItem = Disk(100, Entry(0, 0, 6, 10, 80))
        ' Slot 1 has type 0 but a nonzero start.
        Dim emptySlotWithStart As LayoutItem = Disk(100, Signature(0), Entry(0, 0, 6, 10, 80), Entry(0, 1, 0, 5, 0))
        ' Identical to the valid table except for a count of 62 instead of 80.
        Dim tooShort As LayoutItem = Disk(100, Signature(0), Entry(0, 0, 6, 10, 62))
        For Each item As LayoutItem In {noSignature, emptySlotWithStart, tooShort}
            ' Each table must give no partition at all, including the valid-looking slot 0.
            Assert.Empty(PartitionScanner.ScanPartitionSectors(New List(Of LayoutItem) From {item}, New List(Of LayoutItem), False))
        Next
    End Sub

    <Fact>
    Public Sub AppleMapEntriesAreFound()
        ' Fields follow the Apple partition map layout: "PM" at 0, map entry count at 4, start at
        ' 8, size at 12, name at 16, type at 48 and data count at 84, all big-endian.
        Dim entry As Byte() = New Byte(255) {}
        Text.Encoding.ASCII.GetBytes("PM").CopyTo(entry, 0)
        ' Reverses BitConverter's bytes, which gives big-endian on a little-endian host.
        Dim bigEndian = Function(value As UInteger) BitConverter.GetBytes(value).Reverse().ToArray()
        bigEndian(2).CopyTo(entry, 4)
        bigEndian(64).CopyTo(entry, 8)
        bigEndian(100).CopyTo(entry, 12)
        Text.Encoding.ASCII.GetBytes("disk").CopyTo(entry, 16)
        Text.Encoding.ASCII.GetBytes("Apple_HFS").CopyTo(entry, 48)
        bigEndian(100).CopyTo(entry, 84)
        ' The copy claims 2000 sectors from sector 64, which ends at 2064 and runs past the
        ' 1100-sector disk, so only the first entry may be accepted.
        Dim tooLong As Byte() = CType(entry.Clone(), Byte())
        bigEndian(2000).CopyTo(tooLong, 12)
        Dim item As LayoutItem = Disk(1100, Tuple.Create(1, 0, entry), Tuple.Create(1, 256, tooLong))
        Dim link As LayoutParser.LinkItem = CType(Assert.Single(PartitionScanner.ScanApmPartitions(New List(Of LayoutItem) From {item})), LayoutParser.LinkItem)
        Assert.Equal(64L, link.FirstSector())
        Assert.Equal(100L, link.SectorCount)
        ' The label joins the name and the upper-cased type with a separator string.
        Assert.Equal("disk" & StringTable.dbz(-1496882168) & "APPLE_HFS", link.Label())
        ' 164 is the partition's end: start 64 plus 100 sectors.
        Assert.Contains(164L, item.EndOffsets)
    End Sub

    <Fact>
    Public Sub GuidTablesWithNoListedEntryLeaveTheWholeItemFree()
        Dim header As Byte() = Text.Encoding.ASCII.GetBytes("EFI PART")
        ' Sector 1 holds only the "EFI PART" signature with all other header fields zero, and
        ' sector 2 holds 16 random bytes.
        Dim item As LayoutItem = Disk(6000, Tuple.Create(1, 0, header), Tuple.Create(2, 0, Guid.NewGuid().ToByteArray()))
        Dim free As New List(Of LayoutItem)
        Assert.Empty(PartitionScanner.CollectGptEntries(New List(Of LayoutItem) From {item}, free))
        Dim whole As LayoutParser.LinkItem = CType(Assert.Single(free), LayoutParser.LinkItem)
        ' With no entries listed, the free range covers the item from sector 0 through all 6000
        ' sectors.
        Assert.Equal({0L, 6000L}, {whole.FirstSector(), whole.SectorCount})
    End Sub

    <Fact>
    Public Sub HexDumpLinesHoldSixteenBytesAndPadTheLast()
        ' Sixteen bytes, 60 to 75 (the characters "<" through "K"), fill one line; 0, 7 and 65
        ' make a short second line.
        Dim bytes As Byte() = Enumerable.Range(60, 16).Select(Function(i) CByte(i)).Concat({CByte(0), CByte(7), CByte(65)}).ToArray()
        Dim lines As String() = BoxedAppBridge.BuildHexDump(New MemoryStream(bytes)).Split({StringTable.dbz(-1496887839)}, StringSplitOptions.None)
        ' Two lines plus the empty string after the final separator.
        Assert.Equal(3, lines.Length)
        Assert.Equal("", lines(2))
        Dim byteText As String = StringTable.dbz(-1496879946) & " "
        Dim textColumn As String = StringTable.dbz(-1496903749)
        ' Counts the byte cells in the first line by how much the line shrinks when they are
        ' removed: 16 cells.
        Assert.Equal(16, (lines(0).Length - lines(0).Replace(byteText, "").Length) \ byteText.Length)
        Assert.EndsWith(textColumn & "<=>?@ABCDEFGHIJK", lines(0))
        ' The short line pads the 13 missing byte cells, then shows 0 as a space, 7 as a dot and
        ' 65 as "A".
        Assert.EndsWith(String.Concat(Enumerable.Repeat(StringTable.dbz(-1496888193), 13)) & textColumn & " .A", lines(1))
        ' An empty stream gives an empty dump, with no separator at all.
        Assert.Equal("", BoxedAppBridge.BuildHexDump(New MemoryStream()))
    End Sub
End Class
