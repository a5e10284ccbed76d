''' <summary>The running program: its start, its main window and its progress window.</summary>
Friend NotInheritable Class AppHost
    Private Shared _current As AppHost
    Private _mainForm As FileTreeForm
    Private _progress As ProgressWindow

    <STAThread()> _
    Public Shared Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(GetCurrent().CreateMainForm(args))
    End Sub

    ''' <summary>The main window, with each source given on the command line opened.</summary>
    Friend Function CreateMainForm(ByVal args() As String) As FileTreeForm
        _mainForm = New FileTreeForm()
        For Each arg As String In args
            ' A new instance started by the join dialog gets the joined file after this prefix.
            If arg.StartsWith(StringTable.dbz(-1496899946)) Then arg = arg.Substring(StringTable.dbz(-1496899946).Length)
            Try
                SourceList.Items.Add(New e.ImageLayoutItem(arg))
            Catch ex As Exception
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Next
        Return _mainForm
    End Function

    Friend Shared Function GetCurrent() As AppHost
        If _current Is Nothing Then _current = New AppHost()
        Return _current
    End Function

    Friend Function GetMainForm() As FileTreeForm
        Return _mainForm
    End Function

    ''' <summary>The progress window of CancellationCheck.</summary>
    Friend ReadOnly Property Progress As ProgressWindow
        Get
            If _progress Is Nothing OrElse _progress.IsDisposed Then _progress = New ProgressWindow()
            Return _progress
        End Get
    End Property
End Class

''' <summary>Shows an operation's progress; its Cancel asks the operation to stop.</summary>
Friend NotInheritable Class ProgressWindow
    Inherits Form
    Friend ReadOnly StatusLabel As New Label With {.Dock = DockStyle.Top, .Height = 40, .AutoEllipsis = True}
    Friend ReadOnly Bar As New ProgressBar With {.Dock = DockStyle.Top, .Maximum = 1000}
    Friend WithEvents CancelButton1 As New Button With {.Dock = DockStyle.Bottom, .Text = "Cancel"}

    Friend Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        ControlBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(400, 100)
        Controls.AddRange(New Control() {CancelButton1, Bar, StatusLabel})
    End Sub

    Private Sub CancelButton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton1.Click
        CancellationCheck.Cancel()
    End Sub
End Class

''' <summary>Progress and cancellation of a long operation, shown in AppHost's progress window.</summary>
Friend Module CancellationCheck
    ''' <summary>A transfer was dropped.</summary>
    Friend TransferDropped As Boolean
    ''' <summary>How recovered folders are laid out.</summary>
    Friend RecoveryLayout As ib.FolderLayout = ib.FolderLayout.KeepFolders
    Private _cancelled As Boolean

    ''' <summary>Opens the progress window; canCancel shows its Cancel button.</summary>
    Friend Sub ReportStatus(ByVal text As String, ByVal showBar As Boolean, ByVal canCancel As Boolean, ByVal owner As Object, ByVal keepOnTop As Boolean)
        _cancelled = False
        Dim window As ProgressWindow = AppHost.GetCurrent().Progress
        window.Text = text
        window.StatusLabel.Text = text
        window.Bar.Visible = showBar
        window.CancelButton1.Visible = canCancel
        window.TopMost = keepOnTop
        If Not window.Visible Then window.Show(AppHost.GetCurrent().GetMainForm)
        EventPump.DoEvents()
    End Sub

    Friend Sub ShowProgress(ByVal fileName As String, ByVal fraction As Double)
        Dim window As ProgressWindow = AppHost.GetCurrent().Progress
        If fileName IsNot Nothing Then window.StatusLabel.Text = fileName
        window.Bar.Value = CInt(Math.Max(0, Math.Min(1, fraction)) * window.Bar.Maximum)
    End Sub

    Friend Sub SetProgress(ByVal fraction As Double)
        ShowProgress(Nothing, fraction)
    End Sub

    ''' <summary>Ends the operation: the window closes and a Cancel no longer counts.</summary>
    Friend Sub Finish()
        _cancelled = False
        AppHost.GetCurrent().Progress.Hide()
    End Sub

    ''' <summary>Cancel was pressed, or a stop was asked for while a scan runs.</summary>
    Friend Function IsCancelled() As Boolean
        Return _cancelled OrElse (VolumeContext.Running AndAlso ul.StopRequested)
    End Function

    Friend Sub Cancel()
        _cancelled = True
    End Sub
End Module
