''' <summary>
''' Drives the main form and its dialogs through clicks and key presses, and checks SearchQuery
''' directly against a small tree built in memory. Scan-based tests start the form on an image from
''' the shared support (FatImage, Folder) and compare what is listed, joined or recovered with the
''' source files kept in Folder. A dialog opened during an action is handled by the callback passed
''' to Modal, which receives the shown form and fills it in or closes it. Each test creates the
''' Modal before the click or key press that opens the dialog.
''' </summary>
Public Class RecoverTests
    Public Sub New()
        ' xUnit builds a new instance of this class for each test, so whatever Support.Reset
        ' clears is cleared before every test.
        Support.Reset()
    End Sub

    Private Shared Function Listed(ByVal form As FileTreeForm) As String()
        ' Reads the virtual list by index up to VirtualListSize and sorts the texts, so the
        ' assertions don't depend on the order in which the form lists results.
        Return Enumerable.Range(0, form.FileList.VirtualListSize).Select(Function(i) form.FileList.Items(i).Text).OrderBy(Function(name) name).ToArray()
    End Function

    Private Shared Sub Search(ByVal form As FileTreeForm, ByVal text As String, ByVal kind As Integer)
        Using modal As New Modal(onForm:=Sub(shown)
                                             Dim dialog As SearchFilterForm = CType(shown, SearchFilterForm)
                                             dialog.SearchBox.Text = text
                                             dialog.KindBox.SelectedIndex = kind
                                             dialog.OkBtn.PerformClick()
                                         End Sub)
            ' Ctrl+F goes to the form's non-public OnKeyDown through CallPrivate; the callback
            ' above fills in and confirms the SearchFilterForm that the key opens.
            CallPrivate(form, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.F))
        End Using
    End Sub

    <Fact>
    Public Sub CtrlFShowsTheFilesThatMatchTheSearch()
        Dim form As FileTreeForm = StartMainForm(FatImage)
        Scan(form)
        Search(form, "big", 0)
        ' Taken before the second search, which replaces what the list holds.
        Dim found As String() = Listed(form)
        Search(form, "data", 2)
        form.Close()
        Assert.Equal({"big.dat"}, found)
        ' Kind index 2 keeps the names without "data": of the image's six files the three parts
        ' drop out, leaving a.bin, big.dat and hello.bin.
        Assert.Equal({"a.bin", "big.dat", "hello.bin"}, Listed(form))
    End Sub

    <Fact>
    Public Sub SearchRefusesAMaximumBelowTheMinimum()
        Dim form As FileTreeForm = StartMainForm()
        Dim dialog As New SearchFilterForm()
        dialog.Show()
        dialog.MinCheck.Checked = True
        dialog.MinSizeBox.ValueTextBox.Text = "10"
        dialog.MaxCheck.Checked = True
        dialog.MaxSizeBox.ValueTextBox.Text = "5"
        dialog.OkBtn.PerformClick()
        ' A maximum of 5 under a minimum of 10 is refused: the dialog stays open, an error shows
        ' on the maximum box, and no Search outcome is set.
        Assert.True(dialog.Visible)
        Assert.NotEqual("", dialog.MaxSizeBox.ErrorProvider.GetError(dialog.MaxSizeBox.ValueTextBox))
        Assert.NotEqual(DialogOutcome.Search, dialog._outcome)
        dialog.MaxSizeBox.ValueTextBox.Text = "20"
        dialog.OkBtn.PerformClick()
        Assert.False(dialog.Visible)
        ' Sizes are entered in units of 1024 bytes, so 10 gives 10240 and 20 gives 20480.
        Assert.Equal({10240L, 20480L}, {dialog._result.MinBytes, dialog._result.MaxBytes})
        form.Close()
    End Sub

    ''' <summary>root: Report.DOC (100, 2020), photo.jpg (5000, 2024); root/old: report.txt (10, 2010).</summary>
    Private Shared Function Tree() As FolderEntry
        ' Each entry joins the tree through the parent passed to its constructor; old is the third
        ' entry made under root.
        Dim root As New FolderEntry("root", Nothing, 0)
        Dim doc As New FileEntry("Report.DOC", 100, root, 0, 0) With {.Modified = #1/1/2020#, .Created = #1/1/2020#, .Accessed = #1/1/2020#}
        Dim photo As New FileEntry("photo.jpg", 5000, root, 0, 0) With {.Modified = #1/1/2024#, .Created = #1/1/2024#, .Accessed = #1/1/2024#}
        Dim old As New FolderEntry("old", root, 0)
        Dim text As New FileEntry("report.txt", 10, old, 0, 0) With {.Modified = #1/1/2010#, .Created = #1/1/2010#, .Accessed = #1/1/2010#}
        Return root
    End Function

    Private Shared Function Find(ByVal query As SearchQuery, Optional ByVal roots As IEnumerable(Of FolderEntry) = Nothing) As String()
        ' Without roots a fresh Tree is searched; names sort case-insensitively, which gives
        ' photo.jpg, Report.DOC, report.txt, the order the expected arrays use.
        Return query.Apply(If(roots, {Tree()})).Select(Function(entry) entry.Name).OrderBy(Function(name) name, StringComparer.OrdinalIgnoreCase).ToArray()
    End Function

    Private Shared Function Query(ByVal text As String, Optional ByVal kind As KindFilter = KindFilter.OR, Optional ByVal scope As ScopeFilter = ScopeFilter.FileName,
                                  Optional ByVal min As Long = -1, Optional ByVal max As Long = -1, Optional ByVal modified As Date = Nothing, Optional ByVal created As Date = Nothing, Optional ByVal unused As Date = Nothing) As SearchQuery
        ' A bound of -1 and a Nothing date mean no limit, and the Nothing folder means no folder
        ' restriction, as the empty query matching all three files shows.
        Return New SearchQuery(text, kind, Nothing, scope, min, max, modified, created, unused)
    End Function

    <Fact>
    Public Sub SearchWordsCombineByTheirOperatorOverTheChosenPart()
        ' Words match case-insensitively. With OR, "photo report" hits all three names; AND needs
        ' both words, which only Report.DOC has; NOT drops every name holding "report".
        Assert.Equal({"photo.jpg", "Report.DOC", "report.txt"}, Find(Query("photo report")))
        Assert.Equal({"Report.DOC", "report.txt"}, Find(Query("REPORT")))
        Assert.Equal({"Report.DOC"}, Find(Query("report doc", KindFilter.AND)))
        Assert.Equal({"photo.jpg"}, Find(Query("report", KindFilter.NOT)))
        Assert.Equal({"photo.jpg"}, Find(Query("jpg", scope:=ScopeFilter.FileExtension)))
        ' The extension scope looks only at the extension, so "photo" finds nothing there; the
        ' path scope finds report.txt through its folder old.
        Assert.Empty(Find(Query("photo", scope:=ScopeFilter.FileExtension)))
        Assert.Equal({"report.txt"}, Find(Query("old", scope:=ScopeFilter.FilePath)))
        Assert.Equal({"photo.jpg", "Report.DOC", "report.txt"}, Find(Query("")))
    End Sub

    <Fact>
    Public Sub SearchBoundsOnSizeAndDatesAndFolder()
        ' Size bounds include the bound itself: min 100 keeps the 100-byte file, and so does max
        ' 100.
        Assert.Equal({"photo.jpg", "Report.DOC"}, Find(Query("", min:=100)))
        Assert.Equal({"Report.DOC", "report.txt"}, Find(Query("", max:=100)))
        ' The modified bound keeps files changed after it, which here is only the newest file.
        Assert.Equal({"photo.jpg"}, Find(Query("", modified:=#6/1/2023#)))
        ' Report.DOC, created at midnight on the bound's own day, still passes a bound at 3 PM
        ' that day, so the created bound is compared by day and not by time.
        Assert.Equal({"photo.jpg", "Report.DOC"}, Find(Query("", created:=#1/1/2020 3:00:00 PM#)))
        ' The unused bound keeps files last accessed before it, here the two older ones.
        Assert.Equal({"Report.DOC", "report.txt"}, Find(Query("", unused:=#1/1/2021#)))
        Dim root As FolderEntry = Tree()
        ' Children(2) is old, so the search covers only its report.txt.
        Dim inOld As New SearchQuery("", KindFilter.OR, CType(root.Children(2), FolderEntry), ScopeFilter.FileName, -1, -1, Nothing, Nothing, Nothing)
        Assert.Equal({"report.txt"}, Find(inOld, {root}))
    End Sub

    <Fact>
    Public Sub RecoverAsksToJoinPartsThenStopsAtTheLicenceCheck()
        Dim form As FileTreeForm = StartMainForm(FatImage)
        Scan(form)
        Dim asked As Integer = 0
        Using modal As New Modal(onForm:=Sub(shown)
                                             Dim dialog As JoinPartsDialog = CType(shown, JoinPartsDialog)
                                             asked += 1
                                             dialog.DontAskCheckBox.Checked = True
                                             dialog.CancelActionButton.PerformClick()
                                         End Sub)
            ' The first recover click meets the found parts data.001 to data.003, so the join
            ' dialog opens; the callback ticks don't-ask and cancels.
            form.ToolStripMenuItem12.PerformClick()
            Assert.True(SplitParts.DontAsk)
            Assert.True(form.ToolStripButton5.Visible)
            form.ToolStripMenuItem12.PerformClick()
        End Using
        form.Close()
        ' Only one dialog in two clicks: once DontAsk is set, AskToJoin returns False without
        ' showing the dialog unless it is forced.
        Assert.Equal(1, asked)
        ' Both clicks end at the licence check, which the stub always refuses, so no progress
        ' shows and the status label never gets that table string.
        Assert.False(AppHost.GetCurrent().Progress.Visible)
        Assert.DoesNotContain(StringTable.dbz(-1496894441), form.ToolStripStatusLabel2.Text)
    End Sub

    <Fact>
    Public Sub ProcessTreeWritesEveryFoundFileIntoTheFolder()
        Dim form As FileTreeForm = StartMainForm(FatImage)
        Scan(form)
        Dim target As String = Path.Combine(Folder, "recovered")
        form.ProcessTree(target, form.FolderTreeView)
        form.Close()
        For Each file As String In {"hello.bin", "a.bin", "docs/big.dat", "parts/data.001", "parts/data.002", "parts/data.003"}
            ' Each original lies in Folder under its bare name; its recovered copy lies under the
            ' target, then a folder named after the volume root (fat.img), then its path inside
            ' the image.
            Assert.Equal(IO.File.ReadAllBytes(Path.Combine(Folder, Path.GetFileName(file))), IO.File.ReadAllBytes(Path.Combine(target, "fat.img", file)))
        Next
        ' Six files: hello.bin, a.bin, big.dat and the three parts.
        Assert.Equal(6L, VolumeContext.FilesRecovered)
    End Sub

    <Fact>
    Public Sub CancellingARecoveryDropsTheHalfWrittenFile()
        ' A 3 MiB file in an 8 MiB FAT image gives the copy enough data that the cancel lands
        ' while the file is still being written.
        MakeFile("large.bin", 3 * 1048576, 13)
        Run("dd if=/dev/zero of=large.img bs=1M count=8 status=none && mkfs.vfat large.img >/dev/null && mcopy -i large.img large.bin ::")
        Dim form As FileTreeForm = StartMainForm(Path.Combine(Folder, "large.img"))
        Scan(form)
        Dim target As String = Path.Combine(Folder, "cancelled")
        ' A Windows Forms timer ticks only while the UI thread handles messages, so the Sleep only
        ' lets the 1 ms interval pass, and the cancel fires once ProcessTree lets messages
        ' through.
        Using canceller As New Timer With {.Interval = 1}
            AddHandler canceller.Tick, Sub() CancellationCheck.Cancel()
            canceller.Start()
            Threading.Thread.Sleep(20)
            form.ProcessTree(target, form.FolderTreeView)
        End Using
        form.Close()
        Assert.False(IO.File.Exists(Path.Combine(target, "large.img", "large.bin")))
        ' The half-written file is recorded as dropped on the volume's root folder entry, and none
        ' of its bytes count as recovered.
        Assert.Equal(1, CType(form.FolderTreeView.Nodes(0).Tag, FolderEntry).DroppedFiles.Count)
        Assert.Equal(0L, VolumeContext.BytesRecovered)
    End Sub

    <Fact>
    Public Sub JoinWritesThePartsInOrderIntoOneFile()
        ' Beside the parts lies a file of the same name length whose suffix is no number.
        IO.File.Copy(FatImage, Path.Combine(Folder, "join.img"), True)
        MakeFile("read.txt", 20, 9)
        Run("mcopy -i join.img read.txt ::parts")
        Dim form As FileTreeForm = StartMainForm(Path.Combine(Folder, "join.img"))
        Scan(form)
        ' The current directory moves to an empty folder, so a relative output name read back
        ' below resolves there.
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Folder, "joined")).FullName
        Dim joined As Boolean = False
        Using modal As New Modal(onForm:=Sub(shown)
                                             ' Only the first dialog shown is acted on; the flag
                                             ' stops a later one from being clicked again.
                                             If joined Then Return
                                             joined = True
                                             ' Single needs exactly one button in PartsLayout;
                                             ' read.txt fails the three-digit suffix pattern, so
                                             ' it forms no group of its own.
                                             CType(shown, JoinPartsDialog).PartsLayout.Controls.OfType(Of Button)().Single().PerformClick()
                                             shown.Close()
                                         End Sub)
            form.ToolStripButton5.PerformClick()
        End Using
        form.Close()
        ' The expected bytes are the three parts joined in suffix order.
        Dim parts As IEnumerable(Of Byte) = {"data.001", "data.002", "data.003"}.SelectMany(Function(name) IO.File.ReadAllBytes(Path.Combine(Folder, name)))
        Dim output As String = String.Concat(StringTable.dbz(-1496947097), "3", StringTable.dbz(-1496948401))
        Assert.Equal(parts, IO.File.ReadAllBytes(output))
    End Sub
End Class
