Partial Friend NotInheritable Class FileTreeForm

    ' The designer's controls under the names that FileTreeForm.EntryState gives them.
    Friend Button1 As ToolStripButton
    Friend Button2 As ToolStripSplitButton
    Friend Button3 As ToolStripButton
    Friend Button5 As ToolStripDropDownButton
    Friend ProgressBar1 As ToolStripProgressBar
    Friend TreeView1 As TreeView
    Friend FolderTree As TreeView
    Friend ListView1 As ListView
    Friend TabControl1 As FileExplorerControl
    Friend TabPage1 As TabPage
    Friend TabPage2 As TabPage
    Friend Label3 As ToolStripLabel
    Friend Label5 As ToolStripStatusLabel
    Friend lblVersion As ToolStripStatusLabel
    Friend lsMain As Label
    Friend NewFileToScan1 As ToolStripMenuItem
    ''' <summary>Shown when the join dialog is not to ask again; it opens that dialog.</summary>
    Friend JoinPartsButton As ToolStripButton
    ''' <summary>The panels of a scan's results view.</summary>
    Friend ReadOnly pnlDeepScanSave, pnlDeepScanCompleted, pnlDeepScanInterrupted As New Panel
    ''' <summary>The media player of the preview, Nothing where there is none.</summary>
    Friend MediaPlayer As Object
    ''' <summary>The files shown in FileList.</summary>
    Private _listed As New List(Of FileEntry)
    Private _search As SearchFilterForm

    ''' <summary>
    ''' InitializeComponent has to run before the aliases below are copied, since they take the
    ''' designer's control references. Every handler is wired here by AddHandler, because none of
    ''' these members use Handles.
    ''' </summary>
    Friend Sub New()
        InitializeComponent()
        Button1 = ToolStripButton1
        Button2 = ToolStripSplitButton1
        Button3 = ToolStripButton2
        Button5 = ToolStripDropDownButton1
        ProgressBar1 = ToolStripProgressBar1
        ' TreeView1 and FolderTree both point to the same FolderTreeView.
        TreeView1 = FolderTreeView
        FolderTree = FolderTreeView
        ListView1 = SourceListView
        TabControl1 = ExplorerTabs
        TabPage1 = FilesTabPage
        TabPage2 = SourceTabPage
        Label3 = ToolStripLabel2
        Label5 = ToolStripStatusLabel2
        lblVersion = ToolStripStatusLabel1
        lsMain = SourceLinkLabel
        NewFileToScan1 = ToolStripMenuItem1
        JoinPartsButton = ToolStripButton5
        ' The lambda drops Load's sender and arguments and calls DispatchLoad.
        AddHandler Load, Sub() DispatchLoad()
        AddHandler FormClosing, AddressOf HandleFormClosing
        AddHandler KeyDown, AddressOf HandleKeyDownShortcut
        AddHandler Timer1.Tick, AddressOf HandleTimerTick
        AddHandler ToolStripButton1.Click, AddressOf HandleStartClick
        AddHandler ToolStripButton2.Click, AddressOf ToggleStop
        AddHandler ToolStripButton5.Click, AddressOf HandleJoinPartsClick
        AddHandler ToolStripMenuItem12.Click, AddressOf ExportSelectedItems
        AddHandler ToolStripMenuItem1.Click, AddressOf HandleOpenClick
        AddHandler ToolStripMenuItem3.Click, AddressOf HandleOpenLayoutClick
        AddHandler ToolStripMenuItem4.Click, AddressOf HandleSaveImageClick
        AddHandler ToolStripMenuItem6.Click, AddressOf HandleAboutClick
        AddHandler FolderTreeView.AfterSelect, AddressOf HandleTreeAfterSelect
        ' FileList is virtual: each row is built on demand from _listed, so _listed and
        ' VirtualListSize must always be set together, as ShowFiles does.
        AddHandler FileList.RetrieveVirtualItem, AddressOf HandleRetrieveFileItem
        AddHandler FileList.SelectedIndexChanged, AddressOf HandleRowActivated
    End Sub

    Private Sub HandleTimerTick(ByVal sender As Object, ByVal e As EventArgs)
        UpdateProgressDisplay()
        RefreshControlStates()
    End Sub

    ''' <summary>Shows the sources in the sources tab.</summary>
    Private Sub ShowSources()
        ' The list is rebuilt from SourceList.Items. Each row's Tag keeps its LayoutItem so that
        ' HandleSaveImageClick can read it back through ListView1, which is this same control.
        SourceListView.Items.Clear()
        For Each source As LayoutItem In SourceList.Items
            SourceListView.Items.Add(New ListViewItem(New String() {source.ToString(), EventPump.FormatBytes(source.Capacity)}) With {.Tag = source})
        Next
    End Sub

    ''' <summary>Shows the status text in its colour, and the progress bar while busy.</summary>
    Private Sub ShowStatus(ByVal statusText As String, ByVal color As Color, ByVal busy As Boolean, ByVal progressValue As Integer)
        Label5.Text = statusText
        Label5.ForeColor = color
        ProgressBar1.Visible = busy
        ' The value is clamped because a progress bar rejects values outside its range. With
        ' Maximum 100, an input of 150 shows 100 and -5 shows 0.
        ProgressBar1.Value = Math.Max(0, Math.Min(ProgressBar1.Maximum, progressValue))
    End Sub

    Private Function GetRecoverySettings(ByVal method As ib.FolderLayout) As hb.RecoverySettings
        ' Only KeepFolders gives MakeFolders True; every other layout gives False.
        Return New hb.RecoverySettings With {.MakeFolders = (method = ib.FolderLayout.KeepFolders)}
    End Function

    ''' <summary>The file selected in the file list, or Nothing.</summary>
    Private Function GetSelectedFile() As FileEntry
        ' Nothing is returned when no row or several rows are selected. A row index can be used on
        ' _listed because virtual rows map one to one onto it.
        If FileList.SelectedIndices.Count <> 1 Then Return Nothing
        Return _listed(FileList.SelectedIndices(0))
    End Function

    ''' <summary>Searches the found files and lists the matches.</summary>
    Private Sub ShowSearch(ByVal sender As Object, ByVal e As EventArgs)
        ' The old form is reused only while it is not disposed and SearchFilterForm.RememberSearch
        ' is set; otherwise each search starts from a new form.
        If _search Is Nothing OrElse _search.IsDisposed OrElse Not SearchFilterForm.RememberSearch Then _search = New SearchFilterForm()
        ' A reused form still holds its last outcome, so it is reset first. A dialog closed
        ' without searching then stays at None and the method returns.
        _search._outcome = DialogOutcome.None
        _search.ShowDialog(Me)
        If _search._outcome <> DialogOutcome.Search OrElse _search._result Is Nothing Then Return
        ' The filter runs over the FolderEntry held in the Tag of each root node of the tree, as
        ' NewNode sets it.
        ShowFiles(_search._result.Apply(From node As TreeNode In TreeView1.Nodes Select CType(node.Tag, FolderEntry)))
        TabControl1.SelectedTab = FilesTabPage
    End Sub

    Private Sub ShowFiles(ByVal files As List(Of FileEntry))
        _listed = files
        FileList.VirtualListSize = files.Count
        ' Virtual rows are only fetched when painted, so the invalidate makes the new list show.
        FileList.Invalidate()
    End Sub

    Private Sub HandleRetrieveFileItem(ByVal sender As Object, ByVal e As RetrieveVirtualItemEventArgs)
        Dim entry As FileEntry = _listed(e.ItemIndex)
        ' The path column comes from GetPath, which walks up through every parent folder.
        e.Item = New ListViewItem(New String() {entry.Name, EventPump.FormatBytes(entry.SizeInBytes), entry.Modified.ToString(), entry.GetPath()})
    End Sub

    ''' <summary>
    ''' This recurses through folders only, so files never appear in the tree.
    ''' </summary>
    Private Function NewNode(ByVal folder As FolderEntry) As TreeNode
        Dim node As New TreeNode(folder.Name) With {.Tag = folder}
        For Each child As FileEntry In folder.Children
            If TypeOf child Is FolderEntry Then node.Nodes.Add(NewNode(CType(child, FolderEntry)))
        Next
        Return node
    End Function

    ''' <summary>The hex dump of a file's start; images and media in their own tabs where they can be shown.</summary>
    Private Sub Preview(ByVal entry As FileEntry)
        Dim volume As LayoutItem = VolumeContext.Volumes(entry.VolumeIndex)
        ' The hex tab is chosen first so that it stays selected when the image or media preview
        ' fails.
        PreviewTabControl.SelectedTab = PreviewTabPage4
        ' The dump covers at most the first 4096 bytes; a 100 byte file gives all 100.
        PreviewTextBox.Text = BoxedAppBridge.BuildHexDump(New IO.MemoryStream(volume.ReadRange(entry.DataOffset, Math.Min(entry.SizeInBytes, 4096), False)))
        ' Each call of this function reads the volume again, taking up to 4194304 bytes from the
        ' entry's offset.
        Dim data As Func(Of IO.MemoryStream) = Function() New IO.MemoryStream(volume.ReadRange(entry.DataOffset, Math.Min(entry.SizeInBytes, 4194304), False))
        Select Case BoxedAppBridge.ClassifyExtension(IO.Path.GetExtension(entry.Name))
            Case BoxedAppBridge.FileKind.Image
                Try
                    PreviewPictureBox.Image = Image.FromStream(data())
                    PreviewTabControl.SelectedTab = PreviewTabPage1
                Catch ex As ArgumentException
                    Log.Info(ex.Message)
                End Try
            Case BoxedAppBridge.FileKind.Audio, BoxedAppBridge.FileKind.Video
                If MediaPlayer Is Nothing Then BoxedAppBridge.EmbedMediaPlayer(MediaPlayer, Me, PreviewTabPage5)
                ' The media tab is chosen only when the data was mounted under WorkFolder, with
                ' the entry's own name, and the mount returned True.
                If BoxedAppBridge.MountStreamAsVirtualFile(data(), IO.Path.Combine(AppSettings.WorkFolder, entry.Name)) Then PreviewTabControl.SelectedTab = PreviewTabPage5
        End Select
    End Sub

    Private Sub HandleOpenClick(ByVal sender As Object, ByVal e As EventArgs)
        ' A cancelled dialog returns before the source list is touched.
        If OpenFileDialog2.ShowDialog(Me) <> DialogResult.OK Then Return
        Try
            OpenFileDialogAndImport()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' This runs whether the import worked or failed, so the tab shows whatever sources were
        ' added.
        ShowSources()
    End Sub

    Private Sub HandleOpenLayoutClick(ByVal sender As Object, ByVal e As EventArgs)
        If OpenFileDialog3.ShowDialog(Me) <> DialogResult.OK Then Return
        Try
            Dim layout As LayoutItem = LayoutParser.LoadLayout(OpenFileDialog3.FileName)
            ' A Nothing result from LoadLayout adds no source.
            If layout IsNot Nothing Then SourceList.Items.Add(layout)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ShowSources()
    End Sub

    Private Sub HandleSaveImageClick(ByVal sender As Object, ByVal e As EventArgs)
        ' The save runs only for a single selected source, whose Tag was set by ShowSources.
        If HasSingleSelection() Then FileExporter.SaveFile(SaveFileDialog2, CType(ListView1.SelectedItems(0).Tag, LayoutItem), Me)
    End Sub

    Private Sub HandleAboutClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Using disposes the dialog once its modal display ends.
        Using about As New AboutDialog()
            about.ShowDialog(Me)
        End Using
    End Sub
End Class
