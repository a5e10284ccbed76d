Partial Class FileTreeForm
    Inherits System.Windows.Forms.Form

    Private _components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        ' A dialog filter from the string table that is not a valid filter is left empty.
        On Error Resume Next
        _components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileTreeForm))
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496893620), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup2 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496893576), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup3 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496893580), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup4 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496893594), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup5 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496893695), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup6 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496893636), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup7 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496893660), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup8 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496893760), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup9 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496893714), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup10 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496893805), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup11 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496893774), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup12 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496893870), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup13 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496893847), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup14 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496893925), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup15 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496893947), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup16 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496893908), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup17 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496895020), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup18 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496894984), System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup19 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup(StringTable.GetString(-1496894998), System.Windows.Forms.HorizontalAlignment.Left)
        Me.TileImageList = New System.Windows.Forms.ImageList(Me._components)
        Me.TreeImageList = New System.Windows.Forms.ImageList(Me._components)
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSplitButton1 = New System.Windows.Forms.ToolStripSplitButton()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.MainStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me._components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Timer2 = New System.Windows.Forms.Timer(Me._components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.SaveFileDialog2 = New System.Windows.Forms.SaveFileDialog()
        Me.Timer3 = New System.Windows.Forms.Timer(Me._components)
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog()
        Me.ExplorerTabs = New FileExplorerControl()
        Me.SourceTabPage = New System.Windows.Forms.TabPage()
        Me.SourceLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.SourceListView = New System.Windows.Forms.ListView()
        Me.SourceColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.SourceColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.SourceLinkLabel = New System.Windows.Forms.Label()
        Me.FilesTabPage = New System.Windows.Forms.TabPage()
        Me.FilesSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.TreeToolStrip = New System.Windows.Forms.ToolStrip()
        Me.TreeToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.TreeToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.TreeToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.TreeToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.FolderTreeView = New System.Windows.Forms.TreeView()
        Me.CheckImageList = New System.Windows.Forms.ImageList(Me._components)
        Me.DetailsSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.FileList = New DetailsPanel()
        Me.FileColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.FileColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.FileColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.FileColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.FileStatusLabel = New System.Windows.Forms.Label()
        Me.PreviewTabControl = New System.Windows.Forms.TabControl()
        Me.PreviewTabPage1 = New System.Windows.Forms.TabPage()
        Me.PreviewPanel = New System.Windows.Forms.Panel()
        Me.PreviewPictureBox = New System.Windows.Forms.PictureBox()
        Me.PreviewTabPage2 = New System.Windows.Forms.TabPage()
        Me.PreviewNoteLabel = New System.Windows.Forms.Label()
        Me.PreviewRichTextBox = New System.Windows.Forms.RichTextBox()
        Me.PreviewTabPage3 = New System.Windows.Forms.TabPage()
        Me.PreviewCenterLabel = New System.Windows.Forms.Label()
        Me.PreviewTabPage4 = New System.Windows.Forms.TabPage()
        Me.PreviewTextBox = New System.Windows.Forms.TextBox()
        Me.PreviewTabPage5 = New System.Windows.Forms.TabPage()
        Me.SaveFileDialog3 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog3 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog4 = New System.Windows.Forms.SaveFileDialog()
        Me.MainToolStrip.SuspendLayout()
        Me.MainStatusStrip.SuspendLayout()
        Me.ExplorerTabs.SuspendLayout()
        Me.SourceTabPage.SuspendLayout()
        Me.SourceLayoutPanel.SuspendLayout()
        Me.FilesTabPage.SuspendLayout()
        CType(Me.FilesSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FilesSplitContainer.Panel1.SuspendLayout()
        Me.FilesSplitContainer.Panel2.SuspendLayout()
        Me.FilesSplitContainer.SuspendLayout()
        Me.TreeToolStrip.SuspendLayout()
        CType(Me.DetailsSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DetailsSplitContainer.Panel1.SuspendLayout()
        Me.DetailsSplitContainer.Panel2.SuspendLayout()
        Me.DetailsSplitContainer.SuspendLayout()
        Me.PreviewTabControl.SuspendLayout()
        Me.PreviewTabPage1.SuspendLayout()
        Me.PreviewPanel.SuspendLayout()
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PreviewTabPage2.SuspendLayout()
        Me.PreviewTabPage3.SuspendLayout()
        Me.PreviewTabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TileImageList
        '
        Me.TileImageList.ImageStream = CType(resources.GetObject(StringTable.GetString(-1496895077)), System.Windows.Forms.ImageListStreamer)
        Me.TileImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.TileImageList.Images.SetKeyName(0, StringTable.GetString(-1496895041))
        Me.TileImageList.Images.SetKeyName(1, StringTable.GetString(-1496895070))
        Me.TileImageList.Images.SetKeyName(2, StringTable.GetString(-1496895158))
        Me.TileImageList.Images.SetKeyName(3, StringTable.GetString(-1496895120))
        Me.TileImageList.Images.SetKeyName(4, StringTable.GetString(-1496895208))
        Me.TileImageList.Images.SetKeyName(5, StringTable.GetString(-1496895218))
        Me.TileImageList.Images.SetKeyName(6, StringTable.GetString(-1496895191))
        Me.TileImageList.Images.SetKeyName(7, StringTable.GetString(-1496895120))
        Me.TileImageList.Images.SetKeyName(8, StringTable.GetString(-1496895278))
        Me.TileImageList.Images.SetKeyName(9, StringTable.GetString(-1496895238))
        Me.TileImageList.Images.SetKeyName(10, StringTable.GetString(-1496895257))
        Me.TileImageList.Images.SetKeyName(11, StringTable.GetString(-1496895358))
        '
        'TreeImageList
        '
        Me.TreeImageList.ImageStream = CType(resources.GetObject(StringTable.GetString(-1496895316)), System.Windows.Forms.ImageListStreamer)
        Me.TreeImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.TreeImageList.Images.SetKeyName(0, StringTable.GetString(-1496895422))
        Me.TreeImageList.Images.SetKeyName(1, StringTable.GetString(-1496895369))
        Me.TreeImageList.Images.SetKeyName(2, StringTable.GetString(-1496895457))
        '
        'MainToolStrip
        '
        Me.MainToolStrip.ImageScalingSize = New System.Drawing.Size(48, 48)
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSplitButton1, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripDropDownButton1, Me.ToolStripSeparator2, Me.ToolStripButton3, Me.ToolStripSeparator3, Me.ToolStripButton4, Me.ToolStripButton5, Me.ToolStripLabel1, Me.ToolStripLabel2})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = StringTable.GetString(-1496895482)
        Me.MainToolStrip.Size = New System.Drawing.Size(784, 70)
        Me.MainToolStrip.TabIndex = 3
        Me.MainToolStrip.Text = StringTable.GetString(-1496895434)
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripSeparator1, Me.ToolStripMenuItem6})
        Me.ToolStripSplitButton1.Image = CType(resources.GetObject(StringTable.GetString(-1496895449)), System.Drawing.Image)
        Me.ToolStripSplitButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton1.Name = StringTable.GetString(-1496894516)
        Me.ToolStripSplitButton1.Size = New System.Drawing.Size(64, 67)
        Me.ToolStripSplitButton1.Text = StringTable.GetString(-1496894469)
        Me.ToolStripSplitButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = StringTable.GetString(-1496894473)
        Me.ToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(256, 22)
        Me.ToolStripMenuItem1.Text = StringTable.GetString(-1496894568)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5})
        Me.ToolStripMenuItem2.Name = StringTable.GetString(-1496894591)
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(256, 22)
        Me.ToolStripMenuItem2.Text = StringTable.GetString(-1496894540)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = StringTable.GetString(-1496894628)
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(203, 22)
        Me.ToolStripMenuItem3.Text = StringTable.GetString(-1496894644)
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = StringTable.GetString(-1496894612)
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(203, 22)
        Me.ToolStripMenuItem4.Text = StringTable.GetString(-1496894692)
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = StringTable.GetString(-1496894716)
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(203, 22)
        Me.ToolStripMenuItem5.Text = StringTable.GetString(-1496894667)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = StringTable.GetString(-1496894685)
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(253, 6)
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = StringTable.GetString(-1496894772)
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(256, 22)
        Me.ToolStripMenuItem6.Text = StringTable.GetString(-1496894721)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Image = CType(resources.GetObject(StringTable.GetString(-1496894825)), System.Drawing.Image)
        Me.ToolStripButton1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = StringTable.GetString(-1496894788)
        Me.ToolStripButton1.Size = New System.Drawing.Size(52, 67)
        Me.ToolStripButton1.Text = StringTable.GetString(-1496894805)
        Me.ToolStripButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.Enabled = False
        Me.ToolStripButton2.Image = CType(resources.GetObject(StringTable.GetString(-1496894809)), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = StringTable.GetString(-1496894910)
        Me.ToolStripButton2.Size = New System.Drawing.Size(52, 67)
        Me.ToolStripButton2.Text = StringTable.GetString(-1496897977)
        Me.ToolStripButton2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem11, Me.ToolStripMenuItem12})
        Me.ToolStripDropDownButton1.Image = CType(resources.GetObject(StringTable.GetString(-1496894857)), System.Drawing.Image)
        Me.ToolStripDropDownButton1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ToolStripDropDownButton1.Name = StringTable.GetString(-1496894946)
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(61, 67)
        Me.ToolStripDropDownButton1.Text = StringTable.GetString(-1496898832)
        Me.ToolStripDropDownButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = StringTable.GetString(-1496894961)
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(161, 22)
        Me.ToolStripMenuItem7.Text = StringTable.GetString(-1496894927)
        Me.ToolStripMenuItem7.Visible = False
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = StringTable.GetString(-1496894941)
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(161, 22)
        Me.ToolStripMenuItem8.Text = StringTable.GetString(-1496891949)
        Me.ToolStripMenuItem8.Visible = False
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = StringTable.GetString(-1496891965)
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(161, 22)
        Me.ToolStripMenuItem9.Text = StringTable.GetString(-1496895962)
        Me.ToolStripMenuItem9.Visible = False
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = StringTable.GetString(-1496891918)
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(161, 22)
        Me.ToolStripMenuItem10.Text = StringTable.GetString(-1496897067)
        Me.ToolStripMenuItem10.Visible = False
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = StringTable.GetString(-1496891932)
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(161, 22)
        Me.ToolStripMenuItem11.Text = StringTable.GetString(-1496892011)
        Me.ToolStripMenuItem11.Visible = False
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = StringTable.GetString(-1496892026)
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(161, 22)
        Me.ToolStripMenuItem12.Text = StringTable.GetString(-1496892067)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = StringTable.GetString(-1496892092)
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 70)
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.Image = CType(resources.GetObject(StringTable.GetString(-1496892050)), System.Drawing.Image)
        Me.ToolStripButton3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ToolStripButton3.Name = StringTable.GetString(-1496892142)
        Me.ToolStripButton3.Size = New System.Drawing.Size(52, 67)
        Me.ToolStripButton3.Text = StringTable.GetString(-1496892160)
        Me.ToolStripButton3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = StringTable.GetString(-1496892101)
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 70)
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.Enabled = False
        Me.ToolStripButton4.Image = CType(resources.GetObject(StringTable.GetString(-1496892123)), System.Drawing.Image)
        Me.ToolStripButton4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.ToolStripButton4.Name = StringTable.GetString(-1496892216)
        Me.ToolStripButton4.Size = New System.Drawing.Size(54, 67)
        Me.ToolStripButton4.Text = StringTable.GetString(-1496892219)
        Me.ToolStripButton4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.Image = CType(resources.GetObject(StringTable.GetString(-1496892172)), System.Drawing.Image)
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = StringTable.GetString(-1496892263)
        Me.ToolStripButton5.Size = New System.Drawing.Size(68, 67)
        Me.ToolStripButton5.Text = StringTable.GetString(-1496894998)
        Me.ToolStripButton5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolStripButton5.Visible = False
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = StringTable.GetString(-1496892280)
        Me.ToolStripLabel1.Padding = New System.Windows.Forms.Padding(30, 0, 30, 0)
        Me.ToolStripLabel1.Size = New System.Drawing.Size(164, 67)
        Me.ToolStripLabel1.Text = StringTable.GetString(-1496892240)
        Me.ToolStripLabel1.Visible = False
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripLabel2.Name = StringTable.GetString(-1496892327)
        Me.ToolStripLabel2.Padding = New System.Windows.Forms.Padding(30, 0, 0, 0)
        Me.ToolStripLabel2.Size = New System.Drawing.Size(92, 67)
        Me.ToolStripLabel2.Text = StringTable.GetString(-1496897956)
        Me.ToolStripLabel2.Visible = False
        '
        'MainStatusStrip
        '
        Me.MainStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripProgressBar1, Me.ToolStripStatusLabel2})
        Me.MainStatusStrip.Location = New System.Drawing.Point(0, 440)
        Me.MainStatusStrip.Name = StringTable.GetString(-1496892351)
        Me.MainStatusStrip.Size = New System.Drawing.Size(784, 22)
        Me.MainStatusStrip.TabIndex = 4
        Me.MainStatusStrip.Text = StringTable.GetString(-1496892351)
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = StringTable.GetString(-1496892300)
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(59, 17)
        Me.ToolStripStatusLabel1.Text = StringTable.GetString(-1496892314)
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Maximum = 1000
        Me.ToolStripProgressBar1.Name = StringTable.GetString(-1496892393)
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 16)
        Me.ToolStripProgressBar1.Visible = False
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = StringTable.GetString(-1496892410)
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(100, 17)
        Me.ToolStripStatusLabel2.Text = StringTable.GetString(-1496895920)
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.AddExtension = False
        Me.OpenFileDialog1.AutoUpgradeEnabled = False
        Me.OpenFileDialog1.Filter = StringTable.GetString(-1496892374)
        Me.OpenFileDialog1.FilterIndex = 2
        Me.OpenFileDialog1.Multiselect = True
        Me.OpenFileDialog1.ReadOnlyChecked = True
        Me.OpenFileDialog1.RestoreDirectory = True
        Me.OpenFileDialog1.Title = StringTable.GetString(-1496891568)
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.AutoUpgradeEnabled = False
        Me.SaveFileDialog1.DefaultExt = StringTable.GetString(-1496891525)
        Me.SaveFileDialog1.Filter = StringTable.GetString(-1496891531)
        Me.SaveFileDialog1.FilterIndex = 0
        Me.SaveFileDialog1.RestoreDirectory = True
        '
        'SaveFileDialog2
        '
        Me.SaveFileDialog2.AddExtension = False
        Me.SaveFileDialog2.Filter = StringTable.GetString(-1496891633)
        Me.SaveFileDialog2.RestoreDirectory = True
        Me.SaveFileDialog2.Title = StringTable.GetString(-1496891607)
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.Filter = StringTable.GetString(-1496891696)
        Me.OpenFileDialog2.Title = StringTable.GetString(-1496891650)
        '
        'ExplorerTabs
        '
        Me.ExplorerTabs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExplorerTabs.Controls.Add(Me.SourceTabPage)
        Me.ExplorerTabs.Controls.Add(Me.FilesTabPage)
        Me.ExplorerTabs.Location = New System.Drawing.Point(0, 70)
        Me.ExplorerTabs.Name = StringTable.GetString(-1496891768)
        Me.ExplorerTabs.SelectedIndex = 0
        Me.ExplorerTabs.Size = New System.Drawing.Size(784, 367)
        Me.ExplorerTabs.TabIndex = 1
        '
        'SourceTabPage
        '
        Me.SourceTabPage.Controls.Add(Me.SourceLayoutPanel)
        Me.SourceTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SourceTabPage.Name = StringTable.GetString(-1496891719)
        Me.SourceTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.SourceTabPage.Size = New System.Drawing.Size(776, 341)
        Me.SourceTabPage.TabIndex = 0
        Me.SourceTabPage.Text = StringTable.GetString(-1496891732)
        Me.SourceTabPage.UseVisualStyleBackColor = True
        '
        'SourceLayoutPanel
        '
        Me.SourceLayoutPanel.ColumnCount = 1
        Me.SourceLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SourceLayoutPanel.Controls.Add(Me.SourceListView, 0, 0)
        Me.SourceLayoutPanel.Controls.Add(Me.SourceLinkLabel, 0, 1)
        Me.SourceLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceLayoutPanel.Location = New System.Drawing.Point(3, 3)
        Me.SourceLayoutPanel.Name = StringTable.GetString(-1496884169)
        Me.SourceLayoutPanel.RowCount = 2
        Me.SourceLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SourceLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SourceLayoutPanel.Size = New System.Drawing.Size(770, 335)
        Me.SourceLayoutPanel.TabIndex = 1
        '
        'SourceListView
        '
        Me.SourceListView.BackColor = System.Drawing.SystemColors.Window
        Me.SourceListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.SourceColumnHeader1, Me.SourceColumnHeader2})
        Me.SourceListView.Dock = System.Windows.Forms.DockStyle.Fill
        ListViewGroup1.Header = StringTable.GetString(-1496893620)
        ListViewGroup1.Name = StringTable.GetString(-1496891813)
        ListViewGroup2.Header = StringTable.GetString(-1496893576)
        ListViewGroup2.Name = StringTable.GetString(-1496891828)
        ListViewGroup3.Header = StringTable.GetString(-1496893580)
        ListViewGroup3.Name = StringTable.GetString(-1496891779)
        ListViewGroup4.Header = StringTable.GetString(-1496893594)
        ListViewGroup4.Name = StringTable.GetString(-1496891808)
        ListViewGroup5.Header = StringTable.GetString(-1496893695)
        ListViewGroup5.Name = StringTable.GetString(-1496891895)
        ListViewGroup6.Header = StringTable.GetString(-1496893636)
        ListViewGroup6.Name = StringTable.GetString(-1496891847)
        ListViewGroup7.Header = StringTable.GetString(-1496893660)
        ListViewGroup7.Name = StringTable.GetString(-1496891871)
        ListViewGroup8.Header = StringTable.GetString(-1496893760)
        ListViewGroup8.Name = StringTable.GetString(-1496892984)
        ListViewGroup9.Header = StringTable.GetString(-1496893714)
        ListViewGroup9.Name = StringTable.GetString(-1496892944)
        ListViewGroup10.Header = StringTable.GetString(-1496893805)
        ListViewGroup10.Name = StringTable.GetString(-1496892957)
        ListViewGroup11.Header = StringTable.GetString(-1496893774)
        ListViewGroup11.Name = StringTable.GetString(-1496893045)
        ListViewGroup12.Header = StringTable.GetString(-1496893870)
        ListViewGroup12.Name = StringTable.GetString(-1496893005)
        ListViewGroup13.Header = StringTable.GetString(-1496893847)
        ListViewGroup13.Name = StringTable.GetString(-1496893093)
        ListViewGroup14.Header = StringTable.GetString(-1496893925)
        ListViewGroup14.Name = StringTable.GetString(-1496893110)
        ListViewGroup15.Header = StringTable.GetString(-1496893947)
        ListViewGroup15.Name = StringTable.GetString(-1496893065)
        ListViewGroup16.Header = StringTable.GetString(-1496893908)
        ListViewGroup16.Name = StringTable.GetString(-1496893157)
        ListViewGroup17.Header = StringTable.GetString(-1496895020)
        ListViewGroup17.Name = StringTable.GetString(-1496893174)
        ListViewGroup18.Header = StringTable.GetString(-1496894984)
        ListViewGroup18.Name = StringTable.GetString(-1496893124)
        ListViewGroup19.Header = StringTable.GetString(-1496894998)
        ListViewGroup19.Name = StringTable.GetString(-1496893138)
        Me.SourceListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1, ListViewGroup2, ListViewGroup3, ListViewGroup4, ListViewGroup5, ListViewGroup6, ListViewGroup7, ListViewGroup8, ListViewGroup9, ListViewGroup10, ListViewGroup11, ListViewGroup12, ListViewGroup13, ListViewGroup14, ListViewGroup15, ListViewGroup16, ListViewGroup17, ListViewGroup18, ListViewGroup19})
        Me.SourceListView.HideSelection = False
        Me.SourceListView.LargeImageList = Me.TileImageList
        Me.SourceListView.Location = New System.Drawing.Point(3, 3)
        Me.SourceListView.MultiSelect = False
        Me.SourceListView.Name = StringTable.GetString(-1496893217)
        Me.SourceListView.ShowItemToolTips = True
        Me.SourceListView.Size = New System.Drawing.Size(764, 294)
        Me.SourceListView.TabIndex = 0
        Me.SourceListView.UseCompatibleStateImageBehavior = False
        Me.SourceListView.View = System.Windows.Forms.View.Tile
        '
        'SourceColumnHeader1
        '
        Me.SourceColumnHeader1.Text = StringTable.GetString(-1496893245)
        '
        'SourceColumnHeader2
        '
        Me.SourceColumnHeader2.Text = StringTable.GetString(-1496893186)
        '
        'SourceLinkLabel
        '
        Me.SourceLinkLabel.AutoSize = True
        Me.SourceLinkLabel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SourceLinkLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SourceLinkLabel.Font = New System.Drawing.Font(StringTable.GetString(-1496883766), 9.0!, System.Drawing.FontStyle.Underline)
        Me.SourceLinkLabel.ForeColor = System.Drawing.Color.Blue
        Me.SourceLinkLabel.Location = New System.Drawing.Point(3, 300)
        Me.SourceLinkLabel.Name = StringTable.GetString(-1496893208)
        Me.SourceLinkLabel.Padding = New System.Windows.Forms.Padding(10)
        Me.SourceLinkLabel.Size = New System.Drawing.Size(764, 35)
        Me.SourceLinkLabel.TabIndex = 1
        Me.SourceLinkLabel.Text = StringTable.GetString(-1496893284)
        Me.SourceLinkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FilesTabPage
        '
        Me.FilesTabPage.Controls.Add(Me.FilesSplitContainer)
        Me.FilesTabPage.Location = New System.Drawing.Point(4, 22)
        Me.FilesTabPage.Name = StringTable.GetString(-1496893348)
        Me.FilesTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.FilesTabPage.Size = New System.Drawing.Size(776, 341)
        Me.FilesTabPage.TabIndex = 1
        Me.FilesTabPage.Text = StringTable.GetString(-1496893362)
        Me.FilesTabPage.UseVisualStyleBackColor = True
        '
        'FilesSplitContainer
        '
        Me.FilesSplitContainer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FilesSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilesSplitContainer.Location = New System.Drawing.Point(3, 3)
        Me.FilesSplitContainer.Name = StringTable.GetString(-1496893315)
        '
        'FilesSplitContainer.Panel1
        '
        Me.FilesSplitContainer.Panel1.Controls.Add(Me.TreeToolStrip)
        Me.FilesSplitContainer.Panel1.Controls.Add(Me.FolderTreeView)
        '
        'FilesSplitContainer.Panel2
        '
        Me.FilesSplitContainer.Panel2.Controls.Add(Me.DetailsSplitContainer)
        Me.FilesSplitContainer.Size = New System.Drawing.Size(770, 335)
        Me.FilesSplitContainer.SplitterDistance = 255
        Me.FilesSplitContainer.TabIndex = 0
        '
        'TreeToolStrip
        '
        Me.TreeToolStrip.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TreeToolStrip.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.TreeToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TreeToolStripButton1, Me.TreeToolStripButton2, Me.TreeToolStripButton3, Me.TreeToolStripButton4})
        Me.TreeToolStrip.Location = New System.Drawing.Point(0, 294)
        Me.TreeToolStrip.Name = StringTable.GetString(-1496893341)
        Me.TreeToolStrip.Size = New System.Drawing.Size(253, 39)
        Me.TreeToolStrip.TabIndex = 1
        '
        'TreeToolStripButton1
        '
        Me.TreeToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TreeToolStripButton1.Image = CType(resources.GetObject(StringTable.GetString(-1496893431)), System.Drawing.Image)
        Me.TreeToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TreeToolStripButton1.Name = StringTable.GetString(-1496893391)
        Me.TreeToolStripButton1.Size = New System.Drawing.Size(36, 36)
        Me.TreeToolStripButton1.Text = StringTable.GetString(-1496893405)
        '
        'TreeToolStripButton2
        '
        Me.TreeToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TreeToolStripButton2.Image = CType(resources.GetObject(StringTable.GetString(-1496892457)), System.Drawing.Image)
        Me.TreeToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TreeToolStripButton2.Name = StringTable.GetString(-1496892419)
        Me.TreeToolStripButton2.Size = New System.Drawing.Size(36, 36)
        Me.TreeToolStripButton2.Text = StringTable.GetString(-1496892435)
        '
        'TreeToolStripButton3
        '
        Me.TreeToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TreeToolStripButton3.Image = CType(resources.GetObject(StringTable.GetString(-1496892520)), System.Drawing.Image)
        Me.TreeToolStripButton3.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.TreeToolStripButton3.Name = StringTable.GetString(-1496892544)
        Me.TreeToolStripButton3.Size = New System.Drawing.Size(36, 36)
        Me.TreeToolStripButton3.Text = StringTable.GetString(-1496892494)
        '
        'TreeToolStripButton4
        '
        Me.TreeToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TreeToolStripButton4.Enabled = False
        Me.TreeToolStripButton4.Image = CType(resources.GetObject(StringTable.GetString(-1496892510)), System.Drawing.Image)
        Me.TreeToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TreeToolStripButton4.Name = StringTable.GetString(-1496892597)
        Me.TreeToolStripButton4.Size = New System.Drawing.Size(36, 36)
        Me.TreeToolStripButton4.Text = StringTable.GetString(-1496892546)
        '
        'FolderTreeView
        '
        Me.FolderTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderTreeView.HideSelection = False
        Me.FolderTreeView.ImageIndex = 0
        Me.FolderTreeView.ImageList = Me.TreeImageList
        Me.FolderTreeView.Location = New System.Drawing.Point(0, 0)
        Me.FolderTreeView.Name = StringTable.GetString(-1496892647)
        Me.FolderTreeView.SelectedImageIndex = 0
        Me.FolderTreeView.Size = New System.Drawing.Size(253, 291)
        Me.FolderTreeView.StateImageList = Me.CheckImageList
        Me.FolderTreeView.TabIndex = 0
        '
        'CheckImageList
        '
        Me.CheckImageList.ImageStream = CType(resources.GetObject(StringTable.GetString(-1496892657)), System.Windows.Forms.ImageListStreamer)
        Me.CheckImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.CheckImageList.Images.SetKeyName(0, StringTable.GetString(-1496892705))
        Me.CheckImageList.Images.SetKeyName(1, StringTable.GetString(-1496892721))
        Me.CheckImageList.Images.SetKeyName(2, StringTable.GetString(-1496892674))
        '
        'DetailsSplitContainer
        '
        Me.DetailsSplitContainer.BackColor = System.Drawing.Color.Transparent
        Me.DetailsSplitContainer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DetailsSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailsSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.DetailsSplitContainer.Name = StringTable.GetString(-1496892704)
        Me.DetailsSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'DetailsSplitContainer.Panel1
        '
        Me.DetailsSplitContainer.Panel1.Controls.Add(Me.FileList)
        Me.DetailsSplitContainer.Panel1.Controls.Add(Me.FileStatusLabel)
        '
        'DetailsSplitContainer.Panel2
        '
        Me.DetailsSplitContainer.Panel2.Controls.Add(Me.PreviewTabControl)
        Me.DetailsSplitContainer.Size = New System.Drawing.Size(511, 335)
        Me.DetailsSplitContainer.SplitterDistance = 151
        Me.DetailsSplitContainer.TabIndex = 0
        '
        'FileList
        '
        Me.FileList.CheckBoxes = True
        Me.FileList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.FileColumnHeader1, Me.FileColumnHeader2, Me.FileColumnHeader3, Me.FileColumnHeader4})
        Me.FileList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileList.FullRowSelect = True
        Me.FileList.HideSelection = False
        Me.FileList.Location = New System.Drawing.Point(0, 0)
        Me.FileList.Name = StringTable.GetString(-1496892778)
        Me.FileList.Size = New System.Drawing.Size(509, 126)
        Me.FileList.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.FileList.StateImageList = Me.CheckImageList
        Me.FileList.TabIndex = 0
        Me.FileList.UseCompatibleStateImageBehavior = False
        Me.FileList.View = System.Windows.Forms.View.Details
        Me.FileList.VirtualMode = True
        '
        'FileColumnHeader1
        '
        Me.FileColumnHeader1.Text = StringTable.GetString(-1496885418)
        Me.FileColumnHeader1.Width = 250
        '
        'FileColumnHeader2
        '
        Me.FileColumnHeader2.Text = StringTable.GetString(-1496892742)
        Me.FileColumnHeader2.Width = 100
        '
        'FileColumnHeader3
        '
        Me.FileColumnHeader3.DisplayIndex = 3
        Me.FileColumnHeader3.Text = StringTable.GetString(-1496892747)
        '
        'FileColumnHeader4
        '
        Me.FileColumnHeader4.DisplayIndex = 2
        Me.FileColumnHeader4.Text = StringTable.GetString(-1496892766)
        Me.FileColumnHeader4.Width = 100
        '
        'FileStatusLabel
        '
        Me.FileStatusLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FileStatusLabel.Location = New System.Drawing.Point(0, 126)
        Me.FileStatusLabel.Name = StringTable.GetString(-1496892842)
        Me.FileStatusLabel.Size = New System.Drawing.Size(509, 23)
        Me.FileStatusLabel.TabIndex = 1
        Me.FileStatusLabel.Text = StringTable.GetString(-1496897866)
        Me.FileStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PreviewTabControl
        '
        Me.PreviewTabControl.Controls.Add(Me.PreviewTabPage1)
        Me.PreviewTabControl.Controls.Add(Me.PreviewTabPage2)
        Me.PreviewTabControl.Controls.Add(Me.PreviewTabPage3)
        Me.PreviewTabControl.Controls.Add(Me.PreviewTabPage4)
        Me.PreviewTabControl.Controls.Add(Me.PreviewTabPage5)
        Me.PreviewTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PreviewTabControl.Location = New System.Drawing.Point(0, 0)
        Me.PreviewTabControl.Name = StringTable.GetString(-1496892805)
        Me.PreviewTabControl.SelectedIndex = 0
        Me.PreviewTabControl.Size = New System.Drawing.Size(509, 178)
        Me.PreviewTabControl.TabIndex = 0
        '
        'PreviewTabPage1
        '
        Me.PreviewTabPage1.AutoScroll = True
        Me.PreviewTabPage1.Controls.Add(Me.PreviewPanel)
        Me.PreviewTabPage1.Location = New System.Drawing.Point(4, 22)
        Me.PreviewTabPage1.Name = StringTable.GetString(-1496892829)
        Me.PreviewTabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.PreviewTabPage1.Size = New System.Drawing.Size(501, 152)
        Me.PreviewTabPage1.TabIndex = 0
        Me.PreviewTabPage1.Text = StringTable.GetString(-1496892919)
        Me.PreviewTabPage1.UseVisualStyleBackColor = True
        '
        'PreviewPanel
        '
        Me.PreviewPanel.AutoScroll = True
        Me.PreviewPanel.AutoSize = True
        Me.PreviewPanel.Controls.Add(Me.PreviewPictureBox)
        Me.PreviewPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PreviewPanel.Location = New System.Drawing.Point(3, 3)
        Me.PreviewPanel.Name = StringTable.GetString(-1496892923)
        Me.PreviewPanel.Size = New System.Drawing.Size(495, 146)
        Me.PreviewPanel.TabIndex = 1
        '
        'PreviewPictureBox
        '
        Me.PreviewPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.PreviewPictureBox.Name = StringTable.GetString(-1496892883)
        Me.PreviewPictureBox.Size = New System.Drawing.Size(495, 146)
        Me.PreviewPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PreviewPictureBox.TabIndex = 0
        Me.PreviewPictureBox.TabStop = False
        '
        'PreviewTabPage2
        '
        Me.PreviewTabPage2.Controls.Add(Me.PreviewNoteLabel)
        Me.PreviewTabPage2.Controls.Add(Me.PreviewRichTextBox)
        Me.PreviewTabPage2.Location = New System.Drawing.Point(4, 22)
        Me.PreviewTabPage2.Name = StringTable.GetString(-1496857131)
        Me.PreviewTabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.PreviewTabPage2.Size = New System.Drawing.Size(501, 152)
        Me.PreviewTabPage2.TabIndex = 1
        Me.PreviewTabPage2.Text = StringTable.GetString(-1496857094)
        Me.PreviewTabPage2.UseVisualStyleBackColor = True
        '
        'PreviewNoteLabel
        '
        Me.PreviewNoteLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PreviewNoteLabel.AutoSize = True
        Me.PreviewNoteLabel.ForeColor = System.Drawing.Color.Red
        Me.PreviewNoteLabel.Location = New System.Drawing.Point(6, 138)
        Me.PreviewNoteLabel.Name = StringTable.GetString(-1496857110)
        Me.PreviewNoteLabel.Size = New System.Drawing.Size(261, 13)
        Me.PreviewNoteLabel.TabIndex = 1
        Me.PreviewNoteLabel.Text = StringTable.GetString(-1496857198)
        Me.PreviewNoteLabel.Visible = False
        '
        'PreviewRichTextBox
        '
        Me.PreviewRichTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PreviewRichTextBox.Location = New System.Drawing.Point(3, 3)
        Me.PreviewRichTextBox.Name = StringTable.GetString(-1496857183)
        Me.PreviewRichTextBox.ReadOnly = True
        Me.PreviewRichTextBox.Size = New System.Drawing.Size(495, 146)
        Me.PreviewRichTextBox.TabIndex = 0
        Me.PreviewRichTextBox.Text = String.Empty
        '
        'PreviewTabPage3
        '
        Me.PreviewTabPage3.Controls.Add(Me.PreviewCenterLabel)
        Me.PreviewTabPage3.Location = New System.Drawing.Point(4, 22)
        Me.PreviewTabPage3.Name = StringTable.GetString(-1496857257)
        Me.PreviewTabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.PreviewTabPage3.Size = New System.Drawing.Size(501, 152)
        Me.PreviewTabPage3.TabIndex = 2
        Me.PreviewTabPage3.Text = StringTable.GetString(-1496902984)
        Me.PreviewTabPage3.UseVisualStyleBackColor = True
        '
        'PreviewCenterLabel
        '
        Me.PreviewCenterLabel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PreviewCenterLabel.AutoSize = True
        Me.PreviewCenterLabel.Location = New System.Drawing.Point(233, 71)
        Me.PreviewCenterLabel.Name = StringTable.GetString(-1496857222)
        Me.PreviewCenterLabel.Size = New System.Drawing.Size(39, 13)
        Me.PreviewCenterLabel.TabIndex = 0
        Me.PreviewCenterLabel.Text = StringTable.GetString(-1496883723)
        Me.PreviewCenterLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PreviewTabPage4
        '
        Me.PreviewTabPage4.Controls.Add(Me.PreviewTextBox)
        Me.PreviewTabPage4.Location = New System.Drawing.Point(4, 22)
        Me.PreviewTabPage4.Name = StringTable.GetString(-1496857243)
        Me.PreviewTabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.PreviewTabPage4.Size = New System.Drawing.Size(501, 152)
        Me.PreviewTabPage4.TabIndex = 4
        Me.PreviewTabPage4.Tag = StringTable.GetString(-1496857331)
        Me.PreviewTabPage4.Text = StringTable.GetString(-1496900361)
        Me.PreviewTabPage4.UseVisualStyleBackColor = True
        '
        'PreviewTextBox
        '
        Me.PreviewTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PreviewTextBox.Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericMonospace, 8.25!)
        Me.PreviewTextBox.Location = New System.Drawing.Point(3, 3)
        Me.PreviewTextBox.MaxLength = 6291456
        Me.PreviewTextBox.Multiline = True
        Me.PreviewTextBox.Name = StringTable.GetString(-1496857406)
        Me.PreviewTextBox.ReadOnly = True
        Me.PreviewTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.PreviewTextBox.Size = New System.Drawing.Size(495, 146)
        Me.PreviewTextBox.TabIndex = 0
        Me.PreviewTextBox.WordWrap = True
        '
        'PreviewTabPage5
        '
        Me.PreviewTabPage5.Location = New System.Drawing.Point(4, 22)
        Me.PreviewTabPage5.Name = StringTable.GetString(-1496857366)
        Me.PreviewTabPage5.Size = New System.Drawing.Size(501, 152)
        Me.PreviewTabPage5.TabIndex = 5
        Me.PreviewTabPage5.Text = StringTable.GetString(-1496857456)
        Me.PreviewTabPage5.UseVisualStyleBackColor = True
        '
        'SaveFileDialog3
        '
        Me.SaveFileDialog3.AutoUpgradeEnabled = False
        Me.SaveFileDialog3.DefaultExt = StringTable.GetString(-1496901919)
        Me.SaveFileDialog3.Filter = StringTable.GetString(-1496857466)
        Me.SaveFileDialog3.Title = StringTable.GetString(-1496857486)
        '
        'OpenFileDialog3
        '
        Me.OpenFileDialog3.AutoUpgradeEnabled = False
        Me.OpenFileDialog3.FileName = StringTable.GetString(-1496857578)
        Me.OpenFileDialog3.Filter = StringTable.GetString(-1496857593)
        Me.OpenFileDialog3.Title = StringTable.GetString(-1496856588)
        '
        'SaveFileDialog4
        '
        Me.SaveFileDialog4.AutoUpgradeEnabled = False
        Me.SaveFileDialog4.InitialDirectory = StringTable.GetString(-1496856684)
        Me.SaveFileDialog4.Title = StringTable.GetString(-1496856699)
        '
        'FileTreeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 462)
        Me.Controls.Add(Me.MainStatusStrip)
        Me.Controls.Add(Me.MainToolStrip)
        Me.Controls.Add(Me.ExplorerTabs)
        Me.Icon = CType(resources.GetObject(StringTable.GetString(-1496883219)), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(400, 400)
        Me.Name = StringTable.GetString(-1496856666)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = StringTable.GetString(-1496856748)
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.MainStatusStrip.ResumeLayout(False)
        Me.MainStatusStrip.PerformLayout()
        Me.ExplorerTabs.ResumeLayout(False)
        Me.SourceTabPage.ResumeLayout(False)
        Me.SourceLayoutPanel.ResumeLayout(False)
        Me.SourceLayoutPanel.PerformLayout()
        Me.FilesTabPage.ResumeLayout(False)
        Me.FilesSplitContainer.Panel1.ResumeLayout(False)
        Me.FilesSplitContainer.Panel1.PerformLayout()
        Me.FilesSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.FilesSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FilesSplitContainer.ResumeLayout(False)
        Me.TreeToolStrip.ResumeLayout(False)
        Me.TreeToolStrip.PerformLayout()
        Me.DetailsSplitContainer.Panel1.ResumeLayout(False)
        Me.DetailsSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.DetailsSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DetailsSplitContainer.ResumeLayout(False)
        Me.PreviewTabControl.ResumeLayout(False)
        Me.PreviewTabPage1.ResumeLayout(False)
        Me.PreviewTabPage1.PerformLayout()
        Me.PreviewPanel.ResumeLayout(False)
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PreviewTabPage2.ResumeLayout(False)
        Me.PreviewTabPage2.PerformLayout()
        Me.PreviewTabPage3.ResumeLayout(False)
        Me.PreviewTabPage3.PerformLayout()
        Me.PreviewTabPage4.ResumeLayout(False)
        Me.PreviewTabPage4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TileImageList As System.Windows.Forms.ImageList
    Friend WithEvents TreeImageList As System.Windows.Forms.ImageList
    Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSplitButton1 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents MainStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents SaveFileDialog2 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents OpenFileDialog2 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ExplorerTabs As FileExplorerControl
    Friend WithEvents SourceTabPage As System.Windows.Forms.TabPage
    Friend WithEvents SourceLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SourceListView As System.Windows.Forms.ListView
    Friend WithEvents SourceColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents SourceColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents SourceLinkLabel As System.Windows.Forms.Label
    Friend WithEvents FilesTabPage As System.Windows.Forms.TabPage
    Friend WithEvents FilesSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents TreeToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents TreeToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TreeToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TreeToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TreeToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents FolderTreeView As System.Windows.Forms.TreeView
    Friend WithEvents CheckImageList As System.Windows.Forms.ImageList
    Friend WithEvents DetailsSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents FileList As DetailsPanel
    Friend WithEvents FileColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents FileColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents FileColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents FileColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents FileStatusLabel As System.Windows.Forms.Label
    Friend WithEvents PreviewTabControl As System.Windows.Forms.TabControl
    Friend WithEvents PreviewTabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents PreviewPanel As System.Windows.Forms.Panel
    Friend WithEvents PreviewPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents PreviewTabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents PreviewNoteLabel As System.Windows.Forms.Label
    Friend WithEvents PreviewRichTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents PreviewTabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents PreviewCenterLabel As System.Windows.Forms.Label
    Friend WithEvents PreviewTabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents PreviewTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PreviewTabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents SaveFileDialog3 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog3 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog4 As System.Windows.Forms.SaveFileDialog
End Class
