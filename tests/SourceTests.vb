''' <summary>
''' Checks how disk sources come and go: opening images from the file menu, saving a source to a
''' file, loading XML layout files into item trees, and reading through item collections and links.
''' Dialogs are answered by Modal, which fills the chosen file dialog with a path and records
''' message-box texts, so tests assert both on SourceList.Items and on the messages shown. Layout
''' files are written into the shared temporary folder before LoadLayout or the menu reads them.
''' </summary>
Public Class SourceTests
    Public Sub New()
        Support.Reset()
    End Sub

    Private Shared Function Layout(ByVal name As String, ByVal xml As String) As String
        Dim file As String = Path.Combine(Folder, name)
        ' Overwrites any earlier file of the same name, so tests can reuse a name such as
        ' invalid.xml.
        IO.File.WriteAllText(file, xml)
        Return file
    End Function

    <Fact>
    Public Sub OpenAddsEachChosenImageAsASource()
        Dim form As FileTreeForm = StartMainForm()
        ' A 300-sector file of random bytes also opens, as a plain raw image.
        For Each image As String In {FatImage, MakeFile("raw.img", 512 * 300, 7)}
            ' Modal fills OpenFileDialog2 with this path as soon as the dialog is shown.
            Using modal As New Modal(form.OpenFileDialog2, image)
                form.ToolStripMenuItem1.PerformClick()
            End Using
        Next
        form.Close()
        Assert.Equal({"fat.img", "raw.img"}, form.SourceListView.Items.Cast(Of ListViewItem)().Select(Function(item) CType(item.Tag, LayoutItem).Name()))
        ' The list view tags are the very objects held in SourceList.Items, in the same order.
        Assert.Equal(SourceList.Items, form.SourceListView.Items.Cast(Of ListViewItem)().Select(Function(item) item.Tag))
    End Sub

    <Fact>
    Public Sub OpenTellsOfAFileThatCannotBeOpened()
        Dim form As FileTreeForm = StartMainForm()
        Using modal As New Modal(form.OpenFileDialog2, Path.Combine(Folder, "gone.img"))
            form.ToolStripMenuItem1.PerformClick()
            form.Close()
            ' Exactly one message box tells of the failure.
            Assert.Single(modal.Messages)
        End Using
        Assert.Empty(SourceList.Items)
    End Sub

    <Fact>
    Public Sub SaveWritesTheSelectedSourceByteForByte()
        Dim form As FileTreeForm = StartMainForm(FatImage)
        Dim copy As String = Path.Combine(Folder, "copy.img")
        ' Saving works on the selected source, so one must be selected first.
        form.SourceListView.Items(0).Selected = True
        Using modal As New Modal(form.SaveFileDialog2, copy)
            form.ToolStripMenuItem4.PerformClick()
        End Using
        form.Close()
        Assert.Equal(IO.File.ReadAllBytes(FatImage), IO.File.ReadAllBytes(copy))
    End Sub

    <Fact>
    Public Sub SaveCopiesTheLastShortBufferSectorBySector()
        ' 300 sectors of random bytes.
        Dim data As Byte() = IO.File.ReadAllBytes(MakeFile("odd.img", 512 * 300, 8))
        Dim source As New LayoutParser.SeparatorItem()
        source.AddItem(New ud.DataChunk(data.Length, data))
        Dim copy As String = Path.Combine(Folder, "odd-copy.img")
        Dim form As FileTreeForm = StartMainForm()
        Using dialog As New SaveFileDialog(), modal As New Modal(dialog, copy)
            ' SaveFile returns True once the copy is written.
            Assert.True(FileExporter.SaveFile(dialog, source, form))
        End Using
        form.Close()
        Assert.Equal(data, IO.File.ReadAllBytes(copy))
    End Sub

    <Fact>
    Public Sub SaveRefusesWithoutFreeSpaceOrAWritableFile()
        ' Long.MaxValue \ 1024 sectors of 512 bytes come to about half of Long.MaxValue bytes,
        ' more free space than any disk has, while the byte count still fits in a Long.
        Dim huge As New LayoutParser.LinkItem(0, Long.MaxValue \ 1024, New e.ImageLayoutItem(FatImage), String.Empty, String.Empty)
        Dim small As New e.ImageLayoutItem(FatImage)
        Using dialog As New SaveFileDialog(), modal As New Modal(dialog, Path.Combine(Folder, "huge.img"))
            Assert.False(FileExporter.SaveFile(dialog, huge, Nothing))
            ' The folder does not exist, so the destination file cannot be created.
            modal.FileName = Path.Combine(Folder, "no-such-folder", "small.img")
            Assert.False(FileExporter.SaveFile(dialog, small, Nothing))
            Assert.Equal(2, modal.Messages.Count)
            Assert.Contains("free space", modal.Messages(0))
            Assert.Contains("creating destination file", modal.Messages(1))
        End Using
        ' The free-space refusal comes before any file is created.
        Assert.False(IO.File.Exists(Path.Combine(Folder, "huge.img")))
    End Sub

    <Fact>
    Public Sub LayoutFileBecomesASourceAndAnInvalidOneShowsItsError()
        Dim form As FileTreeForm = StartMainForm(FatImage)
        ' A layout that takes its content from fat.img, with width 1 and height 4.
        Dim good As String = Layout("good.xml", "<margins><content layout=""fat.img"" width=""1"" height=""4""/></margins>")
        ' Headers with no primarytokens attribute.
        Dim bad As String = Layout("bad.xml", "<headers id=""2"" secondaryheight=""3""><margins/><margins/></headers>")
        Using modal As New Modal(form.OpenFileDialog3, good)
            form.ToolStripMenuItem3.PerformClick()
            modal.FileName = bad
            form.ToolStripMenuItem3.PerformClick()
            ' Only the bad layout produced a message; the good one opened silently.
            Assert.Equal({"Invalid layout: primary tokens not be empty in header"}, modal.Messages)
        End Using
        form.Close()
        Assert.Equal(2, form.SourceListView.Items.Count)
        Dim source As LayoutItem = SourceList.Items(1)
        Assert.IsType(Of LayoutParser.SeparatorItem)(source)
        ' Asking for 4096 bytes gives only 2048: the image's bytes 512 to 2559, which are sectors
        ' 1 to 4 and match width 1 and height 4.
        Assert.Equal(IO.File.ReadAllBytes(FatImage).Skip(512).Take(2048), source.ReadRange(0, 4096, False))
    End Sub

    <Fact>
    Public Sub LayoutBuildsItsItemTree()
        Dim item As LayoutItem = LayoutParser.LoadLayout(Layout("tree.xml",
            "<headers id=""4"" secondaryheight=""2"" primarytokens=""a / b / c""><margins/><footers id=""3""><margins/><margins/></footers></headers>"))
        Dim grid As LayoutParser.GridItem = Assert.IsType(Of LayoutParser.GridItem)(item)
        ' primarytokens is split on " / " into one column per token.
        Assert.Equal({"a", "b", "c"}, grid.Columns.Select(Function(column) column.Token))
        ' The id value ends up as PrimaryHeight, and secondaryheight as SecondaryHeight.
        Assert.Equal({4L, 2L}, {grid.PrimaryHeight, grid.SecondaryHeight})
        Assert.IsType(Of LayoutParser.SeparatorItem)(grid.Items(0))
        Dim footer As LayoutParser.TextItem = Assert.IsType(Of LayoutParser.TextItem)(grid.Items(1))
        Assert.Equal(2, footer.Items.Count)
    End Sub

    <Theory>
    <InlineData("<tsection id=""5"" mode=""sideways""><div/><div/><div/></tsection>", "Invalid layout: tsection paraheight must be defined and cannot be left undefined")>
    <InlineData("<tsection id=""5"" mode=""promise""><div/><div/><div/></tsection>", "Invalid layout: tsection paracount must be defined greater than 0 if the sections height is 'promise' only")>
    <InlineData("<margins><content layout=""nowhere.img""/></margins>", "cannot identify layout nowhere.img")>
    <InlineData("<margins><unknown/></margins>", "-1496969407")>
    <InlineData("<table id=""1"" syncwithtable=""5""><div/><div/><div/></table>", "Invalid sync to graph index")>
    Public Sub LayoutRejectsAnInvalidTree(ByVal xml As String, ByVal message As String)
        ' ThrowsAny accepts any exception type, so only the message text is compared, and it must
        ' match exactly.
        Dim thrown As Exception = Assert.ThrowsAny(Of Exception)(Function() LayoutParser.LoadLayout(Layout("invalid.xml", xml)))
        Assert.Equal(message, thrown.Message)
    End Sub

    <Fact>
    Public Sub CollectionsReadTheirChildrenInTurnAndLinksTheirRange()
        ' 700 bytes counting modulo 251, then 600 bytes counting down from 255, so a byte out of
        ' place in the joined read shows.
        Dim first As Byte() = Enumerable.Range(0, 700).Select(Function(i) CByte(i Mod 251)).ToArray()
        Dim second As Byte() = Enumerable.Range(0, 600).Select(Function(i) CByte(255 - i Mod 256)).ToArray()
        Dim joined As New LayoutParser.ItemCollection()
        joined.AddItem(New ud.DataChunk(first.Length, first))
        joined.AddItem(New ud.DataChunk(second.Length, second))
        ' The capacity is the sum of the children: 700 + 600.
        Assert.Equal(1300L, joined.Capacity)
        ' Bytes 650 to 749 cross the join at 700: 50 bytes from each child.
        Assert.Equal(first.Concat(second).Skip(650).Take(100), joined.ReadRange(650, 100, False))
        Dim sector As SectorBuffer = Nothing
        Assert.True(joined.ReadSector(2, sector, False))
        ' Sector 2 covers bytes 1024 to 1535, but only 1300 − 1024 = 276 exist, so 236 zero bytes
        ' fill the rest of the buffer.
        Assert.Equal(first.Concat(second).Skip(1024).Concat(New Byte(235) {}), sector.Data)
        ' Sector 3 would start at byte 1536, past the 1300 bytes held.
        Assert.False(joined.ReadSector(3, sector, False))

        Dim link As New LayoutParser.LinkItem(1, 1, joined, String.Empty, String.Empty)
        ' A link of one sector starting at sector 1 returns just bytes 512 to 1023, even when 4096
        ' are asked for.
        Assert.Equal(first.Concat(second).Skip(512).Take(512), link.ReadRange(0, 4096, False))
        Dim links As New List(Of LayoutParser.LinkItem) From {New LayoutParser.LinkItem(9, 1, joined, "", ""), link, New LayoutParser.LinkItem(1, 0, joined, "", "")}
        links.Sort()
        Assert.Equal({1L, 1L, 9L}, links.Select(Function(l) l.FirstSector()))
        ' Two links start at sector 1, and the one with 0 sectors sorts before the one with 1.
        Assert.Equal(0L, links(0).SectorCount)
    End Sub
End Class
