<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SearchFilterForm
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SearchFilterForm))
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OkBtn = New System.Windows.Forms.Button()
        Me.SearchBox = New System.Windows.Forms.TextBox()
        Me.KindGroup = New System.Windows.Forms.GroupBox()
        Me.KindBox = New System.Windows.Forms.ComboBox()
        Me.ScopeBox = New System.Windows.Forms.ComboBox()
        Me.TargetGroup = New System.Windows.Forms.GroupBox()
        Me.TargetBox = New System.Windows.Forms.ComboBox()
        Me.SearchGroup = New System.Windows.Forms.GroupBox()
        Me.RangeGroup = New System.Windows.Forms.GroupBox()
        Me.MaxSizeBox = New NumberBox()
        Me.MinSizeBox = New NumberBox()
        Me.MaxCheck = New System.Windows.Forms.CheckBox()
        Me.MinCheck = New System.Windows.Forms.CheckBox()
        Me.DateGroup = New System.Windows.Forms.GroupBox()
        Me.BeforePicker = New System.Windows.Forms.DateTimePicker()
        Me.AfterPicker = New System.Windows.Forms.DateTimePicker()
        Me.BeforeCheck = New System.Windows.Forms.CheckBox()
        Me.AfterCheck = New System.Windows.Forms.CheckBox()
        Me.OptionsGroup = New System.Windows.Forms.GroupBox()
        Me.RememberCheck = New System.Windows.Forms.CheckBox()
        Me.PeriodGroup = New System.Windows.Forms.GroupBox()
        Me.MonthCheck = New System.Windows.Forms.CheckBox()
        Me.WeekCheck = New System.Windows.Forms.CheckBox()
        Me.DayCheck = New System.Windows.Forms.CheckBox()
        Me.KindGroup.SuspendLayout()
        Me.TargetGroup.SuspendLayout()
        Me.SearchGroup.SuspendLayout()
        Me.RangeGroup.SuspendLayout()
        Me.DateGroup.SuspendLayout()
        Me.OptionsGroup.SuspendLayout()
        Me.PeriodGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'CancelBtn
        '
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(254, 555)
        Me.CancelBtn.Name = "bt_Cancel"
        Me.CancelBtn.Size = New System.Drawing.Size(81, 29)
        Me.CancelBtn.TabIndex = 11
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OkBtn
        '
        Me.OkBtn.Image = CType(resources.GetObject("bt_Ok_Search.Image"), System.Drawing.Image)
        Me.OkBtn.Location = New System.Drawing.Point(25, 555)
        Me.OkBtn.Name = "bt_Ok_Search"
        Me.OkBtn.Size = New System.Drawing.Size(81, 29)
        Me.OkBtn.TabIndex = 8
        Me.OkBtn.Text = "Search"
        Me.OkBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.OkBtn.UseVisualStyleBackColor = True
        '
        'SearchBox
        '
        Me.SearchBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchBox.Location = New System.Drawing.Point(13, 27)
        Me.SearchBox.Name = "tb_Mask"
        Me.SearchBox.Size = New System.Drawing.Size(281, 20)
        Me.SearchBox.TabIndex = 0
        '
        'KindGroup
        '
        Me.KindGroup.Controls.Add(Me.KindBox)
        Me.KindGroup.Controls.Add(Me.ScopeBox)
        Me.KindGroup.Location = New System.Drawing.Point(25, 79)
        Me.KindGroup.Name = "GroupBox1"
        Me.KindGroup.Size = New System.Drawing.Size(310, 55)
        Me.KindGroup.TabIndex = 5
        Me.KindGroup.TabStop = False
        Me.KindGroup.Text = "Search"
        '
        'KindBox
        '
        Me.KindBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.KindBox.FormattingEnabled = True
        Me.KindBox.Items.AddRange(New Object() {"OR", "AND", "NOT"})
        Me.KindBox.Location = New System.Drawing.Point(161, 19)
        Me.KindBox.Name = "cb_LogicalOperator"
        Me.KindBox.Size = New System.Drawing.Size(133, 21)
        Me.KindBox.TabIndex = 2
        '
        'ScopeBox
        '
        Me.ScopeBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ScopeBox.FormattingEnabled = True
        Me.ScopeBox.Items.AddRange(New Object() {"FileName", "FileExtension", "FilePath"})
        Me.ScopeBox.Location = New System.Drawing.Point(13, 19)
        Me.ScopeBox.Name = "cb_SearchOn"
        Me.ScopeBox.Size = New System.Drawing.Size(133, 21)
        Me.ScopeBox.TabIndex = 1
        '
        'TargetGroup
        '
        Me.TargetGroup.Controls.Add(Me.TargetBox)
        Me.TargetGroup.Location = New System.Drawing.Point(25, 139)
        Me.TargetGroup.Name = "GroupBox2"
        Me.TargetGroup.Size = New System.Drawing.Size(310, 57)
        Me.TargetGroup.TabIndex = 6
        Me.TargetGroup.TabStop = False
        Me.TargetGroup.Text = "Search options"
        '
        'TargetBox
        '
        Me.TargetBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TargetBox.FormattingEnabled = True
        Me.TargetBox.Items.AddRange(New Object() {"On the selected drive in Tree", "In all available fixed drives"})
        Me.TargetBox.Location = New System.Drawing.Point(13, 22)
        Me.TargetBox.Name = "ComboBox1"
        Me.TargetBox.Size = New System.Drawing.Size(281, 21)
        Me.TargetBox.TabIndex = 3
        '
        'SearchGroup
        '
        Me.SearchGroup.Controls.Add(Me.SearchBox)
        Me.SearchGroup.Location = New System.Drawing.Point(25, 7)
        Me.SearchGroup.Name = "GroupBox3"
        Me.SearchGroup.Size = New System.Drawing.Size(310, 67)
        Me.SearchGroup.TabIndex = 7
        Me.SearchGroup.TabStop = False
        Me.SearchGroup.Text = "Drive"
        '
        'RangeGroup
        '
        Me.RangeGroup.Controls.Add(Me.MaxSizeBox)
        Me.RangeGroup.Controls.Add(Me.MinSizeBox)
        Me.RangeGroup.Controls.Add(Me.MaxCheck)
        Me.RangeGroup.Controls.Add(Me.MinCheck)
        Me.RangeGroup.Location = New System.Drawing.Point(25, 200)
        Me.RangeGroup.Name = "GroupBox4"
        Me.RangeGroup.Size = New System.Drawing.Size(310, 88)
        Me.RangeGroup.TabIndex = 8
        Me.RangeGroup.TabStop = False
        Me.RangeGroup.Text = "File size"
        '
        'MaxSizeBox
        '
        Me.MaxSizeBox.Enabled = False
        Me.MaxSizeBox.Location = New System.Drawing.Point(84, 46)
        Me.MaxSizeBox.Name = "numUpDown_y"
        Me.MaxSizeBox.Size = New System.Drawing.Size(210, 36)
        Me.MaxSizeBox.TabIndex = 9
        '
        'MinSizeBox
        '
        Me.MinSizeBox.Enabled = False
        Me.MinSizeBox.Location = New System.Drawing.Point(84, 19)
        Me.MinSizeBox.Name = "numUpDown_x"
        Me.MinSizeBox.Size = New System.Drawing.Size(210, 27)
        Me.MinSizeBox.TabIndex = 8
        '
        'MaxCheck
        '
        Me.MaxCheck.AutoSize = True
        Me.MaxCheck.Location = New System.Drawing.Point(11, 54)
        Me.MaxCheck.Name = "chbx_FileSize_Y"
        Me.MaxCheck.Size = New System.Drawing.Size(70, 17)
        Me.MaxCheck.TabIndex = 6
        Me.MaxCheck.Text = "Greater"
        Me.MaxCheck.UseVisualStyleBackColor = True
        '
        'MinCheck
        '
        Me.MinCheck.AutoSize = True
        Me.MinCheck.Location = New System.Drawing.Point(11, 24)
        Me.MinCheck.Name = "chbx_FileSize_X"
        Me.MinCheck.Size = New System.Drawing.Size(67, 17)
        Me.MinCheck.TabIndex = 4
        Me.MinCheck.Text = "Smaller"
        Me.MinCheck.UseVisualStyleBackColor = True
        '
        'DateGroup
        '
        Me.DateGroup.Controls.Add(Me.BeforePicker)
        Me.DateGroup.Controls.Add(Me.AfterPicker)
        Me.DateGroup.Controls.Add(Me.BeforeCheck)
        Me.DateGroup.Controls.Add(Me.AfterCheck)
        Me.DateGroup.Location = New System.Drawing.Point(25, 294)
        Me.DateGroup.Name = "GroupBox5"
        Me.DateGroup.Size = New System.Drawing.Size(310, 88)
        Me.DateGroup.TabIndex = 12
        Me.DateGroup.TabStop = False
        Me.DateGroup.Text = "File date: created/last modified"
        '
        'BeforePicker
        '
        Me.BeforePicker.Location = New System.Drawing.Point(107, 54)
        Me.BeforePicker.Name = "dateTimePicker_FileDateLastUsed_modifsied"
        Me.BeforePicker.Size = New System.Drawing.Size(187, 20)
        Me.BeforePicker.TabIndex = 3
        '
        'AfterPicker
        '
        Me.AfterPicker.Location = New System.Drawing.Point(107, 24)
        Me.AfterPicker.Name = "dateTimePicker_FileDateLastUsed_created"
        Me.AfterPicker.Size = New System.Drawing.Size(187, 20)
        Me.AfterPicker.TabIndex = 2
        '
        'BeforeCheck
        '
        Me.BeforeCheck.AutoSize = True
        Me.BeforeCheck.Location = New System.Drawing.Point(11, 54)
        Me.BeforeCheck.Name = "chbx_FileDateLastUsed_modifsied"
        Me.BeforeCheck.Size = New System.Drawing.Size(99, 17)
        Me.BeforeCheck.TabIndex = 1
        Me.BeforeCheck.Text = "Date modified"
        Me.BeforeCheck.UseVisualStyleBackColor = True
        '
        'AfterCheck
        '
        Me.AfterCheck.AutoSize = True
        Me.AfterCheck.Location = New System.Drawing.Point(11, 24)
        Me.AfterCheck.Name = "chbx_FileDateLastUsed_created"
        Me.AfterCheck.Size = New System.Drawing.Size(90, 17)
        Me.AfterCheck.TabIndex = 0
        Me.AfterCheck.Text = "Date created"
        Me.AfterCheck.UseVisualStyleBackColor = True
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.RememberCheck)
        Me.OptionsGroup.Location = New System.Drawing.Point(25, 482)
        Me.OptionsGroup.Name = "GroupBox7"
        Me.OptionsGroup.Size = New System.Drawing.Size(310, 51)
        Me.OptionsGroup.TabIndex = 13
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "File attributes"
        '
        'RememberCheck
        '
        Me.RememberCheck.AutoSize = True
        Me.RememberCheck.Checked = True
        Me.RememberCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RememberCheck.Location = New System.Drawing.Point(11, 24)
        Me.RememberCheck.Name = "tbx_Attributes"
        Me.RememberCheck.Size = New System.Drawing.Size(173, 17)
        Me.RememberCheck.TabIndex = 0
        Me.RememberCheck.Text = "Search only for system attributes"
        Me.RememberCheck.UseVisualStyleBackColor = True
        '
        'PeriodGroup
        '
        Me.PeriodGroup.Controls.Add(Me.MonthCheck)
        Me.PeriodGroup.Controls.Add(Me.WeekCheck)
        Me.PeriodGroup.Controls.Add(Me.DayCheck)
        Me.PeriodGroup.Location = New System.Drawing.Point(25, 387)
        Me.PeriodGroup.Name = "GroupBox8"
        Me.PeriodGroup.Size = New System.Drawing.Size(310, 90)
        Me.PeriodGroup.TabIndex = 14
        Me.PeriodGroup.TabStop = False
        Me.PeriodGroup.Text = "File last activity date "
        '
        'MonthCheck
        '
        Me.MonthCheck.AutoSize = True
        Me.MonthCheck.Location = New System.Drawing.Point(11, 65)
        Me.MonthCheck.Name = "chb_OneMonth"
        Me.MonthCheck.Size = New System.Drawing.Size(137, 17)
        Me.MonthCheck.TabIndex = 2
        Me.MonthCheck.Text = "has not been used: >30d"
        Me.MonthCheck.UseVisualStyleBackColor = True
        '
        'WeekCheck
        '
        Me.WeekCheck.AutoSize = True
        Me.WeekCheck.Location = New System.Drawing.Point(11, 42)
        Me.WeekCheck.Name = "chb_OneWeek"
        Me.WeekCheck.Size = New System.Drawing.Size(131, 17)
        Me.WeekCheck.TabIndex = 1
        Me.WeekCheck.Text = "has not been used: >7d"
        Me.WeekCheck.UseVisualStyleBackColor = True
        '
        'DayCheck
        '
        Me.DayCheck.AutoSize = True
        Me.DayCheck.Location = New System.Drawing.Point(11, 19)
        Me.DayCheck.Name = "cb_LastActivityDate"
        Me.DayCheck.Size = New System.Drawing.Size(92, 17)
        Me.DayCheck.TabIndex = 0
        Me.DayCheck.Text = "has never used"
        Me.DayCheck.UseVisualStyleBackColor = True
        '
        'SearchFilterForm
        '
        Me.AcceptButton = Me.OkBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(358, 592)
        Me.Controls.Add(Me.PeriodGroup)
        Me.Controls.Add(Me.OptionsGroup)
        Me.Controls.Add(Me.DateGroup)
        Me.Controls.Add(Me.RangeGroup)
        Me.Controls.Add(Me.SearchGroup)
        Me.Controls.Add(Me.TargetGroup)
        Me.Controls.Add(Me.KindGroup)
        Me.Controls.Add(Me.OkBtn)
        Me.Controls.Add(Me.CancelBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "File_Search"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Search"
        Me.KindGroup.ResumeLayout(False)
        Me.TargetGroup.ResumeLayout(False)
        Me.SearchGroup.ResumeLayout(False)
        Me.SearchGroup.PerformLayout()
        Me.RangeGroup.ResumeLayout(False)
        Me.RangeGroup.PerformLayout()
        Me.DateGroup.ResumeLayout(False)
        Me.DateGroup.PerformLayout()
        Me.OptionsGroup.ResumeLayout(False)
        Me.OptionsGroup.PerformLayout()
        Me.PeriodGroup.ResumeLayout(False)
        Me.PeriodGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents OkBtn As System.Windows.Forms.Button
    Friend WithEvents SearchBox As System.Windows.Forms.TextBox
    Friend WithEvents KindGroup As System.Windows.Forms.GroupBox
    Friend WithEvents KindBox As System.Windows.Forms.ComboBox
    Friend WithEvents ScopeBox As System.Windows.Forms.ComboBox
    Friend WithEvents TargetGroup As System.Windows.Forms.GroupBox
    Friend WithEvents TargetBox As System.Windows.Forms.ComboBox
    Friend WithEvents SearchGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RangeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents MaxCheck As System.Windows.Forms.CheckBox
    Friend WithEvents MinCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DateGroup As System.Windows.Forms.GroupBox
    Friend WithEvents BeforePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents AfterPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents BeforeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents AfterCheck As System.Windows.Forms.CheckBox
    Friend WithEvents OptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RememberCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PeriodGroup As System.Windows.Forms.GroupBox
    Friend WithEvents MonthCheck As System.Windows.Forms.CheckBox
    Friend WithEvents WeekCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DayCheck As System.Windows.Forms.CheckBox
    Friend WithEvents MaxSizeBox As NumberBox
    Friend WithEvents MinSizeBox As NumberBox
End Class
