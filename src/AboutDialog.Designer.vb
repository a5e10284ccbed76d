<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AboutDialog))
        Me.ConfirmButton = New System.Windows.Forms.Button()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.VersionLabel = New System.Windows.Forms.Label()
        Me.CopyrightLabel = New System.Windows.Forms.Label()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.SubtitleLabel = New System.Windows.Forms.Label()
        Me.DetailLabel = New System.Windows.Forms.Label()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.WebsiteLink = New System.Windows.Forms.Label()
        Me.LayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.MaskedInput = New MaskedTextInput()
        Me.LayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ConfirmButton
        '
        Me.ConfirmButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LayoutPanel.SetColumnSpan(Me.ConfirmButton, 2)
        Me.ConfirmButton.Location = New System.Drawing.Point(89, 259)
        Me.ConfirmButton.Name = "ConfirmButton"
        Me.ConfirmButton.Size = New System.Drawing.Size(178, 30)
        Me.ConfirmButton.TabIndex = 0
        Me.ConfirmButton.Text = "&Close"
        Me.ConfirmButton.UseVisualStyleBackColor = True
        '
        'TitleLabel
        '
        Me.TitleLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Font = New System.Drawing.Font("Times New Roman", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(4, 27)
        Me.TitleLabel.Name = "TitleLabel"
        Me.LayoutPanel.SetRowSpan(Me.TitleLabel, 3)
        Me.TitleLabel.Size = New System.Drawing.Size(34, 37)
        Me.TitleLabel.TabIndex = 1
        Me.TitleLabel.Text = "RI"
        '
        'VersionLabel
        '
        Me.VersionLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.VersionLabel.AutoSize = True
        Me.VersionLabel.Font = New System.Drawing.Font("Times New Roman", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.VersionLabel.Location = New System.Drawing.Point(3, 112)
        Me.VersionLabel.Name = "VersionLabel"
        Me.LayoutPanel.SetRowSpan(Me.VersionLabel, 2)
        Me.VersionLabel.Size = New System.Drawing.Size(36, 37)
        Me.VersionLabel.TabIndex = 2
        Me.VersionLabel.Text = "CP"
        '
        'CopyrightLabel
        '
        Me.CopyrightLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CopyrightLabel.AutoSize = True
        Me.CopyrightLabel.Font = New System.Drawing.Font("Times New Roman", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.CopyrightLabel.Location = New System.Drawing.Point(3, 174)
        Me.CopyrightLabel.Name = "CopyrightLabel"
        Me.CopyrightLabel.Size = New System.Drawing.Size(36, 37)
        Me.CopyrightLabel.TabIndex = 3
        Me.CopyrightLabel.Text = "CU"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.Location = New System.Drawing.Point(136, 10)
        Me.DescriptionLabel.Margin = New System.Windows.Forms.Padding(10, 10, 10, 3)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(127, 13)
        Me.DescriptionLabel.TabIndex = 9
        Me.DescriptionLabel.Text = "[Copyright Placeholder]"
        '
        'SubtitleLabel
        '
        Me.SubtitleLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SubtitleLabel.AutoSize = True
        Me.SubtitleLabel.Location = New System.Drawing.Point(82, 55)
        Me.SubtitleLabel.Margin = New System.Windows.Forms.Padding(10)
        Me.SubtitleLabel.Name = "SubtitleLabel"
        Me.SubtitleLabel.Size = New System.Drawing.Size(234, 26)
        Me.SubtitleLabel.TabIndex = 10
        Me.SubtitleLabel.Text = "Reclaim Innovations LLC"
        Me.SubtitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DetailLabel
        '
        Me.DetailLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.DetailLabel.AutoSize = True
        Me.DetailLabel.Location = New System.Drawing.Point(98, 111)
        Me.DetailLabel.Margin = New System.Windows.Forms.Padding(10, 10, 10, 3)
        Me.DetailLabel.Name = "DetailLabel"
        Me.DetailLabel.Size = New System.Drawing.Size(203, 13)
        Me.DetailLabel.TabIndex = 12
        Me.DetailLabel.Text = "Reclaim text for release name"
        '
        'NoteLabel
        '
        Me.NoteLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.NoteLabel.AutoSize = True
        Me.NoteLabel.Location = New System.Drawing.Point(78, 180)
        Me.NoteLabel.Margin = New System.Windows.Forms.Padding(10)
        Me.NoteLabel.Name = "NoteLabel"
        Me.NoteLabel.Size = New System.Drawing.Size(243, 26)
        Me.NoteLabel.TabIndex = 13
        Me.NoteLabel.Text = "Unclassified"
        Me.NoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'WebsiteLink
        '
        Me.WebsiteLink.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.WebsiteLink.AutoSize = True
        Me.WebsiteLink.Cursor = System.Windows.Forms.Cursors.Hand
        Me.WebsiteLink.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.WebsiteLink.ForeColor = System.Drawing.Color.Blue
        Me.WebsiteLink.Location = New System.Drawing.Point(118, 29)
        Me.WebsiteLink.Margin = New System.Windows.Forms.Padding(10, 3, 10, 3)
        Me.WebsiteLink.Name = "WebsiteLink"
        Me.WebsiteLink.Size = New System.Drawing.Size(163, 13)
        Me.WebsiteLink.TabIndex = 17
        Me.WebsiteLink.Text = "[Website Placeholder]"
        '
        'LayoutPanel
        '
        Me.LayoutPanel.ColumnCount = 2
        Me.LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LayoutPanel.Controls.Add(Me.TitleLabel, 0, 0)
        Me.LayoutPanel.Controls.Add(Me.WebsiteLink, 1, 1)
        Me.LayoutPanel.Controls.Add(Me.DescriptionLabel, 1, 0)
        Me.LayoutPanel.Controls.Add(Me.SubtitleLabel, 1, 2)
        Me.LayoutPanel.Controls.Add(Me.ConfirmButton, 0, 9)
        Me.LayoutPanel.Controls.Add(Me.NoteLabel, 1, 7)
        Me.LayoutPanel.Controls.Add(Me.CopyrightLabel, 0, 7)
        Me.LayoutPanel.Controls.Add(Me.MaskedInput, 1, 5)
        Me.LayoutPanel.Controls.Add(Me.DetailLabel, 1, 4)
        Me.LayoutPanel.Controls.Add(Me.VersionLabel, 0, 4)
        Me.LayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.LayoutPanel.Name = "LayoutPanel"
        Me.LayoutPanel.RowCount = 9
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LayoutPanel.Size = New System.Drawing.Size(357, 323)
        Me.LayoutPanel.TabIndex = 19
        '
        'MaskedInput
        '
        Me.MaskedInput.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MaskedInput.AsciiOnly = True
        Me.MaskedInput.Location = New System.Drawing.Point(60, 130)
        Me.MaskedInput.Margin = New System.Windows.Forms.Padding(10, 3, 10, 10)
        Me.MaskedInput.Mask = "#########"
        Me.MaskedInput.Name = "MaskedInput"
        Me.MaskedInput.NullValue = 0
        Me.MaskedInput.Precision = 0
        Me.MaskedInput.Size = New System.Drawing.Size(279, 20)
        Me.MaskedInput.TabIndex = 18
        Me.MaskedInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'AboutDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(357, 323)
        Me.Controls.Add(Me.LayoutPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About Fenmerio"
        Me.LayoutPanel.ResumeLayout(False)
        Me.LayoutPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ConfirmButton As System.Windows.Forms.Button
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents CopyrightLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents SubtitleLabel As System.Windows.Forms.Label
    Friend WithEvents DetailLabel As System.Windows.Forms.Label
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents WebsiteLink As System.Windows.Forms.Label
    Friend WithEvents MaskedInput As MaskedTextInput
    Friend WithEvents LayoutPanel As System.Windows.Forms.TableLayoutPanel

End Class
