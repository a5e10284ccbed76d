' Runs a recovery window in three stages. A source is picked from a list and probed with a
' sector-0 read, then VolumeContext.Scan adds each found root to the tree while
' UpdateProgressDisplay and RefreshControlStates copy the shared VolumeContext and Checkpoint
' state into the status line, buttons and checkpoint writes. Selecting a folder node lists its
' non-folder children. Exporting asks for a destination, then ProcessTree walks the root nodes and
' ProcessNode copies file data in chunks, keeping BytesRecovered and FilesRecovered current.
' Images chosen in the open dialog are sorted by extension, and differencing disks are linked to
' their parents so that only disks no other disk names as parent are listed.
Imports System.IO
Imports e
Imports uz

Partial Friend NotInheritable Class FileTreeForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When this is non-empty as a scan finishes, UpdateProgressDisplay asks the reset question
    ''' through NotifyStateReset.
    ''' </summary>
    Private _pendingStatus As String
    ''' <summary>
    ''' Set when a scan starts; the completion status and the stop-request message show the time
    ''' elapsed since then.
    ''' </summary>
    Private _startedAt As Date
    ''' <summary>
    ''' Holds the previous VolumeContext.Running value, so that UpdateProgressDisplay can detect the
    ''' change from running to stopped exactly once.
    ''' </summary>
    Private _wasRunning As Boolean
    ''' <summary>
    ''' Ensures that the stop-request message and its checkpoint write in RefreshControlStates
    ''' happen only once until something resets this flag.
    ''' </summary>
    Friend _warningShown As Boolean
    ''' <summary>
    ''' Set just before ProcessTree so that the Finally block can report how long the export took.
    ''' </summary>
    Private _operationStart As Date
    ''' <summary>
    ''' Set only after ExportSelectedItems passes all its early exits and leaves the lock.
    ''' </summary>
    Private _exportCompleted As Boolean

    Private Sub DispatchLoad()
        If TraceSettings.Enabled Then
            ' The trace lines record the method name and the managed thread id, so that nested or
            ' cross-thread calls can be matched in the trace output.
            If TraceSettings.Enabled Then : Trace.WriteLine("" & "Form1.SubInit()" & " #" & System.Threading.Thread.CurrentThread.ManagedThreadId.ToString & " " & "Started") : End If

            'Initialize

            Startup.Initialize()

            Me.Text = AppInfo.Title
            ' The window cannot be resized below 600 by 480 pixels.
            Me.MinimumSize = New Size(600, 480)
            Me.Icon = VirtualDisks.ToIcon(AppIcon.Data)
            ShowSources()

            If TraceSettings.Enabled Then : Trace.WriteLine("" & "Form1.SubInit()" & " #" & System.Threading.Thread.CurrentThread.ManagedThreadId.ToString & " " & "Done") : End If
        End If

    End Sub

    ''' <summary>
    ''' Decides whether a list row passes the filter. The row's Tag must be an ItemCollection, and
    ''' the row must have a second column whose text contains the table string, compared in lower
    ''' case.
    ''' </summary>
    Private Function IsItemVisibleInFilter(ByVal litem As ListViewItem) As Boolean
        Dim lnode As LayoutItem
        lnode = CType(litem.Tag, LayoutItem)

        Dim lbResult As Boolean

        ' A row whose Tag is not an ItemCollection is rejected at once, before any cast is
        ' attempted.
        If Not TypeOf (lnode) Is LayoutParser.ItemCollection Then
            lbResult = False

        ElseIf litem.SubItems.Count < 2 Then
            lbResult = False

        ElseIf Not litem.SubItems(1).Text.ToLower.Contains(StringTable.dbz(-1496897938).ToLower) Then
            lbResult = False

        ElseIf TypeOf (lnode) Is LayoutParser.ImageItem Then
            If DirectCast(lnode, LayoutParser.GraphItem).GraphIndex > 0 Then
                lbResult = False
            Else
                lbResult = True
            End If
        Else
            Dim lfolder As LayoutParser.ItemCollection
            lfolder = CType(lnode, LayoutParser.ItemCollection)
            lbResult = False
            ' Follows the chain of first children down through nested collections. The result
            ' depends only on the first ImageItem reached, which must have GraphIndex 0 and Role
            ' FolderWith. An empty collection, or a first child that is neither a collection nor
            ' an image, leaves the result False.
            Do While lfolder.Items.Count > 0
                If TypeOf lfolder.Items(0) Is LayoutParser.ImageItem Then
                    lbResult = (DirectCast(lfolder.Items(0), LayoutParser.ImageItem).GraphIndex = 0 AndAlso lfolder.Items(0).Role = e.NodeKind.FolderWith)
                    Exit Do
                End If
                If Not TypeOf (lfolder.Items(0)) Is LayoutParser.ItemCollection Then
                    lbResult = False
                    Exit Do
                End If
                lfolder = CType(lfolder.Items(0), LayoutParser.ItemCollection)
            Loop
        End If

        Return lbResult

    End Function

    Private Function IsExcludedPath(ByVal fsName As String) As Boolean

        ' Both table strings are compared against the lower-cased name, and either match marks the
        ' path as excluded.
        Return fsName.ToLower.Contains(StringTable.dbz(-1496898019)) Or fsName.ToLower.Contains(StringTable.dbz(-1496898025))
    End Function

    ''' <summary>
    ''' Opens a SourceErrorMessage window for the device without blocking, because Show is not
    ''' modal. HandleStartClick calls this when the sector-0 probe fails.
    ''' </summary>
    Friend Sub ShowSourceFailed(ByVal device As LayoutItem)

        If TraceSettings.Enabled Then
            ' The trace includes the device's bto and btq values so that the failing source can be
            ' identified in the log.
            If TraceSettings.Enabled Then : Trace.WriteLine("" & "Form1.SubFailed()" & " #" & System.Threading.Thread.CurrentThread.ManagedThreadId.ToString & " " & "Started  Device:" & device.bto & " " & device.btq) : End If
            Dim lfrmFailed As SourceErrorMessage
            lfrmFailed = New SourceErrorMessage(device)
            lfrmFailed.Show()

            If TraceSettings.Enabled Then : Trace.WriteLine("" & "Form1.SubFailed()" & " #" & System.Threading.Thread.CurrentThread.ManagedThreadId.ToString & " " & "Done    Device:" & device.bto & " " & device.btq) : End If
        End If

    End Sub

    Private Sub HandleTreeMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    ''' <summary>
    ''' Only folder nodes change the file list. Their direct non-folder children are materialised
    ''' with ToList and passed to ShowFiles, and subfolders are left to the tree itself.
    ''' </summary>
    Private Sub HandleTreeAfterSelect(ByVal sender As System.Object, ByVal e As TreeViewEventArgs)
        If TypeOf e.Node.Tag Is FolderEntry Then
            ShowFiles(CType(e.Node.Tag, FolderEntry).Children.Where(Function(entry) Not TypeOf entry Is FolderEntry).ToList())
        End If
    End Sub

    Private Sub SelectTab(ByVal page As TabPage)
        Me.TabControl1.SelectedTab = page
    End Sub

    ''' <summary>
    ''' Asks a Yes/No question with Yes as the default button. Only a Yes answer sets
    ''' VolumeContext.ResetAgreed, and No leaves it at its previous value.
    ''' </summary>
    Private Sub NotifyStateReset()
        If TraceSettings.Enabled Then
            Dim llroption As MsgBoxStyle
            Dim llrReply As MsgBoxResult
            Dim llrMsg As String

            ' The style is built by adding flag values, which works because YesNo, DefaultButton1
            ' and Exclamation occupy separate bits.
            llroption = MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Exclamation

            llrMsg = oz.eqr(StringTable.dbz(-1496898569)) & lk.kj(oz.eqr(StringTable.dbz(-1496898488))) & oz.eqr(StringTable.dbz(-1496898488))
            llrReply = MsgBox(oz.eqr(StringTable.dbz(-1496898622)) & " " & llrMsg, llroption, oz.eqr(StringTable.dbz(-1496898366)))
            If llrReply = vbYes Then
                VolumeContext.ResetAgreed = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Updates the status line and progress bar from VolumeContext. It treats the first call after
    ''' Running turns False as completion, and every other call as an in-progress update.
    ''' </summary>
    Private Sub UpdateProgressDisplay()
        Dim llfPercentDone As Double

        llfPercentDone = VolumeContext.DoneFraction

        ' DoneFraction is clamped to the range 0 to 1, so that the progress-bar value below stays
        ' between 0 and Maximum.
        If llfPercentDone < 0.0 Then
            llfPercentDone = 0.0
        End If

        If llfPercentDone > 1.0 Then
            llfPercentDone = 1.0
        End If

        Dim llstrResult As String
        Dim llrMsgType As MsgBoxStyle
        Dim llColor As Drawing.Color

        llstrResult = String.Empty

        ' The completion branch needs _wasRunning to be True, which HandleStartClick sets before
        ' the scan starts. Resetting it here stops a second completion message from appearing on
        ' the next call.
        If _wasRunning And VolumeContext.Running = False Then
            'Just finished
            _wasRunning = VolumeContext.Running
            Me.Button3.Enabled = False
            Me.Button1.Enabled = True

            If _pendingStatus <> String.Empty Then
                NotifyStateReset()
            End If

            llrMsgType = MsgBoxStyle.Information
            If VolumeContext.Stopped Then
                llstrResult = oz.eqr(StringTable.dbz(-1496899145))
            Else
                llstrResult = oz.eqr(StringTable.dbz(-1496899252))
            End If
            ' Finding no files raises the message to Exclamation.
            If VolumeContext.FilesFound = 0 Then
                llstrResult = llstrResult & StringTable.dbz(-1496882168) & oz.eqr(StringTable.dbz(-1496899209))
                llrMsgType = MsgBoxStyle.Exclamation
                ' It rises further to Critical when nearly the whole source was read. For example,
                ' 995 of 1000 sectors gives 0.995, which exceeds 0.99.
                If ul.SectorsRead / VolumeContext.ScannedSource.SectorCount > 0.99 Then
                    llstrResult = llstrResult & StringTable.dbz(-1496882168) & oz.eqr(StringTable.dbz(-1496899314))
                    llrMsgType = MsgBoxStyle.Critical
                End If
            End If

            ' The result box is skipped while the window is minimised, but the status line below
            ' is still updated.
            If Me.WindowState <> FormWindowState.Minimized Then
                MessageBox.Show(Me, llstrResult, oz.eqr(StringTable.dbz(-1496899428)), MessageBoxButtons.OK, CType(llrMsgType, MessageBoxIcon))
            End If
            ShowStatus(StringTable.dbz(-1496899448) & EventPump.FormatSeconds(Now.Subtract(_startedAt).TotalSeconds) & StringTable.dbz(-1496882168) & llstrResult, System.Drawing.SystemColors.ControlText, False, 0)

        Else
            'Running/Part-Window-state
            If VolumeContext.Running And EventPump.ScanWaiting Then
                ' While the scan is waiting, the bar still moves. For example, with a fraction of
                ' 0.5 and Maximum 1000, the bar value is 500.
                ShowStatus(StringTable.dbz(-1496899400), Color.Blue, False, CInt(llfPercentDone * Me.ProgressBar1.Maximum))
            ElseIf VolumeContext.Running Then
                llColor = System.Drawing.SystemColors.ControlText
                ' Zero files found turns the status red. Otherwise the text reports
                ' VolumeContext.FileSystemsFound through the format string.
                If VolumeContext.FilesFound = 0 Then
                    llColor = Color.Red
                    llstrResult = oz.eqr(StringTable.dbz(-1496899520))
                Else
                    llstrResult = String.Format(oz.eqr(StringTable.dbz(-1496899563)), VolumeContext.FileSystemsFound)
                End If
                ShowStatus(StringTable.dbz(-1496898623) & (llfPercentDone * 100).ToString(StringTable.dbz(-1496881935)) & StringTable.dbz(-1496898574) & llstrResult, llColor, True, CInt(llfPercentDone * Me.ProgressBar1.Maximum))
            End If
        End If

        ' Recorded on every call, so the next call compares against the current state.
        _wasRunning = VolumeContext.Running
    End Sub

    ''' <summary>
    ''' Refreshes the buttons, the read-only label and checkpoint writing. Nothing changes while
    ''' EventPump.HoldControlStates is True.
    ''' </summary>
    Private Sub RefreshControlStates()

        If Not EventPump.HoldControlStates Then

            Dim lftRefreshButt As Boolean
            ' Button5 is enabled on TabPage1 only when the tree has nodes. It is written only on a
            ' change, so the control is not repainted needlessly.
            lftRefreshButt = Me.TabControl1.SelectedTab.Equals(Me.TabPage1) And Me.TreeView1.Nodes.Count > 0
            If lftRefreshButt <> Me.Button5.Enabled Then
                Me.Button5.Enabled = lftRefreshButt
            End If

            ' On TabPage2, Button5 is always enabled, overriding the rule above.
            If Me.TabControl1.SelectedTab.Equals(Me.TabPage2) Then
                Me.Button5.Enabled = True
            End If

            Dim lfiHighestFs As kz.la
            lfiHighestFs = kz.la.AllOK

            Dim lfiHighestFsReadOnly As kz.la
            lfiHighestFsReadOnly = es.brl()


            ' The counts for the first file-system group are summed into llNumFat, and the second
            ' group below into llNumFat2.
            Dim llNumFat As Long
            llNumFat = 0
            llNumFat = llNumFat + DiskInfo.bxk(FileSystems.FsType.FAT)
            llNumFat = llNumFat + DiskInfo.bxk(FileSystems.FsType.exFAT)

            llNumFat = llNumFat + DiskInfo.bxk(FileSystems.FsType.NTFS)
            llNumFat = llNumFat + DiskInfo.bxk(FileSystems.FsType.ReFS)
            llNumFat = llNumFat + DiskInfo.bxk(FileSystems.FsType.ReFs_v2)

            Dim llNumFat2 As Long
            llNumFat2 = 0
            llNumFat2 = llNumFat2 + DiskInfo.bxk(FileSystems.FsType.Hfs)
            llNumFat2 = llNumFat2 + DiskInfo.bxk(FileSystems.FsType.HfsPlus)
            llNumFat2 = llNumFat2 + DiskInfo.bxk(FileSystems.FsType.APFS)
            llNumFat2 = llNumFat2 + DiskInfo.bxk(FileSystems.FsType.UfsBE)
            llNumFat2 = llNumFat2 + DiskInfo.bxk(FileSystems.FsType.UfsLE)
            llNumFat2 = llNumFat2 + DiskInfo.bxk(FileSystems.FsType.Xfs)
            llNumFat2 = llNumFat2 + DiskInfo.bxk(FileSystems.FsType.Ext)
            llNumFat2 = llNumFat2 + DiskInfo.bxk(FileSystems.FsType.Btrfs)

            ' The checks run in order, so a later one overrides an earlier one. For example, 1500
            ' in the first group and 1200 in the second ends at Ext2, not FatAll.
            If llNumFat > 1000 Then
                lfiHighestFs = kz.la.FatAll
            End If

            If llNumFat2 > 1000 Then
                lfiHighestFs = kz.la.Ext2
            End If

            If ul.gmw Then
                lfiHighestFs = kz.la.Ext2
            End If

            ' The comparison relies on the numeric order of the la values. The label is shown only
            ' when the required level is above the one returned by brl, and its text is written
            ' only when it differs.
            If lfiHighestFs > lfiHighestFsReadOnly Then
                Dim lsReadOnlyInfo As String
                lsReadOnlyInfo = es.brm(lfiHighestFs)
                lsReadOnlyInfo = StringTable.dbz(-1496898579) & lsReadOnlyInfo.ToUpper
                If Me.Label3.Text <> lsReadOnlyInfo Then
                    Me.Label3.Text = lsReadOnlyInfo
                End If
                If Me.Label3.Visible = False Then
                    Me.Label3.Visible = True
                End If
            End If


            Me.Button3.Enabled = VolumeContext.Running AndAlso ul.Stopping = False

            If ul.StopRequested Then
                Me.Button3.Text = oz.eqr(StringTable.dbz(-1496898666))
                ' On the first stop request with a resumable state, the message is shown and a
                ' checkpoint is written. Button1 is then enabled, and the early Return skips
                ' nothing else in this method.
                If _warningShown = False AndAlso VolumeContext.Resumable Then
                    _warningShown = True
                    MessageBox.Show(Me, oz.eqr(StringTable.dbz(-1496898685)) & StringTable.dbz(-1496882168) & EventPump.FormatSeconds(Now.Subtract(_startedAt).TotalSeconds) & StringTable.dbz(-1496882168) & oz.eqr(StringTable.dbz(-1496898726)) & StringTable.dbz(-1496882168) & oz.eqr(StringTable.dbz(-1496898704)), oz.eqr(StringTable.dbz(-1496898872)), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                    Checkpoint.Write()
                    Me.Button1.Enabled = True
                    Return
                End If
            Else
                Me.Button3.Text = oz.eqr(StringTable.dbz(-1496897977))
                ' Between stops, a checkpoint is written when progress grows by PercentStep or
                ' when HoursStep has passed. For example, with LastPercent 40, PercentStep 5 and a
                ' fraction of 0.456, CInt gives 46, and 46 minus 40 is 6, so a checkpoint is
                ' written.
                If CInt(VolumeContext.DoneFraction * 100) - Checkpoint.LastPercent >= Checkpoint.PercentStep Or Now.Subtract(Checkpoint.LastTime).TotalHours >= Checkpoint.HoursStep Then
                    Checkpoint.Write()
                End If
            End If
        End If
    End Sub

    Private Sub HandleShownEvent(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' Returns the view to the source-list state. It clears the found totals, the tree and the file
    ''' list, and hides the three deep-scan panels that ShowResultsView shows.
    ''' </summary>
    Private Sub ResetTreeView()

        Me.Button5.Enabled = True
        Me.Button5.Text = oz.eqr(StringTable.dbz(-1496898832))
        Me.lsMain.Visible = True

        Me.pnlDeepScanSave.Visible = False
        Me.pnlDeepScanCompleted.Visible = False
        Me.pnlDeepScanInterrupted.Visible = False

        FoundTotals.Folders = 0
        FoundTotals.Files = 0
        Me.TreeView1.Nodes.Clear()
        ShowFiles(New List(Of FileEntry))


    End Sub

    Private Sub HandleTabSelected(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Function HasSingleSelection() As Boolean

        If Me.ListView1.SelectedItems.Count = 1 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Prepares the work folder under VolumeContext.SyncRoot. Every subfolder except the one
    ''' holding Checkpoint.FilePath is deleted; the checkpoint file is then copied to SavedFolder if
    ''' its hash is current, and its folder is removed.
    ''' </summary>
    Private Sub ClearStagingFolder()
        SyncLock VolumeContext.SyncRoot
            Dim workFolder As New DirectoryInfo(AppSettings.WorkFolder)
            Try
                ' The drive is chosen from the first character of the root name, which assumes a
                ' lettered drive root. Any failure falls through to the empty Catch.
                Dim drive As New DriveInfo(workFolder.Root.Name.Substring(0, 1))
                ' The threshold is 2L times 1024 cubed, which is 2,147,483,648 bytes. Below it,
                ' checkpointing is disabled and the Return skips the copy stage.
                If drive.AvailableFreeSpace < 2L * 1024 * 1024 * 1024 Then
                    'Don't permanetly not use!!
                    Checkpoint.Enabled = False
                    Return
                Else
                    Dim dirs As DirectoryInfo() = workFolder.GetDirectories()
                    For i = 0 To dirs.Length - 1
                        Dim subdir As DirectoryInfo
                        subdir = dirs(i)
                        ' Folder paths are compared in lower case. When FilePath is empty, OrElse
                        ' avoids building a FileInfo and every subfolder is deleted.
                        If Checkpoint.FilePath = String.Empty OrElse subdir.FullName.ToLower() <> (New FileInfo(Checkpoint.FilePath)).DirectoryName.ToLower() Then
                            subdir.Delete(True)
                        End If
                    Next
                End If
            Catch

            End Try

            Try
                System.IO.Directory.CreateDirectory(Checkpoint.SavedFolder)
                Dim fi As New FileInfo(Checkpoint.FilePath)
                ' The copy happens only when the stored file's hash matches the current state. The
                ' folder delete that follows runs either way, so a stale checkpoint is discarded.
                If Checkpoint.HashOfFile(Checkpoint.FilePath) = Checkpoint.CurrentHash() Then
                    fi.CopyTo(System.IO.Path.Combine(Checkpoint.SavedFolder, fi.Name), True)
                End If
                Dim checkpointFolder As New DirectoryInfo(fi.DirectoryName)
                checkpointFolder.Delete(True)
            Catch

            End Try
        End SyncLock
    End Sub

    Private Sub NotifyLoaded()

    End Sub

    Private Sub HandleSearchTextChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub HandleCheckChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub NotifyRefresh()

    End Sub

    ''' <summary>
    ''' Starts a scan of the single selected source. A failed read of sector 0 stops here, before
    ''' any view state is reset.
    ''' </summary>
    Private Sub HandleStartClick(ByVal sender As Object, ByVal e As EventArgs)
        If Not HasSingleSelection() Then Return
        Dim source As LayoutItem = CType(Me.ListView1.SelectedItems(0).Tag, LayoutItem)
        If Not source.ReadSector(0, DiskModel.EmptySector, False) Then
            ShowSourceFailed(source)
            Return
        End If
        ResetTreeView()
        ShowResultsView()
        _startedAt = Now
        ' Setting _wasRunning before Scan lets UpdateProgressDisplay report completion even for a
        ' scan that ends at once. The callback adds each found root as a top-level tree node.
        _wasRunning = True
        VolumeContext.Scan(source, Sub(root) Me.TreeView1.Nodes.Add(NewNode(root)))
        Me.Button2.Enabled = True
    End Sub

    Private Sub HandleStopClick(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' Returns False when slot 4 of VolumeContext.Volumes is empty. Otherwise it asks that volume,
    ''' cast to VolumeItem, whether it holds the folder.
    ''' </summary>
    Private Function CanProcessItem(ByVal f As FolderEntry) As Boolean
        Dim llResult As Boolean
        llResult = False

        If VolumeContext.Volumes(4) Is Nothing = True Then Return llResult


        llResult = CType(VolumeContext.Volumes(4), id.VolumeItem).HoldsFolder(f)

        Return llResult
    End Function

    Private Sub ReportProgress(ByVal cLastNewFile As String)

        Dim fraction As Double

        ' A zero or negative total gives 0, so the division cannot fail. For example, 50 MB
        ' recovered of 200 MB gives 0.25.
        If VolumeContext.BytesToRecover <= 0 Then
            fraction = 0
        Else
            fraction = VolumeContext.BytesRecovered / VolumeContext.BytesToRecover 'This is number to mult by
        End If

        CancellationCheck.ShowProgress(cLastNewFile, fraction)

        ' Pumping events here keeps the window responsive and lets a cancel request be seen
        ' between files.
        EventPump.DoEvents()
    End Sub

    ''' <summary>
    ''' Recursively copies one folder's files into cCopyTo, adding a subfolder when the layout's
    ''' MakeFolders is set. A node that is not a FolderEntry returns at once.
    ''' </summary>
    Private Sub ProcessNode(ByVal cCopyTo As String, ByVal node As FoundNode, ByVal bCopyDeletedFiles As Boolean, ByVal bRecursive As Boolean)

        Dim llMethod As ib.FolderLayout

        llMethod = CancellationCheck.RecoveryLayout
        Dim entry As FileEntry
        Dim folder As FolderEntry = TryCast(node, FolderEntry)
        If folder Is Nothing Then Return
        Dim cDir As String = cCopyTo
        If GetRecoverySettings(llMethod).MakeFolders Then cDir = IO.Path.Combine(cCopyTo, folder.Name)
        IO.Directory.CreateDirectory(cDir)
        For Each entry In folder.Children
            If CancellationCheck.IsCancelled() Then Return
            If TypeOf entry Is FolderEntry Then
                If bRecursive Then ProcessNode(cDir, entry, bCopyDeletedFiles, bRecursive)
                Continue For
            End If
            Dim cFile As String = IO.Path.Combine(cDir, entry.Name)
            Dim Writer As New lc.RecoveredFileWriter(cFile)
            ' The size is counted before copying, so the progress fraction moves ahead.
            ' FinalizeEntryTransfer subtracts it again if the copy is cancelled.
            VolumeContext.BytesRecovered += entry.SizeInBytes
            Dim done As Long = 0
            ' Data is read in chunks of at most 1 MiB. For example, 2,500,000 bytes is read as
            ' 1,048,576, then 1,048,576, then 402,848.
            Do While done < entry.SizeInBytes
                EventPump.DoEvents()
                If CancellationCheck.IsCancelled() Then
                    FinalizeEntryTransfer(folder, entry, cFile, Writer)
                    Return
                End If
                Dim data As Byte() = VolumeContext.Volumes(entry.VolumeIndex).ReadRange(entry.DataOffset + done, Math.Min(1048576, entry.SizeInBytes - done), False)
                ' An empty read ends the loop early. The file is still closed and counted, with
                ' only the bytes read so far.
                If data.Length = 0 Then Exit Do
                Writer.Write(data, 0, data.Length)
                done += data.Length
            Loop
            Writer.Close()
            VolumeContext.FilesRecovered += 1
            ReportProgress(cFile)
        Next
    End Sub

    ''' <summary>
    ''' Undoes a cancelled copy. It sets TransferDropped, removes the file's size from
    ''' BytesRecovered, deletes the partial file and increments the folder's DroppedFiles.
    ''' </summary>
    Private Sub FinalizeEntryTransfer(ByVal f As FolderEntry, ByVal entry As FileEntry, ByVal cFile As String, ByVal Writer As lc.RecoveredFileWriter)
        CancellationCheck.TransferDropped = True
        VolumeContext.BytesRecovered -= entry.SizeInBytes
        ReportProgress(cFile)
        Try
            ' The writer is closed only when the file exists, and any failure to close or delete
            ' it is ignored.
            If IO.File.Exists(cFile) Then
                Writer.Close()
                IO.File.Delete(cFile)
            End If
        Catch

        End Try

        f.DroppedFiles.Increment()

    End Sub

    Private Sub NotifyFileSelected(ByVal cDir As String)

    End Sub

    Private Sub HandleFormActivate(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' Sorts each chosen file by extension. Plain images go straight into SourceList, while virtual
    ''' and disk formats that open successfully are gathered and passed to AddEntries together.
    ''' </summary>
    Private Sub OpenFileDialogAndImport()
        Dim cFileDirName As String
        Dim disks As System.Collections.Generic.List(Of LayoutItem)
        Dim image As LayoutItem, vhd As LayoutItem, disk As LayoutItem

        disks = New System.Collections.Generic.List(Of LayoutItem)

        For Each cFileDirName In Me.OpenFileDialog2.FileNames
            image = Nothing
            If IsTypeOneFile(cFileDirName) Then

                vhd = Nothing

                vhd = VirtualDisks.OpenVhd(cFileDirName)
                If vhd Is Nothing = False Then disks.Add(vhd)

            ElseIf IsTypeTwoFile(cFileDirName) Then
                disk = Nothing
                disk = DiskFormats.OpenDisk(cFileDirName)
                If disk Is Nothing = False Then disks.Add(disk)

            Else
                image = New e.ImageLayoutItem(cFileDirName)
            End If

            If Not image Is Nothing Then
                SourceList.Items.Add(image)
            End If
        Next

        AddEntries(disks)
    End Sub

    Private Function IsTypeOneFile(ByVal cFileName As String) As Boolean
        Dim result As Boolean

        ' Names shorter than four characters are rejected. Strings.Right returns the whole string
        ' when asked for more characters than it has.
        If cFileName.Length < 4 Then
            result = False
        Else
            result = Strings.Right(cFileName, 4).ToLower = StringTable.dbz(-1496907056) Or Strings.Right(cFileName, 5).ToLower = StringTable.dbz(-1496896406)
        End If
        Return result
    End Function

    Private Function IsTypeTwoFile(ByVal cFileName As String) As Boolean
        Dim result As Boolean


        If cFileName.Length < 4 Then
            result = False
        Else
            ' Checks the last five or six characters against the table strings, compared in lower
            ' case.
            result = Strings.Right(cFileName, 5).ToLower = StringTable.dbz(-1496907037) Or Strings.Right(cFileName, 6).ToLower = StringTable.dbz(-1496896410)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Parents must be linked by ResolveDiffPairs before FindUniqueEntries runs, because that
    ''' filter reads Parent. For example, base A and child B with parent A leave only B in the list.
    ''' </summary>
    Friend Sub AddEntries(ByVal disks As System.Collections.Generic.List(Of LayoutItem))


        ResolveDiffPairs(disks)

        Dim uniqueDisks As System.Collections.Generic.List(Of VirtualDisks.VirtualDiskItem)

        uniqueDisks = FindUniqueEntries(disks)
        Dim disk As VirtualDisks.VirtualDiskItem

        For Each disk In uniqueDisks
            SourceList.Items.Add(disk)
        Next
    End Sub

    Private Sub ResolveDiffPairs(ByVal disks As System.Collections.Generic.List(Of LayoutItem))
        Dim item As LayoutItem, disk As VirtualDisks.VirtualDiskItem

        ' Every item is cast to VirtualDiskItem, so the list must hold only that type. Only Diff
        ' disks are given a parent, which is looked up in the same list.
        For Each item In disks
            disk = CType(item, VirtualDisks.VirtualDiskItem)
            Select Case disk.Kind
                Case VirtualDisks.DiskKind.Diff
                    Dim parentDisk As VirtualDisks.VirtualDiskItem
                    parentDisk = CType(VirtualDisks.FindParent(disks, disk), VirtualDisks.VirtualDiskItem)
                    disk.SetParent(parentDisk)
            End Select
        Next

    End Sub

    Private Function FindUniqueEntries(ByVal disks As System.Collections.Generic.List(Of LayoutItem)) As System.Collections.Generic.List(Of VirtualDisks.VirtualDiskItem)
        Dim otherItem As LayoutItem
        Dim item As LayoutItem, disk As VirtualDisks.VirtualDiskItem, other As VirtualDisks.VirtualDiskItem
        Dim uniqueDisks As System.Collections.Generic.List(Of VirtualDisks.VirtualDiskItem)

        uniqueDisks = New System.Collections.Generic.List(Of VirtualDisks.VirtualDiskItem)

        ' Compares every pair of disks, so the cost grows with the square of the count. A disk is
        ' dropped when any other disk names it as its parent.
        For Each item In disks
            disk = CType(item, VirtualDisks.VirtualDiskItem)

            Dim isUnique As Boolean
            isUnique = True

            For Each otherItem In disks
                other = CType(otherItem, VirtualDisks.VirtualDiskItem)
                If disk.Equals(other) = False AndAlso other.Parent Is Nothing = False AndAlso other.Parent.Equals(disk) Then
                    isUnique = False
                    Exit For
                End If
            Next

            If isUnique Then
                uniqueDisks.Add(disk)
            End If
        Next
        Return uniqueDisks
    End Function

    Private Sub HandleTreeRightClick(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub NotifyRefreshRequested()

    End Sub

    Private Sub HandleExpandAll(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub HandleCollapseAll(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub HandleSelectAll(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Function ConfirmPath(ByVal cCopyTo As String) As Boolean
        ConfirmPath = True


    End Function

    Private Sub ApplyQueue(ByVal fcLiRes As System.Collections.Generic.List(Of FileEntry))

    End Sub

    Private Sub HandleFilterChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub HandleSortChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub HandleViewChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Function FindEntryByPath(ByVal c_sKey As String) As LayoutItem

    End Function

    Private Sub HandleRowActivated(ByVal sender As Object, ByVal e As EventArgs)
        ' Previews only when GetSelectedFile returns an entry. A missing selection is ignored.
        Dim entry As FileEntry = GetSelectedFile()
        If entry IsNot Nothing Then Preview(entry)
    End Sub

    Friend Sub NotifyEntryChanged(ByVal node As LayoutItem)

    End Sub

    Private Sub HandleFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        BoxedAppBridge.ShutdownSdk()
    End Sub

    Private Sub HandleResizeEnd(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub HandleMinimized(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub HandleRestored(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub HandleIdleUpdate(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub NotifyStatusChanged(ByVal esMode As EventPump.StatusMode)

    End Sub

    Private Sub HandleBrowseClick(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub HandleCancelClick(ByVal sender As Object, ByVal e As EventArgs)
    End Sub


    ''' <summary>
    ''' Flips StopRequested, clears Label5 and changes Button3's text to match. Button1 is enabled
    ''' only while a stop is requested.
    ''' </summary>
    Private Sub ToggleStop(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ul.StopRequested = Not ul.StopRequested
        Me.Label5.Text = String.Empty

        If ul.StopRequested Then
            Me.Button3.Text = oz.eqr(StringTable.dbz(-1496898666))
            Me.Button1.Enabled = True
        Else
            Me.Button3.Text = oz.eqr(StringTable.dbz(-1496897977))
            Me.Button1.Enabled = False
        End If
    End Sub

    Private Sub HandleJoinPartsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SplitParts.AskToJoin(True)
    End Sub

    Private Sub ExportSelectedItems(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Writes the window title and version to the diagnostic log before any check that may
        ' exit.
        DiagnosticLog.Write(Me.Text & StringTable.dbz(-1496895769) & Me.lblVersion.Text)

        au.alr = False
        If SplitParts.AskToJoin(False) Then Exit Sub

        ' When brf returns False, the export is abandoned after NotifyRefreshRequested.
        If es.brf() = False Then
            NotifyRefreshRequested()
            Exit Sub
        End If

        lc.RecoveredFileWriter.ResetWritten()

        ' The whole export holds VolumeContext.SyncRoot, the same lock that ClearStagingFolder
        ' takes.
        SyncLock VolumeContext.SyncRoot
            VolumeContext.BytesRecovered = 0
            Dim lsFirstCopyToDrive As String
            lsFirstCopyToDrive = String.Empty
            Dim lSaveFileDialogOption1 As SaveFileDialog
            Dim lFolderBrowserOption2 As FolderBrowserDialog
            lSaveFileDialogOption1 = Me.SaveFileDialog1
            lFolderBrowserOption2 = Me.FolderBrowserDialog1

            Dim lbChoose As Boolean
            lbChoose = EventPump.ChooseDestination(lsFirstCopyToDrive, lSaveFileDialogOption1, lFolderBrowserOption2)
            ' The dialog locals are written back to the form, so whatever instances
            ' ChooseDestination left in them are reused next time.
            Me.FolderBrowserDialog1 = lFolderBrowserOption2
            Me.SaveFileDialog1 = lSaveFileDialogOption1

            If Not lbChoose Then Exit Sub

            If ConfirmPath(lsFirstCopyToDrive) = False Then Exit Sub


            Log.Info(StringTable.dbz(-1496896706), lsFirstCopyToDrive, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
            Try
                AppSettings.Save(StringTable.dbz(-1496895854), 0, Me.FolderBrowserDialog1.SelectedPath)
                CancellationCheck.ReportStatus(StringTable.dbz(-1496895868), True, True, Nothing, True)
                ' Math.Max keeps the total at least 1 byte. ProcessTree then replaces it with
                ' FoundTotals.Bytes.
                VolumeContext.BytesToRecover = Math.Max(CType(Me.TreeView1.SelectedNode.Tag, FoundNode).SizeInBytes, 1)
                kz.ejf = kz.la.AllOK
                CancellationCheck.ReportStatus(StringTable.dbz(-1496895838), True, True, Nothing, True)

                _operationStart = Now
                ProcessTree(lsFirstCopyToDrive, Me.TreeView1)


            Finally


                ' Finally updates the elapsed-time label and calls CancellationCheck.Finish even
                ' when ProcessTree throws.
                Me.Label5.Text = oz.eqr(StringTable.dbz(-1496894441)) & EventPump.FormatSeconds(Now.Subtract(_operationStart).TotalSeconds)
                CancellationCheck.Finish()
            End Try

            ' A warning is shown when the value set to AllOK before the copy has changed during
            ' it.
            If kz.ejf <> kz.la.AllOK Then
                MessageBox.Show(Me, oz.eqr(StringTable.dbz(-1496894401)) & es.brm(kz.ejf) & oz.eqr(StringTable.dbz(-1496895989)), oz.eqr(StringTable.dbz(-1496895959)), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End SyncLock
        _exportCompleted = True
    End Sub

    ''' <summary>
    ''' Resets the recovery counters, creates the destination through EventPump.CreateFolder and
    ''' copies each root node recursively. Every root Tag must be a FolderEntry, because each one is
    ''' cast after its copy to clear its state.
    ''' </summary>
    Friend Sub ProcessTree(ByVal cCopyTo As String, ByVal tvTreeView As TreeView)

        ul.FilesHeldBack = False
        Dim dirData As String 'Destination end of write
        dirData = EventPump.CreateFolder(cCopyTo)
        VolumeContext.FilesRecovered = 0
        VolumeContext.BytesRecovered = 0
        VolumeContext.BytesToRecover = FoundTotals.Bytes

        ul.Reset()

        For Each tnNode As TreeNode In tvTreeView.Nodes
            ProcessNode(dirData, CType(tnNode.Tag, FoundNode), True, True)
            CType(tnNode.Tag, FolderEntry).SetState(uz.EntryState.None, True)
            ' The cancel check comes after the root's state is cleared, so a cancelled root is
            ' still reset before the loop stops.
            If CancellationCheck.IsCancelled() Then
                Return
            End If
        Next

    End Sub

    ''' <summary>
    ''' Switches the form to the scanning state. TabPage1 is shown, Start and export are disabled,
    ''' Stop is enabled, and the deep-scan panels replace lsMain.
    ''' </summary>
    Private Sub ShowResultsView()
        SelectTab(Me.TabPage1)
        Me.Button2.Enabled = False
        Me.Button1.Enabled = False
        Me.Button3.Enabled = True
        Me.Button3.Text = oz.eqr(StringTable.dbz(-1496898666))
        Me.Button5.Text = oz.eqr(StringTable.dbz(-1496897933))
        Me.NewFileToScan1.Enabled = True
        Me.pnlDeepScanCompleted.Visible = True
        Me.pnlDeepScanInterrupted.Visible = True
        Me.pnlDeepScanSave.Visible = True
        Me.lsMain.Visible = False
    End Sub

    Private Sub HandleKeyDownShortcut(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        'Search TV
        If Me.TreeView1.Nodes.Count > 0 Then
            ' Ctrl+F opens the search only when the tree has nodes.
            If e.Control AndAlso e.KeyCode = Keys.F Then
                ShowSearch(sender, e)
            End If
        End If
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try and Finally make sure the base Dispose runs even if disposing the components throws.
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
