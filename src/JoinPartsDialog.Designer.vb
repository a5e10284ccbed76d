<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JoinPartsDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JoinPartsDialog))
        Me.MainLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.HeaderLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.IconPictureBox = New System.Windows.Forms.PictureBox()
        Me.HeaderTextLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.ActionLabel = New System.Windows.Forms.Label()
        Me.LinkLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.DetailsLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.LinkCaptionLabel = New System.Windows.Forms.Label()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.PartsLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.CancelActionButton = New System.Windows.Forms.Button()
        Me.DontAskCheckBox = New System.Windows.Forms.CheckBox()
        Me.MainLayout.SuspendLayout()
        Me.HeaderLayout.SuspendLayout()
        CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HeaderTextLayout.SuspendLayout()
        Me.LinkLayout.SuspendLayout()
        Me.ButtonLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainLayout
        '
        Me.MainLayout.ColumnCount = 1
        Me.MainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayout.Controls.Add(Me.HeaderLayout, 0, 0)
        Me.MainLayout.Controls.Add(Me.PartsLayout, 0, 1)
        Me.MainLayout.Controls.Add(Me.ButtonLayout, 0, 2)
        Me.MainLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayout.Location = New System.Drawing.Point(0, 0)
        Me.MainLayout.Name = StringTable.dbz(-1496947636)
        Me.MainLayout.RowCount = 3
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.MainLayout.Size = New System.Drawing.Size(698, 356)
        Me.MainLayout.TabIndex = 4
        '
        'HeaderLayout
        '
        Me.HeaderLayout.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.HeaderLayout.ColumnCount = 2
        Me.HeaderLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 82.0!))
        Me.HeaderLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.HeaderLayout.Controls.Add(Me.IconPictureBox, 0, 0)
        Me.HeaderLayout.Controls.Add(Me.HeaderTextLayout, 1, 0)
        Me.HeaderLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeaderLayout.Location = New System.Drawing.Point(0, 0)
        Me.HeaderLayout.Margin = New System.Windows.Forms.Padding(0)
        Me.HeaderLayout.Name = StringTable.dbz(-1496947600)
        Me.HeaderLayout.RowCount = 1
        Me.HeaderLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.HeaderLayout.Size = New System.Drawing.Size(698, 150)
        Me.HeaderLayout.TabIndex = 3
        '
        'IconPictureBox
        '
        Me.IconPictureBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.IconPictureBox.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.IconPictureBox.Location = New System.Drawing.Point(3, 3)
        Me.IconPictureBox.Name = StringTable.dbz(-1496947613)
        Me.IconPictureBox.Size = New System.Drawing.Size(76, 95)
        Me.IconPictureBox.TabIndex = 4
        Me.IconPictureBox.TabStop = False
        '
        'HeaderTextLayout
        '
        Me.HeaderTextLayout.ColumnCount = 1
        Me.HeaderTextLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.HeaderTextLayout.Controls.Add(Me.LinkLayout, 0, 2)
        Me.HeaderTextLayout.Controls.Add(Me.DescriptionLabel, 0, 0)
        Me.HeaderTextLayout.Controls.Add(Me.ActionLabel, 0, 1)
        Me.HeaderTextLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeaderTextLayout.Location = New System.Drawing.Point(85, 3)
        Me.HeaderTextLayout.Name = StringTable.dbz(-1496947689)
        Me.HeaderTextLayout.RowCount = 3
        Me.HeaderTextLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.HeaderTextLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.HeaderTextLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.HeaderTextLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.HeaderTextLayout.Size = New System.Drawing.Size(610, 144)
        Me.HeaderTextLayout.TabIndex = 5
        '
        'ActionLabel
        '
        Me.ActionLabel.AutoSize = True
        Me.ActionLabel.Font = New System.Drawing.Font(StringTable.dbz(-1496883766), 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.ActionLabel.Location = New System.Drawing.Point(0, 84)
        Me.ActionLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.ActionLabel.Name = StringTable.dbz(-1496883742)
        Me.ActionLabel.Size = New System.Drawing.Size(504, 17)
        Me.ActionLabel.TabIndex = 5
        Me.ActionLabel.Text = StringTable.dbz(-1496947650)
        '
        'LinkLayout
        '
        Me.LinkLayout.ColumnCount = 2
        Me.LinkLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 450.0!))
        Me.LinkLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LinkLayout.Controls.Add(Me.DetailsLinkLabel, 1, 0)
        Me.LinkLayout.Controls.Add(Me.LinkCaptionLabel, 0, 0)
        Me.LinkLayout.Location = New System.Drawing.Point(0, 114)
        Me.LinkLayout.Margin = New System.Windows.Forms.Padding(0)
        Me.LinkLayout.Name = StringTable.dbz(-1496946715)
        Me.LinkLayout.RowCount = 1
        Me.LinkLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LinkLayout.Size = New System.Drawing.Size(610, 30)
        Me.LinkLayout.TabIndex = 6
        '
        'DetailsLinkLabel
        '
        Me.DetailsLinkLabel.AutoSize = True
        Me.DetailsLinkLabel.Font = New System.Drawing.Font(StringTable.dbz(-1496883766), 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.DetailsLinkLabel.Location = New System.Drawing.Point(450, 0)
        Me.DetailsLinkLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.DetailsLinkLabel.Name = StringTable.dbz(-1496946808)
        Me.DetailsLinkLabel.Size = New System.Drawing.Size(127, 17)
        Me.DetailsLinkLabel.TabIndex = 7
        Me.DetailsLinkLabel.TabStop = True
        Me.DetailsLinkLabel.Text = StringTable.dbz(-1496854551)
        '
        'LinkCaptionLabel
        '
        Me.LinkCaptionLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkCaptionLabel.AutoSize = True
        Me.LinkCaptionLabel.Font = New System.Drawing.Font(StringTable.dbz(-1496883766), 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LinkCaptionLabel.Location = New System.Drawing.Point(7, 0)
        Me.LinkCaptionLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.LinkCaptionLabel.Name = StringTable.dbz(-1496946757)
        Me.LinkCaptionLabel.Size = New System.Drawing.Size(443, 17)
        Me.LinkCaptionLabel.TabIndex = 8
        Me.LinkCaptionLabel.Text = StringTable.dbz(-1496946772)
        Me.LinkCaptionLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.AutoSize = True
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.DescriptionLabel.Font = New System.Drawing.Font(StringTable.dbz(-1496883766), 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.DescriptionLabel.Location = New System.Drawing.Point(0, 5)
        Me.DescriptionLabel.Margin = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.DescriptionLabel.Name = StringTable.dbz(-1496883723)
        Me.DescriptionLabel.Size = New System.Drawing.Size(590, 68)
        Me.DescriptionLabel.TabIndex = 7
        Me.DescriptionLabel.Text = resources.GetString(StringTable.dbz(-1496946843))
        '
        'PartsLayout
        '
        Me.PartsLayout.AutoSize = True
        Me.PartsLayout.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PartsLayout.ColumnCount = 2
        Me.PartsLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PartsLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 180.0!))
        Me.PartsLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PartsLayout.Location = New System.Drawing.Point(3, 153)
        Me.PartsLayout.Name = StringTable.dbz(-1496946921)
        Me.PartsLayout.RowCount = 1
        Me.PartsLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PartsLayout.Size = New System.Drawing.Size(692, 160)
        Me.PartsLayout.TabIndex = 4
        '
        'ButtonLayout
        '
        Me.ButtonLayout.ColumnCount = 2
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ButtonLayout.Controls.Add(Me.CancelActionButton, 1, 0)
        Me.ButtonLayout.Controls.Add(Me.DontAskCheckBox, 0, 0)
        Me.ButtonLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonLayout.Location = New System.Drawing.Point(3, 319)
        Me.ButtonLayout.Name = StringTable.dbz(-1496946885)
        Me.ButtonLayout.RowCount = 1
        Me.ButtonLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ButtonLayout.Size = New System.Drawing.Size(692, 34)
        Me.ButtonLayout.TabIndex = 5
        '
        'CancelActionButton
        '
        Me.CancelActionButton.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.CancelActionButton.Location = New System.Drawing.Point(614, 5)
        Me.CancelActionButton.Name = StringTable.dbz(-1496946911)
        Me.CancelActionButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelActionButton.TabIndex = 1
        Me.CancelActionButton.Text = StringTable.dbz(-1496954130)
        Me.CancelActionButton.UseVisualStyleBackColor = True
        '
        'DontAskCheckBox
        '
        Me.DontAskCheckBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DontAskCheckBox.AutoSize = True
        Me.DontAskCheckBox.Location = New System.Drawing.Point(3, 8)
        Me.DontAskCheckBox.Name = StringTable.dbz(-1496946989)
        Me.DontAskCheckBox.Size = New System.Drawing.Size(178, 17)
        Me.DontAskCheckBox.TabIndex = 0
        Me.DontAskCheckBox.Text = StringTable.dbz(-1496946948)
        Me.DontAskCheckBox.UseVisualStyleBackColor = True
        '
        'JoinPartsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(698, 356)
        Me.Controls.Add(Me.MainLayout)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject(StringTable.dbz(-1496883219)), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = StringTable.dbz(-1496947056)
        Me.Text = StringTable.dbz(-1496947065)
        Me.MainLayout.ResumeLayout(False)
        Me.MainLayout.PerformLayout()
        Me.HeaderLayout.ResumeLayout(False)
        CType(Me.IconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HeaderTextLayout.ResumeLayout(False)
        Me.HeaderTextLayout.PerformLayout()
        Me.LinkLayout.ResumeLayout(False)
        Me.LinkLayout.PerformLayout()
        Me.ButtonLayout.ResumeLayout(False)
        Me.ButtonLayout.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MainLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents HeaderLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents IconPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents HeaderTextLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ActionLabel As System.Windows.Forms.Label
    Friend WithEvents LinkLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DetailsLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents PartsLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ButtonLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CancelActionButton As System.Windows.Forms.Button
    Friend WithEvents DontAskCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
End Class
