Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LblSheetInfo = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.Einfügepunkt = New System.Windows.Forms.TabPage()
        Me.CheckBoxAutoDock = New System.Windows.Forms.CheckBox()
        Me.RadioBottomRight = New System.Windows.Forms.RadioButton()
        Me.TextBoxBottomR = New System.Windows.Forms.TextBox()
        Me.TextBoxRightB = New System.Windows.Forms.TextBox()
        Me.TextBoxTopR = New System.Windows.Forms.TextBox()
        Me.TextBoxRightT = New System.Windows.Forms.TextBox()
        Me.TextBoxTopL = New System.Windows.Forms.TextBox()
        Me.TextBoxBottomL = New System.Windows.Forms.TextBox()
        Me.TextBoxLeftB = New System.Windows.Forms.TextBox()
        Me.TextBoxLeftT = New System.Windows.Forms.TextBox()
        Me.RadioTopRight = New System.Windows.Forms.RadioButton()
        Me.RadioTopLeft = New System.Windows.Forms.RadioButton()
        Me.RadioBottomLeft = New System.Windows.Forms.RadioButton()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.Format = New System.Windows.Forms.TabPage()
        Me.GroupHeaderPosition = New System.Windows.Forms.GroupBox()
        Me.RadioHeaderBottom = New System.Windows.Forms.RadioButton()
        Me.RadioHeaderTop = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cboLineWidth = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.TextBoxTextHeight = New System.Windows.Forms.TextBox()
        Me.cboFont = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Spalten = New System.Windows.Forms.TabPage()
        Me.CheckBoxSortDirection = New System.Windows.Forms.CheckBox()
        Me.CboColMode = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TxtDecimalsLimits = New System.Windows.Forms.TextBox()
        Me.TextBoxColumn5 = New System.Windows.Forms.TextBox()
        Me.TextBoxColumn4 = New System.Windows.Forms.TextBox()
        Me.TextBoxColumn3 = New System.Windows.Forms.TextBox()
        Me.TextBoxColumn2 = New System.Windows.Forms.TextBox()
        Me.TextBoxColumn1 = New System.Windows.Forms.TextBox()
        Me.LblCol5 = New System.Windows.Forms.Label()
        Me.LblCol4 = New System.Windows.Forms.Label()
        Me.LblCol3 = New System.Windows.Forms.Label()
        Me.LblCol2 = New System.Windows.Forms.Label()
        Me.LblCol1 = New System.Windows.Forms.Label()
        Me.LblWidth = New System.Windows.Forms.Label()
        Me.LblAlign = New System.Windows.Forms.Label()
        Me.CboAlign1 = New System.Windows.Forms.ComboBox()
        Me.CboAlign2 = New System.Windows.Forms.ComboBox()
        Me.CboAlign3 = New System.Windows.Forms.ComboBox()
        Me.CboAlign4 = New System.Windows.Forms.ComboBox()
        Me.CboAlign5 = New System.Windows.Forms.ComboBox()
        Me.ChkUseSEDispValue = New System.Windows.Forms.CheckBox()
        Me.CboDecimalsValue = New System.Windows.Forms.ComboBox()
        Me.CboDecimalsTol = New System.Windows.Forms.ComboBox()
        Me.CboDecimalsUpper = New System.Windows.Forms.ComboBox()
        Me.lblDecimals = New System.Windows.Forms.Label()
        Me.TxtDecimalsLower = New System.Windows.Forms.TextBox()
        Me.ButtonAbort = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.MenuItem4 = New UltimateMenus.KunalMenuItem()
        Me.MenuItem5 = New UltimateMenus.KunalMenuItem()
        Me.MenuItem6 = New UltimateMenus.KunalMenuItem()
        Me.MenuItem7 = New UltimateMenus.KunalMenuItem()
        Me.MenuItem3 = New UltimateMenus.KunalMenuItem()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.TBBAllDims = New System.Windows.Forms.ToolBarButton()
        Me.TBBTolDims = New System.Windows.Forms.ToolBarButton()
        Me.TBBLimitDims = New System.Windows.Forms.ToolBarButton()
        Me.TBBsep1 = New System.Windows.Forms.ToolBarButton()
        Me.TBBDelete = New System.Windows.Forms.ToolBarButton()
        Me.TBBRefresh = New System.Windows.Forms.ToolBarButton()
        Me.TBBSaveBackground = New System.Windows.Forms.ToolBarButton()
        Me.TBBSaveUser = New System.Windows.Forms.ToolBarButton()
        Me.ImagesToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.WindowFloat = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImagesPin = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Einfügepunkt.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Format.SuspendLayout()
        Me.GroupHeaderPosition.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Spalten.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(103, 106)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 75)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.LblSheetInfo)
        Me.Panel1.Location = New System.Drawing.Point(184, 167)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(203, 98)
        Me.Panel1.TabIndex = 12
        '
        'LblSheetInfo
        '
        Me.LblSheetInfo.Location = New System.Drawing.Point(4, 1)
        Me.LblSheetInfo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblSheetInfo.Name = "LblSheetInfo"
        Me.LblSheetInfo.Size = New System.Drawing.Size(192, 97)
        Me.LblSheetInfo.TabIndex = 0
        Me.LblSheetInfo.Text = "Label1"
        Me.LblSheetInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Einfügepunkt)
        Me.TabControl1.Controls.Add(Me.Format)
        Me.TabControl1.Controls.Add(Me.Spalten)
        Me.TabControl1.Location = New System.Drawing.Point(3, 102)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(604, 425)
        Me.TabControl1.TabIndex = 8
        Me.TabControl1.TabStop = False
        '
        'Einfügepunkt
        '
        Me.Einfügepunkt.BackColor = System.Drawing.SystemColors.Control
        Me.Einfügepunkt.Controls.Add(Me.CheckBoxAutoDock)
        Me.Einfügepunkt.Controls.Add(Me.RadioBottomRight)
        Me.Einfügepunkt.Controls.Add(Me.TextBoxBottomR)
        Me.Einfügepunkt.Controls.Add(Me.TextBoxRightB)
        Me.Einfügepunkt.Controls.Add(Me.Panel1)
        Me.Einfügepunkt.Controls.Add(Me.PictureBox1)
        Me.Einfügepunkt.Controls.Add(Me.TextBoxTopR)
        Me.Einfügepunkt.Controls.Add(Me.TextBoxRightT)
        Me.Einfügepunkt.Controls.Add(Me.TextBoxTopL)
        Me.Einfügepunkt.Controls.Add(Me.TextBoxBottomL)
        Me.Einfügepunkt.Controls.Add(Me.TextBoxLeftB)
        Me.Einfügepunkt.Controls.Add(Me.TextBoxLeftT)
        Me.Einfügepunkt.Controls.Add(Me.RadioTopRight)
        Me.Einfügepunkt.Controls.Add(Me.RadioTopLeft)
        Me.Einfügepunkt.Controls.Add(Me.RadioBottomLeft)
        Me.Einfügepunkt.Controls.Add(Me.PictureBox3)
        Me.Einfügepunkt.Controls.Add(Me.PictureBox2)
        Me.Einfügepunkt.Controls.Add(Me.PictureBox10)
        Me.Einfügepunkt.Location = New System.Drawing.Point(4, 25)
        Me.Einfügepunkt.Margin = New System.Windows.Forms.Padding(4)
        Me.Einfügepunkt.Name = "Einfügepunkt"
        Me.Einfügepunkt.Size = New System.Drawing.Size(596, 396)
        Me.Einfügepunkt.TabIndex = 0
        Me.Einfügepunkt.Text = "P"
        '
        'CheckBoxAutoDock
        '
        Me.CheckBoxAutoDock.AutoSize = True
        Me.CheckBoxAutoDock.Location = New System.Drawing.Point(18, 12)
        Me.CheckBoxAutoDock.Name = "CheckBoxAutoDock"
        Me.CheckBoxAutoDock.Size = New System.Drawing.Size(91, 21)
        Me.CheckBoxAutoDock.TabIndex = 21
        Me.CheckBoxAutoDock.Text = "AutoDock"
        Me.CheckBoxAutoDock.UseVisualStyleBackColor = True
        '
        'RadioBottomRight
        '
        Me.RadioBottomRight.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioBottomRight.Location = New System.Drawing.Point(404, 371)
        Me.RadioBottomRight.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioBottomRight.Name = "RadioBottomRight"
        Me.RadioBottomRight.Size = New System.Drawing.Size(139, 20)
        Me.RadioBottomRight.TabIndex = 0
        Me.RadioBottomRight.Text = "RadioButton4"
        '
        'TextBoxBottomR
        '
        Me.TextBoxBottomR.Location = New System.Drawing.Point(303, 337)
        Me.TextBoxBottomR.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxBottomR.Name = "TextBoxBottomR"
        Me.TextBoxBottomR.Size = New System.Drawing.Size(84, 22)
        Me.TextBoxBottomR.TabIndex = 8
        Me.TextBoxBottomR.Text = "BottomR"
        '
        'TextBoxRightB
        '
        Me.TextBoxRightB.Location = New System.Drawing.Point(425, 219)
        Me.TextBoxRightB.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxRightB.Name = "TextBoxRightB"
        Me.TextBoxRightB.Size = New System.Drawing.Size(84, 22)
        Me.TextBoxRightB.TabIndex = 7
        Me.TextBoxRightB.Text = "RightB"
        '
        'TextBoxTopR
        '
        Me.TextBoxTopR.Location = New System.Drawing.Point(303, 76)
        Me.TextBoxTopR.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxTopR.Name = "TextBoxTopR"
        Me.TextBoxTopR.Size = New System.Drawing.Size(84, 22)
        Me.TextBoxTopR.TabIndex = 5
        Me.TextBoxTopR.Text = "TopR"
        '
        'TextBoxRightT
        '
        Me.TextBoxRightT.Location = New System.Drawing.Point(425, 189)
        Me.TextBoxRightT.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxRightT.Name = "TextBoxRightT"
        Me.TextBoxRightT.Size = New System.Drawing.Size(84, 22)
        Me.TextBoxRightT.TabIndex = 6
        Me.TextBoxRightT.Text = "RightT"
        '
        'TextBoxTopL
        '
        Me.TextBoxTopL.Location = New System.Drawing.Point(191, 76)
        Me.TextBoxTopL.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxTopL.Name = "TextBoxTopL"
        Me.TextBoxTopL.Size = New System.Drawing.Size(84, 22)
        Me.TextBoxTopL.TabIndex = 4
        Me.TextBoxTopL.Text = "TopL"
        '
        'TextBoxBottomL
        '
        Me.TextBoxBottomL.Location = New System.Drawing.Point(191, 337)
        Me.TextBoxBottomL.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxBottomL.Name = "TextBoxBottomL"
        Me.TextBoxBottomL.Size = New System.Drawing.Size(84, 22)
        Me.TextBoxBottomL.TabIndex = 1
        Me.TextBoxBottomL.Text = "BottomL"
        '
        'TextBoxLeftB
        '
        Me.TextBoxLeftB.Location = New System.Drawing.Point(63, 219)
        Me.TextBoxLeftB.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxLeftB.Name = "TextBoxLeftB"
        Me.TextBoxLeftB.Size = New System.Drawing.Size(84, 22)
        Me.TextBoxLeftB.TabIndex = 2
        Me.TextBoxLeftB.Text = "LeftB"
        '
        'TextBoxLeftT
        '
        Me.TextBoxLeftT.Location = New System.Drawing.Point(63, 189)
        Me.TextBoxLeftT.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxLeftT.Name = "TextBoxLeftT"
        Me.TextBoxLeftT.Size = New System.Drawing.Size(84, 22)
        Me.TextBoxLeftT.TabIndex = 3
        Me.TextBoxLeftT.Text = "LeftT"
        '
        'RadioTopRight
        '
        Me.RadioTopRight.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioTopRight.Location = New System.Drawing.Point(404, 49)
        Me.RadioTopRight.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioTopRight.Name = "RadioTopRight"
        Me.RadioTopRight.Size = New System.Drawing.Size(139, 20)
        Me.RadioTopRight.TabIndex = 0
        Me.RadioTopRight.Text = "RadioButton3"
        '
        'RadioTopLeft
        '
        Me.RadioTopLeft.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioTopLeft.Location = New System.Drawing.Point(59, 52)
        Me.RadioTopLeft.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioTopLeft.Name = "RadioTopLeft"
        Me.RadioTopLeft.Size = New System.Drawing.Size(139, 20)
        Me.RadioTopLeft.TabIndex = 0
        Me.RadioTopLeft.Text = "RadioButton2"
        '
        'RadioBottomLeft
        '
        Me.RadioBottomLeft.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioBottomLeft.Location = New System.Drawing.Point(59, 371)
        Me.RadioBottomLeft.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioBottomLeft.Name = "RadioBottomLeft"
        Me.RadioBottomLeft.Size = New System.Drawing.Size(139, 20)
        Me.RadioBottomLeft.TabIndex = 0
        Me.RadioBottomLeft.Text = "RadioButton1"
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(368, 106)
        Me.PictureBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(100, 75)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 2
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(103, 249)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(100, 75)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'PictureBox10
        '
        Me.PictureBox10.Image = CType(resources.GetObject("PictureBox10.Image"), System.Drawing.Image)
        Me.PictureBox10.Location = New System.Drawing.Point(368, 249)
        Me.PictureBox10.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(100, 75)
        Me.PictureBox10.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox10.TabIndex = 16
        Me.PictureBox10.TabStop = False
        '
        'Format
        '
        Me.Format.BackColor = System.Drawing.SystemColors.Control
        Me.Format.Controls.Add(Me.GroupHeaderPosition)
        Me.Format.Controls.Add(Me.GroupBox1)
        Me.Format.Controls.Add(Me.TextBoxTextHeight)
        Me.Format.Controls.Add(Me.cboFont)
        Me.Format.Controls.Add(Me.Label3)
        Me.Format.Controls.Add(Me.Label2)
        Me.Format.Location = New System.Drawing.Point(4, 25)
        Me.Format.Margin = New System.Windows.Forms.Padding(4)
        Me.Format.Name = "Format"
        Me.Format.Size = New System.Drawing.Size(596, 396)
        Me.Format.TabIndex = 1
        Me.Format.Text = "F"
        Me.Format.Visible = False
        '
        'GroupHeaderPosition
        '
        Me.GroupHeaderPosition.Controls.Add(Me.RadioHeaderBottom)
        Me.GroupHeaderPosition.Controls.Add(Me.RadioHeaderTop)
        Me.GroupHeaderPosition.Location = New System.Drawing.Point(9, 317)
        Me.GroupHeaderPosition.Name = "GroupHeaderPosition"
        Me.GroupHeaderPosition.Size = New System.Drawing.Size(532, 57)
        Me.GroupHeaderPosition.TabIndex = 21
        Me.GroupHeaderPosition.TabStop = False
        Me.GroupHeaderPosition.Text = "Header position"
        '
        'RadioHeaderBottom
        '
        Me.RadioHeaderBottom.AutoSize = True
        Me.RadioHeaderBottom.Location = New System.Drawing.Point(285, 24)
        Me.RadioHeaderBottom.Name = "RadioHeaderBottom"
        Me.RadioHeaderBottom.Size = New System.Drawing.Size(110, 21)
        Me.RadioHeaderBottom.TabIndex = 1
        Me.RadioHeaderBottom.TabStop = True
        Me.RadioHeaderBottom.Text = "RadioBottom"
        Me.RadioHeaderBottom.UseVisualStyleBackColor = True
        '
        'RadioHeaderTop
        '
        Me.RadioHeaderTop.AutoSize = True
        Me.RadioHeaderTop.Location = New System.Drawing.Point(6, 24)
        Me.RadioHeaderTop.Name = "RadioHeaderTop"
        Me.RadioHeaderTop.Size = New System.Drawing.Size(91, 21)
        Me.RadioHeaderTop.TabIndex = 0
        Me.RadioHeaderTop.TabStop = True
        Me.RadioHeaderTop.Text = "RadioTop"
        Me.RadioHeaderTop.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cboLineWidth)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.PictureBox5)
        Me.GroupBox1.Controls.Add(Me.PictureBox4)
        Me.GroupBox1.Controls.Add(Me.PictureBox8)
        Me.GroupBox1.Controls.Add(Me.PictureBox6)
        Me.GroupBox1.Controls.Add(Me.PictureBox7)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(9, 68)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(532, 242)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'cboLineWidth
        '
        Me.cboLineWidth.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cboLineWidth.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboLineWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLineWidth.Location = New System.Drawing.Point(157, 200)
        Me.cboLineWidth.Margin = New System.Windows.Forms.Padding(4)
        Me.cboLineWidth.MaxDropDownItems = 20
        Me.cboLineWidth.Name = "cboLineWidth"
        Me.cboLineWidth.Size = New System.Drawing.Size(137, 24)
        Me.cboLineWidth.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Location = New System.Drawing.Point(10, 204)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(139, 20)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Label6"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(20, 21)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(387, 20)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Label5"
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(13, 49)
        Me.PictureBox5.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(501, 136)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox5.TabIndex = 2
        Me.PictureBox5.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(5, 49)
        Me.PictureBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(509, 136)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox4.TabIndex = 1
        Me.PictureBox4.TabStop = False
        '
        'PictureBox8
        '
        Me.PictureBox8.Image = CType(resources.GetObject("PictureBox8.Image"), System.Drawing.Image)
        Me.PictureBox8.Location = New System.Drawing.Point(13, 49)
        Me.PictureBox8.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(501, 136)
        Me.PictureBox8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox8.TabIndex = 5
        Me.PictureBox8.TabStop = False
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), System.Drawing.Image)
        Me.PictureBox6.Location = New System.Drawing.Point(13, 49)
        Me.PictureBox6.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(501, 136)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox6.TabIndex = 3
        Me.PictureBox6.TabStop = False
        '
        'PictureBox7
        '
        Me.PictureBox7.Image = CType(resources.GetObject("PictureBox7.Image"), System.Drawing.Image)
        Me.PictureBox7.Location = New System.Drawing.Point(13, 49)
        Me.PictureBox7.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(501, 136)
        Me.PictureBox7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox7.TabIndex = 4
        Me.PictureBox7.TabStop = False
        '
        'TextBoxTextHeight
        '
        Me.TextBoxTextHeight.Location = New System.Drawing.Point(165, 40)
        Me.TextBoxTextHeight.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxTextHeight.Name = "TextBoxTextHeight"
        Me.TextBoxTextHeight.Size = New System.Drawing.Size(137, 22)
        Me.TextBoxTextHeight.TabIndex = 4
        Me.TextBoxTextHeight.Text = "TextHeight"
        '
        'cboFont
        '
        Me.cboFont.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cboFont.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboFont.Location = New System.Drawing.Point(165, 8)
        Me.cboFont.Margin = New System.Windows.Forms.Padding(4)
        Me.cboFont.MaxDropDownItems = 23
        Me.cboFont.Name = "cboFont"
        Me.cboFont.Size = New System.Drawing.Size(239, 24)
        Me.cboFont.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(11, 41)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(139, 20)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Label3"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(17, 12)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(133, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Label2"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Spalten
        '
        Me.Spalten.BackColor = System.Drawing.SystemColors.Control
        Me.Spalten.Controls.Add(Me.CheckBoxSortDirection)
        Me.Spalten.Controls.Add(Me.CboColMode)
        Me.Spalten.Controls.Add(Me.TableLayoutPanel1)
        Me.Spalten.Location = New System.Drawing.Point(4, 25)
        Me.Spalten.Margin = New System.Windows.Forms.Padding(4)
        Me.Spalten.Name = "Spalten"
        Me.Spalten.Size = New System.Drawing.Size(596, 396)
        Me.Spalten.TabIndex = 2
        Me.Spalten.Text = "S"
        Me.Spalten.Visible = False
        '
        'CheckBoxSortDirection
        '
        Me.CheckBoxSortDirection.AutoSize = True
        Me.CheckBoxSortDirection.Checked = True
        Me.CheckBoxSortDirection.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSortDirection.Location = New System.Drawing.Point(14, 351)
        Me.CheckBoxSortDirection.Name = "CheckBoxSortDirection"
        Me.CheckBoxSortDirection.Size = New System.Drawing.Size(133, 21)
        Me.CheckBoxSortDirection.TabIndex = 15
        Me.CheckBoxSortDirection.Text = "Sort ascending?"
        Me.CheckBoxSortDirection.UseVisualStyleBackColor = True
        '
        'CboColMode
        '
        Me.CboColMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboColMode.FormattingEnabled = True
        Me.CboColMode.Location = New System.Drawing.Point(8, 23)
        Me.CboColMode.Margin = New System.Windows.Forms.Padding(4)
        Me.CboColMode.Name = "CboColMode"
        Me.CboColMode.Size = New System.Drawing.Size(245, 24)
        Me.CboColMode.TabIndex = 14
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 54.35897!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.64103!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 141.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 156.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 113.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TxtDecimalsLimits, 3, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxColumn5, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxColumn4, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxColumn3, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxColumn2, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxColumn1, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.LblCol5, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.LblCol4, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.LblCol3, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.LblCol2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.LblCol1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.LblWidth, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LblAlign, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.CboAlign1, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CboAlign2, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.CboAlign3, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.CboAlign4, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.CboAlign5, 2, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.ChkUseSEDispValue, 2, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.CboDecimalsValue, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CboDecimalsTol, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.CboDecimalsUpper, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblDecimals, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TxtDecimalsLower, 3, 4)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 76)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(7, 6, 7, 6)
        Me.TableLayoutPanel1.RowCount = 7
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(596, 269)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'TxtDecimalsLimits
        '
        Me.TxtDecimalsLimits.Enabled = False
        Me.TxtDecimalsLimits.Location = New System.Drawing.Point(436, 195)
        Me.TxtDecimalsLimits.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtDecimalsLimits.Name = "TxtDecimalsLimits"
        Me.TxtDecimalsLimits.Size = New System.Drawing.Size(132, 22)
        Me.TxtDecimalsLimits.TabIndex = 21
        '
        'TextBoxColumn5
        '
        Me.TextBoxColumn5.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxColumn5.Location = New System.Drawing.Point(165, 198)
        Me.TextBoxColumn5.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxColumn5.Name = "TextBoxColumn5"
        Me.TextBoxColumn5.Size = New System.Drawing.Size(122, 22)
        Me.TextBoxColumn5.TabIndex = 5
        Me.TextBoxColumn5.Text = "Col 5"
        Me.TextBoxColumn5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBoxColumn4
        '
        Me.TextBoxColumn4.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxColumn4.Location = New System.Drawing.Point(165, 161)
        Me.TextBoxColumn4.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxColumn4.Name = "TextBoxColumn4"
        Me.TextBoxColumn4.Size = New System.Drawing.Size(122, 22)
        Me.TextBoxColumn4.TabIndex = 4
        Me.TextBoxColumn4.Text = "Col 4"
        Me.TextBoxColumn4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBoxColumn3
        '
        Me.TextBoxColumn3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxColumn3.Location = New System.Drawing.Point(165, 124)
        Me.TextBoxColumn3.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxColumn3.Name = "TextBoxColumn3"
        Me.TextBoxColumn3.Size = New System.Drawing.Size(122, 22)
        Me.TextBoxColumn3.TabIndex = 3
        Me.TextBoxColumn3.Text = "Col 3"
        Me.TextBoxColumn3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBoxColumn2
        '
        Me.TextBoxColumn2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxColumn2.Location = New System.Drawing.Point(165, 87)
        Me.TextBoxColumn2.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxColumn2.Name = "TextBoxColumn2"
        Me.TextBoxColumn2.Size = New System.Drawing.Size(122, 22)
        Me.TextBoxColumn2.TabIndex = 2
        Me.TextBoxColumn2.Text = "Col 2"
        Me.TextBoxColumn2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBoxColumn1
        '
        Me.TextBoxColumn1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxColumn1.Location = New System.Drawing.Point(165, 50)
        Me.TextBoxColumn1.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBoxColumn1.Name = "TextBoxColumn1"
        Me.TextBoxColumn1.Size = New System.Drawing.Size(122, 22)
        Me.TextBoxColumn1.TabIndex = 1
        Me.TextBoxColumn1.Text = "Col 1"
        Me.TextBoxColumn1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LblCol5
        '
        Me.LblCol5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblCol5.AutoSize = True
        Me.LblCol5.Location = New System.Drawing.Point(11, 191)
        Me.LblCol5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblCol5.Name = "LblCol5"
        Me.LblCol5.Size = New System.Drawing.Size(146, 37)
        Me.LblCol5.TabIndex = 16
        Me.LblCol5.Text = "LblColLimits"
        Me.LblCol5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblCol4
        '
        Me.LblCol4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblCol4.AutoSize = True
        Me.LblCol4.Location = New System.Drawing.Point(11, 154)
        Me.LblCol4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblCol4.Name = "LblCol4"
        Me.LblCol4.Size = New System.Drawing.Size(146, 37)
        Me.LblCol4.TabIndex = 17
        Me.LblCol4.Text = "LblColLower"
        Me.LblCol4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblCol3
        '
        Me.LblCol3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblCol3.AutoSize = True
        Me.LblCol3.Location = New System.Drawing.Point(11, 117)
        Me.LblCol3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblCol3.Name = "LblCol3"
        Me.LblCol3.Size = New System.Drawing.Size(146, 37)
        Me.LblCol3.TabIndex = 15
        Me.LblCol3.Text = "LblColUpper"
        Me.LblCol3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblCol2
        '
        Me.LblCol2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblCol2.AutoSize = True
        Me.LblCol2.Location = New System.Drawing.Point(11, 80)
        Me.LblCol2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblCol2.Name = "LblCol2"
        Me.LblCol2.Size = New System.Drawing.Size(146, 37)
        Me.LblCol2.TabIndex = 14
        Me.LblCol2.Text = "LblColTol"
        Me.LblCol2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblCol1
        '
        Me.LblCol1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblCol1.AutoSize = True
        Me.LblCol1.Location = New System.Drawing.Point(11, 43)
        Me.LblCol1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblCol1.Name = "LblCol1"
        Me.LblCol1.Size = New System.Drawing.Size(146, 37)
        Me.LblCol1.TabIndex = 13
        Me.LblCol1.Text = "LblColValue"
        Me.LblCol1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblWidth
        '
        Me.LblWidth.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblWidth.AutoSize = True
        Me.LblWidth.Location = New System.Drawing.Point(165, 6)
        Me.LblWidth.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblWidth.Name = "LblWidth"
        Me.LblWidth.Size = New System.Drawing.Size(122, 37)
        Me.LblWidth.TabIndex = 13
        Me.LblWidth.Text = "W"
        Me.LblWidth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblAlign
        '
        Me.LblAlign.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblAlign.AutoSize = True
        Me.LblAlign.Location = New System.Drawing.Point(295, 6)
        Me.LblAlign.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblAlign.Name = "LblAlign"
        Me.LblAlign.Size = New System.Drawing.Size(133, 37)
        Me.LblAlign.TabIndex = 13
        Me.LblAlign.Text = "Ali"
        Me.LblAlign.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CboAlign1
        '
        Me.CboAlign1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAlign1.FormattingEnabled = True
        Me.CboAlign1.Location = New System.Drawing.Point(295, 47)
        Me.CboAlign1.Margin = New System.Windows.Forms.Padding(4)
        Me.CboAlign1.Name = "CboAlign1"
        Me.CboAlign1.Size = New System.Drawing.Size(128, 24)
        Me.CboAlign1.TabIndex = 18
        Me.CboAlign1.TabStop = False
        '
        'CboAlign2
        '
        Me.CboAlign2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAlign2.FormattingEnabled = True
        Me.CboAlign2.Location = New System.Drawing.Point(295, 84)
        Me.CboAlign2.Margin = New System.Windows.Forms.Padding(4)
        Me.CboAlign2.Name = "CboAlign2"
        Me.CboAlign2.Size = New System.Drawing.Size(128, 24)
        Me.CboAlign2.TabIndex = 18
        Me.CboAlign2.TabStop = False
        '
        'CboAlign3
        '
        Me.CboAlign3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAlign3.FormattingEnabled = True
        Me.CboAlign3.Location = New System.Drawing.Point(295, 121)
        Me.CboAlign3.Margin = New System.Windows.Forms.Padding(4)
        Me.CboAlign3.Name = "CboAlign3"
        Me.CboAlign3.Size = New System.Drawing.Size(128, 24)
        Me.CboAlign3.TabIndex = 18
        Me.CboAlign3.TabStop = False
        '
        'CboAlign4
        '
        Me.CboAlign4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAlign4.FormattingEnabled = True
        Me.CboAlign4.Location = New System.Drawing.Point(295, 158)
        Me.CboAlign4.Margin = New System.Windows.Forms.Padding(4)
        Me.CboAlign4.Name = "CboAlign4"
        Me.CboAlign4.Size = New System.Drawing.Size(128, 24)
        Me.CboAlign4.TabIndex = 18
        Me.CboAlign4.TabStop = False
        '
        'CboAlign5
        '
        Me.CboAlign5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboAlign5.FormattingEnabled = True
        Me.CboAlign5.Location = New System.Drawing.Point(295, 195)
        Me.CboAlign5.Margin = New System.Windows.Forms.Padding(4)
        Me.CboAlign5.Name = "CboAlign5"
        Me.CboAlign5.Size = New System.Drawing.Size(128, 24)
        Me.CboAlign5.TabIndex = 18
        Me.CboAlign5.TabStop = False
        '
        'ChkUseSEDispValue
        '
        Me.ChkUseSEDispValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChkUseSEDispValue.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.ChkUseSEDispValue, 2)
        Me.ChkUseSEDispValue.Location = New System.Drawing.Point(455, 232)
        Me.ChkUseSEDispValue.Margin = New System.Windows.Forms.Padding(4)
        Me.ChkUseSEDispValue.Name = "ChkUseSEDispValue"
        Me.TableLayoutPanel1.SetRowSpan(Me.ChkUseSEDispValue, 2)
        Me.ChkUseSEDispValue.Size = New System.Drawing.Size(130, 21)
        Me.ChkUseSEDispValue.TabIndex = 8
        Me.ChkUseSEDispValue.Text = "SEDisplayValue"
        Me.ChkUseSEDispValue.UseVisualStyleBackColor = True
        '
        'CboDecimalsValue
        '
        Me.CboDecimalsValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboDecimalsValue.FormattingEnabled = True
        Me.CboDecimalsValue.Location = New System.Drawing.Point(436, 47)
        Me.CboDecimalsValue.Margin = New System.Windows.Forms.Padding(4)
        Me.CboDecimalsValue.Name = "CboDecimalsValue"
        Me.CboDecimalsValue.Size = New System.Drawing.Size(128, 24)
        Me.CboDecimalsValue.TabIndex = 18
        Me.CboDecimalsValue.TabStop = False
        '
        'CboDecimalsTol
        '
        Me.CboDecimalsTol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboDecimalsTol.FormattingEnabled = True
        Me.CboDecimalsTol.Location = New System.Drawing.Point(436, 84)
        Me.CboDecimalsTol.Margin = New System.Windows.Forms.Padding(4)
        Me.CboDecimalsTol.Name = "CboDecimalsTol"
        Me.CboDecimalsTol.Size = New System.Drawing.Size(128, 24)
        Me.CboDecimalsTol.TabIndex = 18
        Me.CboDecimalsTol.TabStop = False
        '
        'CboDecimalsUpper
        '
        Me.CboDecimalsUpper.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboDecimalsUpper.FormattingEnabled = True
        Me.CboDecimalsUpper.Location = New System.Drawing.Point(436, 121)
        Me.CboDecimalsUpper.Margin = New System.Windows.Forms.Padding(4)
        Me.CboDecimalsUpper.Name = "CboDecimalsUpper"
        Me.CboDecimalsUpper.Size = New System.Drawing.Size(128, 24)
        Me.CboDecimalsUpper.TabIndex = 18
        Me.CboDecimalsUpper.TabStop = False
        '
        'lblDecimals
        '
        Me.lblDecimals.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDecimals.AutoSize = True
        Me.lblDecimals.Location = New System.Drawing.Point(436, 6)
        Me.lblDecimals.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDecimals.Name = "lblDecimals"
        Me.lblDecimals.Size = New System.Drawing.Size(149, 37)
        Me.lblDecimals.TabIndex = 13
        Me.lblDecimals.Text = "Decim"
        Me.lblDecimals.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtDecimalsLower
        '
        Me.TxtDecimalsLower.Enabled = False
        Me.TxtDecimalsLower.Location = New System.Drawing.Point(436, 158)
        Me.TxtDecimalsLower.Margin = New System.Windows.Forms.Padding(4)
        Me.TxtDecimalsLower.Name = "TxtDecimalsLower"
        Me.TxtDecimalsLower.Size = New System.Drawing.Size(132, 22)
        Me.TxtDecimalsLower.TabIndex = 19
        '
        'ButtonAbort
        '
        Me.ButtonAbort.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonAbort.Location = New System.Drawing.Point(507, 535)
        Me.ButtonAbort.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonAbort.Name = "ButtonAbort"
        Me.ButtonAbort.Size = New System.Drawing.Size(100, 28)
        Me.ButtonAbort.TabIndex = 10
        Me.ButtonAbort.TabStop = False
        Me.ButtonAbort.Text = "BtnAbort"
        '
        'ButtonOK
        '
        Me.ButtonOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ButtonOK.Location = New System.Drawing.Point(399, 535)
        Me.ButtonOK.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(100, 28)
        Me.ButtonOK.TabIndex = 9
        Me.ButtonOK.TabStop = False
        Me.ButtonOK.Text = "BtnOK"
        '
        'MenuItem4
        '
        Me.MenuItem4.CheckedImageIndex = 0
        Me.MenuItem4.CheckedMenuItemBackColor = System.Drawing.SystemColors.Control
        Me.MenuItem4.CheckedMenuItemBorderColor = System.Drawing.SystemColors.Control
        Me.MenuItem4.CheckedMenuItemDisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(194, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MenuItem4.CheckedMenuItemIconShadowColor = System.Drawing.Color.Gray
        Me.MenuItem4.CheckedMenuItemStyle = UltimateMenus.KunalMenuItem.CheckedMenuStyles.CheckedAndImageView
        Me.MenuItem4.CheckedMenuItemTickMarkColor = System.Drawing.SystemColors.Control
        Me.MenuItem4.FillMenuBarItem = False
        Me.MenuItem4.HighLightForeColor = System.Drawing.SystemColors.HighlightText
        Me.MenuItem4.HighLightScheme = UltimateMenus.KunalMenuItem.HighLightColorDrawStyle.UseDefaultColorScheme
        Me.MenuItem4.HiliteGradientColor1 = System.Drawing.Color.WhiteSmoke
        Me.MenuItem4.HiliteGradientColor2 = System.Drawing.Color.CornflowerBlue
        Me.MenuItem4.HiLiteGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.MenuItem4.IconShadowColor = System.Drawing.Color.Gray
        Me.MenuItem4.ImageIndex = 0
        Me.MenuItem4.Index = 1
        Me.MenuItem4.MakeCheckedMenuItemIconTransparent = False
        Me.MenuItem4.MakeTransparentIcon = False
        Me.MenuItem4.MenuBarItemBorderColor = System.Drawing.Color.Black
        Me.MenuItem4.MenuBarItemFillColor = System.Drawing.SystemColors.Menu
        Me.MenuItem4.MenuBarItemFillingStyle = UltimateMenus.KunalMenuItem.MenuBarFillStyles.UseDefaultColorScheme
        Me.MenuItem4.MenuBarItemGradientColor1 = System.Drawing.SystemColors.Menu
        Me.MenuItem4.MenuBarItemGradientColor2 = System.Drawing.SystemColors.Menu
        Me.MenuItem4.MenuBarItemGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.MenuItem4.OwnerDraw = True
        Me.MenuItem4.PreDefinedHiLiteColors = UltimateMenus.KunalMenuItem.PreDefinedHighLightColors.PredefinedMSOColorScheme
        Me.MenuItem4.PreDefinedHiLiteGradientColors = UltimateMenus.KunalMenuItem.PreDefinedGrHighLightColors.OrangeColors
        Me.MenuItem4.PreDefinedSideBarGradientColour = UltimateMenus.KunalMenuItem.PreDefinedSideBarGradientColors.OrangeColors2
        Me.MenuItem4.ShowBorderAroundMenuBar = False
        Me.MenuItem4.ShowHiliteOverSideBar = False
        Me.MenuItem4.ShowShadowUnderMenuBar = True
        Me.MenuItem4.SideBarGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.MenuItem4.SideBarStyle = UltimateMenus.KunalMenuItem.SideBarDrawStyle.VS2005Style
        Me.MenuItem4.Text = "Passmaß / Grenzmaß"
        '
        'MenuItem5
        '
        Me.MenuItem5.CheckedImageIndex = 0
        Me.MenuItem5.CheckedMenuItemBackColor = System.Drawing.SystemColors.Control
        Me.MenuItem5.CheckedMenuItemBorderColor = System.Drawing.SystemColors.Control
        Me.MenuItem5.CheckedMenuItemDisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(194, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MenuItem5.CheckedMenuItemIconShadowColor = System.Drawing.Color.Gray
        Me.MenuItem5.CheckedMenuItemStyle = UltimateMenus.KunalMenuItem.CheckedMenuStyles.CheckedAndImageView
        Me.MenuItem5.CheckedMenuItemTickMarkColor = System.Drawing.SystemColors.Control
        Me.MenuItem5.FillMenuBarItem = False
        Me.MenuItem5.HighLightForeColor = System.Drawing.SystemColors.HighlightText
        Me.MenuItem5.HighLightScheme = UltimateMenus.KunalMenuItem.HighLightColorDrawStyle.UseDefaultColorScheme
        Me.MenuItem5.HiliteGradientColor1 = System.Drawing.Color.WhiteSmoke
        Me.MenuItem5.HiliteGradientColor2 = System.Drawing.Color.CornflowerBlue
        Me.MenuItem5.HiLiteGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.MenuItem5.IconShadowColor = System.Drawing.Color.Gray
        Me.MenuItem5.ImageIndex = 0
        Me.MenuItem5.Index = 2
        Me.MenuItem5.MakeCheckedMenuItemIconTransparent = False
        Me.MenuItem5.MakeTransparentIcon = False
        Me.MenuItem5.MenuBarItemBorderColor = System.Drawing.Color.Black
        Me.MenuItem5.MenuBarItemFillColor = System.Drawing.SystemColors.Menu
        Me.MenuItem5.MenuBarItemFillingStyle = UltimateMenus.KunalMenuItem.MenuBarFillStyles.UseDefaultColorScheme
        Me.MenuItem5.MenuBarItemGradientColor1 = System.Drawing.SystemColors.Menu
        Me.MenuItem5.MenuBarItemGradientColor2 = System.Drawing.SystemColors.Menu
        Me.MenuItem5.MenuBarItemGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.MenuItem5.OwnerDraw = True
        Me.MenuItem5.PreDefinedHiLiteColors = UltimateMenus.KunalMenuItem.PreDefinedHighLightColors.PredefinedMSOColorScheme
        Me.MenuItem5.PreDefinedHiLiteGradientColors = UltimateMenus.KunalMenuItem.PreDefinedGrHighLightColors.OrangeColors
        Me.MenuItem5.PreDefinedSideBarGradientColour = UltimateMenus.KunalMenuItem.PreDefinedSideBarGradientColors.OrangeColors2
        Me.MenuItem5.ShowBorderAroundMenuBar = False
        Me.MenuItem5.ShowHiliteOverSideBar = False
        Me.MenuItem5.ShowShadowUnderMenuBar = True
        Me.MenuItem5.SideBarGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.MenuItem5.SideBarStyle = UltimateMenus.KunalMenuItem.SideBarDrawStyle.VS2005Style
        Me.MenuItem5.Text = "Passmaß / Abmaß / Grenzmaß"
        '
        'MenuItem6
        '
        Me.MenuItem6.CheckedImageIndex = 0
        Me.MenuItem6.CheckedMenuItemBackColor = System.Drawing.SystemColors.Control
        Me.MenuItem6.CheckedMenuItemBorderColor = System.Drawing.SystemColors.Control
        Me.MenuItem6.CheckedMenuItemDisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(194, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MenuItem6.CheckedMenuItemIconShadowColor = System.Drawing.Color.Gray
        Me.MenuItem6.CheckedMenuItemStyle = UltimateMenus.KunalMenuItem.CheckedMenuStyles.CheckedAndImageView
        Me.MenuItem6.CheckedMenuItemTickMarkColor = System.Drawing.SystemColors.Control
        Me.MenuItem6.FillMenuBarItem = False
        Me.MenuItem6.HighLightForeColor = System.Drawing.SystemColors.HighlightText
        Me.MenuItem6.HighLightScheme = UltimateMenus.KunalMenuItem.HighLightColorDrawStyle.UseDefaultColorScheme
        Me.MenuItem6.HiliteGradientColor1 = System.Drawing.Color.WhiteSmoke
        Me.MenuItem6.HiliteGradientColor2 = System.Drawing.Color.CornflowerBlue
        Me.MenuItem6.HiLiteGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.MenuItem6.IconShadowColor = System.Drawing.Color.Gray
        Me.MenuItem6.ImageIndex = 0
        Me.MenuItem6.Index = 3
        Me.MenuItem6.MakeCheckedMenuItemIconTransparent = False
        Me.MenuItem6.MakeTransparentIcon = False
        Me.MenuItem6.MenuBarItemBorderColor = System.Drawing.Color.Black
        Me.MenuItem6.MenuBarItemFillColor = System.Drawing.SystemColors.Menu
        Me.MenuItem6.MenuBarItemFillingStyle = UltimateMenus.KunalMenuItem.MenuBarFillStyles.UseDefaultColorScheme
        Me.MenuItem6.MenuBarItemGradientColor1 = System.Drawing.SystemColors.Menu
        Me.MenuItem6.MenuBarItemGradientColor2 = System.Drawing.SystemColors.Menu
        Me.MenuItem6.MenuBarItemGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.MenuItem6.OwnerDraw = True
        Me.MenuItem6.PreDefinedHiLiteColors = UltimateMenus.KunalMenuItem.PreDefinedHighLightColors.PredefinedMSOColorScheme
        Me.MenuItem6.PreDefinedHiLiteGradientColors = UltimateMenus.KunalMenuItem.PreDefinedGrHighLightColors.OrangeColors
        Me.MenuItem6.PreDefinedSideBarGradientColour = UltimateMenus.KunalMenuItem.PreDefinedSideBarGradientColors.OrangeColors2
        Me.MenuItem6.ShowBorderAroundMenuBar = False
        Me.MenuItem6.ShowHiliteOverSideBar = False
        Me.MenuItem6.ShowShadowUnderMenuBar = True
        Me.MenuItem6.SideBarGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.MenuItem6.SideBarStyle = UltimateMenus.KunalMenuItem.SideBarDrawStyle.VS2005Style
        Me.MenuItem6.Text = "Passmaß / Abmaß / Höchstmaß / Mindestmaß"
        '
        'MenuItem7
        '
        Me.MenuItem7.CheckedImageIndex = 0
        Me.MenuItem7.CheckedMenuItemBackColor = System.Drawing.SystemColors.Control
        Me.MenuItem7.CheckedMenuItemBorderColor = System.Drawing.SystemColors.Control
        Me.MenuItem7.CheckedMenuItemDisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(194, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MenuItem7.CheckedMenuItemIconShadowColor = System.Drawing.Color.Gray
        Me.MenuItem7.CheckedMenuItemStyle = UltimateMenus.KunalMenuItem.CheckedMenuStyles.CheckedAndImageView
        Me.MenuItem7.CheckedMenuItemTickMarkColor = System.Drawing.SystemColors.Control
        Me.MenuItem7.FillMenuBarItem = False
        Me.MenuItem7.HighLightForeColor = System.Drawing.SystemColors.HighlightText
        Me.MenuItem7.HighLightScheme = UltimateMenus.KunalMenuItem.HighLightColorDrawStyle.UseDefaultColorScheme
        Me.MenuItem7.HiliteGradientColor1 = System.Drawing.Color.WhiteSmoke
        Me.MenuItem7.HiliteGradientColor2 = System.Drawing.Color.CornflowerBlue
        Me.MenuItem7.HiLiteGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.MenuItem7.IconShadowColor = System.Drawing.Color.Gray
        Me.MenuItem7.ImageIndex = 0
        Me.MenuItem7.Index = 4
        Me.MenuItem7.MakeCheckedMenuItemIconTransparent = False
        Me.MenuItem7.MakeTransparentIcon = False
        Me.MenuItem7.MenuBarItemBorderColor = System.Drawing.Color.Black
        Me.MenuItem7.MenuBarItemFillColor = System.Drawing.SystemColors.Menu
        Me.MenuItem7.MenuBarItemFillingStyle = UltimateMenus.KunalMenuItem.MenuBarFillStyles.UseDefaultColorScheme
        Me.MenuItem7.MenuBarItemGradientColor1 = System.Drawing.SystemColors.Menu
        Me.MenuItem7.MenuBarItemGradientColor2 = System.Drawing.SystemColors.Menu
        Me.MenuItem7.MenuBarItemGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.MenuItem7.OwnerDraw = True
        Me.MenuItem7.PreDefinedHiLiteColors = UltimateMenus.KunalMenuItem.PreDefinedHighLightColors.PredefinedMSOColorScheme
        Me.MenuItem7.PreDefinedHiLiteGradientColors = UltimateMenus.KunalMenuItem.PreDefinedGrHighLightColors.OrangeColors
        Me.MenuItem7.PreDefinedSideBarGradientColour = UltimateMenus.KunalMenuItem.PreDefinedSideBarGradientColors.OrangeColors2
        Me.MenuItem7.ShowBorderAroundMenuBar = False
        Me.MenuItem7.ShowHiliteOverSideBar = False
        Me.MenuItem7.ShowShadowUnderMenuBar = True
        Me.MenuItem7.SideBarGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.MenuItem7.SideBarStyle = UltimateMenus.KunalMenuItem.SideBarDrawStyle.VS2005Style
        Me.MenuItem7.Text = "Passmaß / Höchstmaß / Mindestmaß"
        '
        'MenuItem3
        '
        Me.MenuItem3.CheckedImageIndex = 0
        Me.MenuItem3.CheckedMenuItemBackColor = System.Drawing.SystemColors.Control
        Me.MenuItem3.CheckedMenuItemBorderColor = System.Drawing.SystemColors.Control
        Me.MenuItem3.CheckedMenuItemDisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(194, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MenuItem3.CheckedMenuItemIconShadowColor = System.Drawing.Color.Gray
        Me.MenuItem3.CheckedMenuItemStyle = UltimateMenus.KunalMenuItem.CheckedMenuStyles.CheckedAndImageView
        Me.MenuItem3.CheckedMenuItemTickMarkColor = System.Drawing.SystemColors.Control
        Me.MenuItem3.FillMenuBarItem = False
        Me.MenuItem3.HighLightForeColor = System.Drawing.SystemColors.HighlightText
        Me.MenuItem3.HighLightScheme = UltimateMenus.KunalMenuItem.HighLightColorDrawStyle.UseDefaultColorScheme
        Me.MenuItem3.HiliteGradientColor1 = System.Drawing.Color.WhiteSmoke
        Me.MenuItem3.HiliteGradientColor2 = System.Drawing.Color.CornflowerBlue
        Me.MenuItem3.HiLiteGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.MenuItem3.IconShadowColor = System.Drawing.Color.Gray
        Me.MenuItem3.ImageIndex = 0
        Me.MenuItem3.Index = 0
        Me.MenuItem3.MakeCheckedMenuItemIconTransparent = False
        Me.MenuItem3.MakeTransparentIcon = False
        Me.MenuItem3.MenuBarItemBorderColor = System.Drawing.Color.Black
        Me.MenuItem3.MenuBarItemFillColor = System.Drawing.SystemColors.Menu
        Me.MenuItem3.MenuBarItemFillingStyle = UltimateMenus.KunalMenuItem.MenuBarFillStyles.UseDefaultColorScheme
        Me.MenuItem3.MenuBarItemGradientColor1 = System.Drawing.SystemColors.Menu
        Me.MenuItem3.MenuBarItemGradientColor2 = System.Drawing.SystemColors.Menu
        Me.MenuItem3.MenuBarItemGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.MenuItem3.OwnerDraw = True
        Me.MenuItem3.PreDefinedHiLiteColors = UltimateMenus.KunalMenuItem.PreDefinedHighLightColors.PredefinedMSOColorScheme
        Me.MenuItem3.PreDefinedHiLiteGradientColors = UltimateMenus.KunalMenuItem.PreDefinedGrHighLightColors.OrangeColors
        Me.MenuItem3.PreDefinedSideBarGradientColour = UltimateMenus.KunalMenuItem.PreDefinedSideBarGradientColors.OrangeColors2
        Me.MenuItem3.ShowBorderAroundMenuBar = False
        Me.MenuItem3.ShowHiliteOverSideBar = False
        Me.MenuItem3.ShowShadowUnderMenuBar = True
        Me.MenuItem3.SideBarGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.MenuItem3.SideBarStyle = UltimateMenus.KunalMenuItem.SideBarDrawStyle.VS2005Style
        Me.MenuItem3.Text = "Passmaß / Abmaß"
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem3, Me.MenuItem4, Me.MenuItem5, Me.MenuItem6, Me.MenuItem7})
        '
        'ToolBar1
        '
        Me.ToolBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.TBBAllDims, Me.TBBTolDims, Me.TBBLimitDims, Me.TBBsep1, Me.TBBDelete, Me.TBBRefresh, Me.TBBSaveBackground, Me.TBBSaveUser})
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImagesToolbar
        Me.ToolBar1.Location = New System.Drawing.Point(0, 41)
        Me.ToolBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(617, 44)
        Me.ToolBar1.TabIndex = 7
        Me.ToolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'TBBAllDims
        '
        Me.TBBAllDims.ImageIndex = 1
        Me.TBBAllDims.Name = "TBBAllDims"
        Me.TBBAllDims.Pushed = True
        Me.TBBAllDims.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.TBBAllDims.Tag = "1"
        Me.TBBAllDims.ToolTipText = "Passung und Plus/Minus wählen"
        '
        'TBBTolDims
        '
        Me.TBBTolDims.ImageIndex = 2
        Me.TBBTolDims.Name = "TBBTolDims"
        Me.TBBTolDims.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.TBBTolDims.Tag = "2"
        Me.TBBTolDims.ToolTipText = "Nur Passungen wählen"
        '
        'TBBLimitDims
        '
        Me.TBBLimitDims.ImageIndex = 3
        Me.TBBLimitDims.Name = "TBBLimitDims"
        Me.TBBLimitDims.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.TBBLimitDims.Tag = "3"
        Me.TBBLimitDims.ToolTipText = "Nur Plus/Minus wählen"
        '
        'TBBsep1
        '
        Me.TBBsep1.Name = "TBBsep1"
        Me.TBBsep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TBBDelete
        '
        Me.TBBDelete.ImageIndex = 8
        Me.TBBDelete.Name = "TBBDelete"
        Me.TBBDelete.Tag = "5"
        Me.TBBDelete.ToolTipText = "Tabelle Löschen"
        '
        'TBBRefresh
        '
        Me.TBBRefresh.ImageIndex = 4
        Me.TBBRefresh.Name = "TBBRefresh"
        Me.TBBRefresh.Tag = "4"
        Me.TBBRefresh.ToolTipText = "Aktualisieren"
        '
        'TBBSaveBackground
        '
        Me.TBBSaveBackground.ImageIndex = 6
        Me.TBBSaveBackground.Name = "TBBSaveBackground"
        Me.TBBSaveBackground.Tag = "6"
        '
        'TBBSaveUser
        '
        Me.TBBSaveUser.ImageKey = "Paper_clip_blue.png"
        Me.TBBSaveUser.Name = "TBBSaveUser"
        Me.TBBSaveUser.Tag = "7"
        '
        'ImagesToolbar
        '
        Me.ImagesToolbar.ImageStream = CType(resources.GetObject("ImagesToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImagesToolbar.TransparentColor = System.Drawing.Color.Transparent
        Me.ImagesToolbar.Images.SetKeyName(0, "")
        Me.ImagesToolbar.Images.SetKeyName(1, "")
        Me.ImagesToolbar.Images.SetKeyName(2, "")
        Me.ImagesToolbar.Images.SetKeyName(3, "")
        Me.ImagesToolbar.Images.SetKeyName(4, "")
        Me.ImagesToolbar.Images.SetKeyName(5, "Erase.ico")
        Me.ImagesToolbar.Images.SetKeyName(6, "SaveToBackground.png")
        Me.ImagesToolbar.Images.SetKeyName(7, "Paper_clip_blue.png")
        Me.ImagesToolbar.Images.SetKeyName(8, "eraser_48x48.png")
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 535)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(388, 28)
        Me.ProgressBar1.TabIndex = 11
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WindowFloat})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(617, 32)
        Me.MenuStrip1.TabIndex = 12
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'WindowFloat
        '
        Me.WindowFloat.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.WindowFloat.Checked = True
        Me.WindowFloat.CheckOnClick = True
        Me.WindowFloat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.WindowFloat.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.WindowFloat.Image = CType(resources.GetObject("WindowFloat.Image"), System.Drawing.Image)
        Me.WindowFloat.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.WindowFloat.Name = "WindowFloat"
        Me.WindowFloat.Padding = New System.Windows.Forms.Padding(0)
        Me.WindowFloat.Size = New System.Drawing.Size(28, 28)
        Me.WindowFloat.Text = "Top"
        '
        'ImagesPin
        '
        Me.ImagesPin.ImageStream = CType(resources.GetObject("ImagesPin.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImagesPin.TransparentColor = System.Drawing.Color.Transparent
        Me.ImagesPin.Images.SetKeyName(0, "Pushpin_In.png")
        Me.ImagesPin.Images.SetKeyName(1, "Pushpin_out.png")
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(585, 102)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(8, 8)
        Me.Panel2.TabIndex = 13
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(617, 575)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ButtonAbort)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.ShowInTaskbar = False
        Me.Text = "Form1"
        Me.TopMost = True
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Einfügepunkt.ResumeLayout(False)
        Me.Einfügepunkt.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Format.ResumeLayout(False)
        Me.Format.PerformLayout()
        Me.GroupHeaderPosition.ResumeLayout(False)
        Me.GroupHeaderPosition.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Spalten.ResumeLayout(False)
        Me.Spalten.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
