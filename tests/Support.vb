Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the program's modal dialogs from a timer that ticks inside their message loops:
''' message boxes are noted and closed, the given file dialog gets FileName, other forms go to OnForm.
''' </summary>
Friend NotInheritable Class Modal
    Implements IDisposable
    ''' <summary>
    ''' Reads private instance fields of the WinForms dialog and message-box classes.
    ''' </summary>
    Private Const Hidden As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
    Private ReadOnly _timer As New Timer With {.Interval = 50}
    Friend ReadOnly Messages As New List(Of String)
    Friend Dialog As FileDialog
    Friend FileName As String
    Friend OnForm As Action(Of Form)
    ''' <summary>
    ''' A form stays open across several ticks, so this set lets each one reach OnForm only once.
    ''' </summary>
    Private ReadOnly _answered As New HashSet(Of Form)

    Friend Sub New(Optional ByVal dialog As FileDialog = Nothing, Optional ByVal fileName As String = Nothing, Optional ByVal onForm As Action(Of Form) = Nothing)
        Me.Dialog = dialog
        Me.FileName = fileName
        Me.OnForm = onForm
        AddHandler _timer.Tick, AddressOf Tick
        ' The timer starts at once, so it is already running when the code under test opens its
        ' dialog inside the Using block.
        _timer.Start()
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        If Dialog IsNot Nothing Then
            ' FileDialog's private "form" field holds the window the dialog shows.
            Dim dialogForm As Form = CType(GetType(FileDialog).GetField("form", Hidden).GetValue(Dialog), Form)
            If dialogForm IsNot Nothing AndAlso dialogForm.Visible Then
                ' Sets the private file name list, so the dialog reports FileName once it closes.
                GetType(FileDialog).GetField("fileNames", Hidden).SetValue(Dialog, New String() {FileName})
                GetType(FileDialog).GetField("disable_form_closed_event", Hidden).SetValue(Dialog, True)
                ' Setting DialogResult on a modal form closes it, and ShowDialog returns OK.
                dialogForm.DialogResult = DialogResult.OK
                ' Message boxes are left for a later tick.
                Return
            End If
        End If
        ' Copied with ToList because answered forms close and leave OpenForms while the loop runs.
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not form.Visible OrElse Not form.Modal Then Continue For
            If form.GetType().Name = "MessageBoxForm" Then
                ' The message text is read from the message box's private field and kept in the
                ' order the boxes appeared.
                Messages.Add(CStr(form.GetType().GetField("msgbox_text", Hidden).GetValue(form)))
                form.DialogResult = DialogResult.OK
            ElseIf OnForm IsNot Nothing AndAlso form.GetType().Namespace <> GetType(Form).Namespace AndAlso _answered.Add(form) Then
                OnForm(form)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stops the timer; dialogs opened after this are no longer answered.
        _timer.Dispose()
    End Sub
End Class

Friend Module Support
    ''' <summary>
    ''' One new temporary folder per test process, created when the module is first used; tests run
    ''' one at a time, so they can share it and its fat.img.
    ''' </summary>
    Friend ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "app-tests", Guid.NewGuid().ToString("N"))).FullName

    ''' <summary>Lets the message loop run for a while.</summary>
    Friend Sub Pump(ByVal milliseconds As Integer)
        Dim until As Date = Now.AddMilliseconds(milliseconds)
        Do While Now < until
            Application.DoEvents()
            ' Sleeps between rounds so the wait does not spin the processor.
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Friend Sub Run(ByVal command As String)
        ' The command runs in Folder, so the relative file names in it refer to files in the test
        ' folder.
        Using process As Process = Process.Start(New ProcessStartInfo("bash", "-c """ & command & """") With {.UseShellExecute = False, .WorkingDirectory = Folder})
            process.WaitForExit()
            ' A failed step throws with the command as its message, so the test stops at setup.
            If process.ExitCode <> 0 Then Throw New InvalidOperationException(command)
        End Using
    End Sub

    ''' <summary>A file of size bytes from a seeded generator.</summary>
    Friend Function MakeFile(ByVal name As String, ByVal size As Integer, ByVal seed As Integer) As String
        Dim data(size - 1) As Byte
        ' The same seed gives the same bytes, so a file can be made again with the same contents.
        Call New Random(seed).NextBytes(data)
        Dim file As String = Path.Combine(Folder, name)
        IO.File.WriteAllBytes(file, data)
        Return file
    End Function

    ''' <summary>
    ''' An 8 MiB FAT image made by mkfs.vfat and mcopy: hello.bin and a.bin at the root,
    ''' docs/big.dat, and parts/data.001 to data.003.
    ''' </summary>
    Friend ReadOnly Property FatImage As String
        Get
            Dim image As String = Path.Combine(Folder, "fat.img")
            ' The image is built once per test process and reused after that.
            If IO.File.Exists(image) Then Return image
            MakeFile("hello.bin", 12, 1)
            MakeFile("a.bin", 3000, 2)
            MakeFile("big.dat", 70000, 3)
            MakeFile("data.001", 1000, 4)
            MakeFile("data.002", 1000, 5)
            MakeFile("data.003", 500, 6)
            ' Built as fat.tmp and renamed only at the end, so a failed build leaves no fat.img
            ' for the check above to reuse.
            Run("dd if=/dev/zero of=fat.tmp bs=1M count=8 status=none && mkfs.vfat fat.tmp >/dev/null && mmd -i fat.tmp ::docs ::parts && mcopy -i fat.tmp hello.bin a.bin :: && mcopy -i fat.tmp big.dat ::docs && mcopy -i fat.tmp data.001 data.002 data.003 ::parts && mv fat.tmp fat.img")
            Return image
        End Get
    End Property

    ''' <summary>Clears what the program keeps between runs.</summary>
    Friend Sub Reset()
        SourceList.Items.Clear()
        SplitParts.FirstParts.Clear()
        SplitParts.DontAsk = False
        ' Also resets CancellationCheck, so a scan stopped in one test does not carry over into
        ' the next.
        CancellationCheck.Finish()
    End Sub

    ''' <summary>The main window as the start makes it, shown.</summary>
    Friend Function StartMainForm(ByVal ParamArray sources() As String) As FileTreeForm
        Dim form As FileTreeForm = AppHost.GetCurrent().CreateMainForm(sources)
        form.Show()
        ' Lets the events raised on showing run before the test goes on.
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Selects the only source and presses Start; the scan runs to its end.</summary>
    Friend Sub Scan(ByVal form As FileTreeForm)
        ' Assumes the source list holds at least one item; the first one is scanned.
        form.ListView1.Items(0).Selected = True
        form.Button1.PerformClick()
    End Sub

    Friend Function CallPrivate(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        ' Finds a non-public instance method by name and calls it with the given arguments.
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, args)
    End Function
End Module
