''' <summary>
''' Collects search criteria (text, kind, scope, target folder, size bounds, date bounds and a
''' recent-activity period) and turns them into a SearchQuery once OK passes validation. On load it
''' resets the controls to defaults. If the main form's folder tree has a FolderEntry node selected,
''' it also adds a second target option for that node, and BuildSearchQuery later rereads the same
''' tree selection, so both checks must stay in step. OK stores the query in _result and sets
''' _outcome to Search before closing, while Cancel clears _result.
''' </summary>
Friend NotInheritable Class SearchFilterForm

#Region " Constructor "

    Public Sub New()
        '
        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        '
        InitializeComponent()
    End Sub

#End Region
#Region " Instance Fields & Properties "

    ''' <summary>
    ''' Stays Nothing unless OK validates; Cancel resets it to Nothing.
    ''' </summary>
    Friend _result As SearchQuery = Nothing
    ''' <summary>
    ''' Only Ok_click assigns this, so any other close leaves its prior or default value.
    ''' </summary>
    Friend _outcome As DialogOutcome


#End Region
#Region " Instance Methods & Event Handlers "

    ''' <summary>
    ''' Handles the form's Load event despite its name: it sets the owner, selects the first item of
    ''' any unselected combo, and trims the target list before possibly re-adding the tree option.
    ''' </summary>
    Private Sub bt_OK_Search_enable(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Owner = AppHost.GetCurrent().GetMainForm()
        If ScopeBox.SelectedIndex < 0 Then
            ScopeBox.SelectedIndex = 0
        End If
        If KindBox.SelectedIndex < 0 Then
            KindBox.SelectedIndex = 0
        End If
        ' Keeps only the first target entry, so if an earlier load added the tree option (count
        ' 2), index 1 is removed and reopening never stacks duplicates.
        While TargetBox.Items.Count > 1
            TargetBox.Items.RemoveAt(TargetBox.Items.Count - 1)
        End While
        If TargetBox.SelectedIndex < 0 Then
            TargetBox.SelectedIndex = 0
        End If
        If AppHost.GetCurrent().GetMainForm().FolderTree.SelectedNode IsNot Nothing AndAlso _
        TypeOf AppHost.GetCurrent().GetMainForm().FolderTree.SelectedNode.Tag Is FolderEntry Then
            TargetBox.Items.Add("On the selected drive in Tree: (" + _
            AppHost.GetCurrent().GetMainForm().FolderTree.SelectedNode.Text + ")")
        End If
        ' Period filters are offered only when a volume context exists and at least one NTFS file
        ' system is counted.
        PeriodGroup.Enabled = VolumeContext.Current IsNot Nothing AndAlso DiskInfo.GetFsCount(FileSystems.FsType.NTFS) > 0

        DayCheck.Checked = False
        MonthCheck.Checked = False
        WeekCheck.Checked = False
        ' Setting Checked raises RememberCheck_CheckedChanged only when the value actually
        ' changes.
        RememberCheck.Checked = True

        chbx_FileSize_X_enable()
    End Sub

    ''' <summary>
    ''' Unchecking the bounds raises MinCheck_CheckedChanged, which disables both size boxes.
    ''' </summary>
    Private Sub chbx_FileSize_X_enable()
        MaxSizeBox.Reset()
        MinSizeBox.Reset()

        MinCheck.Checked = False
        MaxCheck.Checked = False
    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me._result = Nothing
    End Sub

    Private Function BuildSearchQuery() As SearchQuery

        Dim folder As FolderEntry = Nothing

        ' Index 1 exists only when a FolderEntry node was selected at load, so any other choice
        ' leaves folder as Nothing.
        If AppHost.GetCurrent().GetMainForm().FolderTree.SelectedNode IsNot Nothing AndAlso _
        TypeOf AppHost.GetCurrent().GetMainForm().FolderTree.SelectedNode.Tag Is FolderEntry AndAlso _
        TargetBox.SelectedIndex = 1 Then
            folder = CType(AppHost.GetCurrent().GetMainForm().FolderTree.SelectedNode.Tag, FolderEntry)
        End If

        ' A value of -1 tells the query that this bound is unused.
        Dim minBytes As Long = -1
        Dim maxBytes As Long = -1

        If MinCheck.Checked Then
            minBytes = MinSizeBox.GetBytes()
        Else
            minBytes = -1
        End If

        If MaxCheck.Checked Then
            maxBytes = MaxSizeBox.GetBytes()
        Else
            maxBytes = -1
        End If

        ' An unchecked date stays at the default Date value.
        Dim createdSince As Date = Nothing
        Dim modifiedSince As Date = Nothing
        Dim unusedSince As Date = Nothing

        If AfterCheck.Checked Then
            createdSince = AfterPicker.Value
        End If

        If BeforeCheck.Checked Then
            modifiedSince = BeforePicker.Value
        End If

        unusedSince = Get_LastActivityDate()


        ' Combo indices go through Byte to the enums, so item order must match enum values. The
        ' modified date is passed before the created date.
        Return New SearchQuery( _
         SearchBox.Text, _
         CType(CByte(KindBox.SelectedIndex), KindFilter), _
         folder, CType(CByte(ScopeBox.SelectedIndex), ScopeFilter), _
         minBytes, maxBytes, _
         modifiedSince, _
         createdSince, _
         unusedSince)
    End Function

    ''' <summary>
    ''' Picks today minus 1, 7 or 30 days for the first checked box in Day, Week, Month order, for
    ''' example today minus 7 for Week. A disabled group or no box checked gives the default Date.
    ''' </summary>
    Private Function Get_LastActivityDate() As Date
        If PeriodGroup.Enabled = False Then
            Get_LastActivityDate = Nothing
        ElseIf DayCheck.Checked = True Then
            Return DateTime.Today.AddDays(-1)
        ElseIf WeekCheck.Checked = True Then
            Return DateTime.Today.AddDays(-7)
        ElseIf MonthCheck.Checked = True Then
            Return DateTime.Today.AddDays(-30)
        Else
            Return Nothing
        End If
    End Function


    Private Sub Ok_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBtn.Click
        ' On failure the dialog stays open with the error shown.
        If verify_NumbersValid() Then

            _result = BuildSearchQuery()
            Me._outcome = DialogOutcome.Search

            Me.Close()
        End If
    End Sub

    Private Function verify_NumbersValid() As Boolean
        ' Unchecked bounds count as 0 here rather than -1, so a checked minimum of 500 with no
        ' maximum compares 0 < 500.
        Dim minBytes As Long = 0
        Dim maxBytes As Long = 0

        If MinCheck.Checked Then
            minBytes = MinSizeBox.GetBytes()
        Else
            minBytes = 0
        End If
        If MaxCheck.Checked Then
            maxBytes = MaxSizeBox.GetBytes()
        Else
            maxBytes = 0
        End If

        ' The error is set on the max box's text field, while the return also checks errors held
        ' on each size box itself.
        If maxBytes < minBytes Then
            MaxSizeBox.ErrorProvider.SetError(MaxSizeBox.ValueTextBox, _
            "Second value must be Greater than first")
        Else
            MaxSizeBox.ErrorProvider.SetError(MaxSizeBox.ValueTextBox, String.Empty)
        End If
        Return (maxBytes >= minBytes) AndAlso _
        MaxSizeBox.ErrorProvider.GetError(MaxSizeBox) = String.Empty AndAlso _
        MinSizeBox.ErrorProvider.GetError(MinSizeBox) = String.Empty
    End Function

    ''' <summary>
    ''' Shared by both checkboxes, so each change re-syncs both boxes.
    ''' </summary>
    Private Sub MinCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles MinCheck.CheckedChanged, MaxCheck.CheckedChanged
        MinSizeBox.Enabled = MinCheck.Checked
        MaxSizeBox.Enabled = MaxCheck.Checked
    End Sub

    Private Sub SearchFilterForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        'focus on first user control
        SearchBox.Focus()
    End Sub

    ''' <summary>
    ''' Day, Week and Month act like radio buttons that may all be off. Clearing a sibling fires its
    ''' handler, which does nothing because that sibling is now unchecked.
    ''' </summary>
    Private Sub DayCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles DayCheck.CheckedChanged

        If DayCheck.Checked Then
            MonthCheck.Checked = False
            WeekCheck.Checked = False
        End If
    End Sub

    Private Sub WeekCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles WeekCheck.CheckedChanged

        If WeekCheck.Checked Then
            MonthCheck.Checked = False
            DayCheck.Checked = False
        End If
    End Sub

    Private Sub MonthCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles MonthCheck.CheckedChanged

        If MonthCheck.Checked Then
            WeekCheck.Checked = False
            DayCheck.Checked = False
        End If
    End Sub

    Private Sub RememberCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RememberCheck.CheckedChanged
        ' Copied on every change, including the default set at load.
        RememberSearch = RememberCheck.Checked
    End Sub

#End Region

End Class
