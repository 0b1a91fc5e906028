<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMain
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fMain))
        Dim CBlendItems1 As AMTWebEditNET.cBlendItems = New AMTWebEditNET.cBlendItems()
        Dim CFocalPoints1 As AMTWebEditNET.cFocalPoints = New AMTWebEditNET.cFocalPoints()
        Me.frameURL = New System.Windows.Forms.GroupBox()
        Me.txtURL = New System.Windows.Forms.ComboBox()
        Me.cmdFavorites = New System.Windows.Forms.Button()
        Me.ilTree = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdLoadURL = New System.Windows.Forms.Button()
        Me.menuHelp = New System.Windows.Forms.MenuStrip()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpManualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContactUsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.LicenseInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PurchaseALicenseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.VisitProductWebsiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutThisProductToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.tvSites = New System.Windows.Forms.TreeView()
        Me.lblLists = New System.Windows.Forms.Label()
        Me.tbFPS = New System.Windows.Forms.ToolStrip()
        Me.cmdSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnExportToDatabase = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.chkAll = New System.Windows.Forms.CheckBox()
        Me.sb = New System.Windows.Forms.StatusStrip()
        Me.txtSite = New System.Windows.Forms.ToolStripStatusLabel()
        Me.List = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Fields = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tlpMain = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.tlpLeft = New System.Windows.Forms.TableLayoutPanel()
        Me.pFields = New System.Windows.Forms.TableLayoutPanel()
        Me.imgField = New System.Windows.Forms.PictureBox()
        Me.lblPleaseWait = New System.Windows.Forms.Label()
        Me.tlpRight = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpFieldLegends = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSharePointFields = New System.Windows.Forms.Label()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblFPS = New System.Windows.Forms.CheckBox()
        Me.lblFields = New System.Windows.Forms.Label()
        Me.fps = New FarPoint.Win.Spread.FpSpread()
        Me.fps_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.pWait = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.tlpTrialOver = New System.Windows.Forms.TableLayoutPanel()
        Me.lblProductPage = New System.Windows.Forms.LinkLabel()
        Me.lblLicenseKey = New System.Windows.Forms.LinkLabel()
        Me.lblPurchaseLicense = New System.Windows.Forms.LinkLabel()
        Me.lblProgressMain = New System.Windows.Forms.Label()
        Me.imgWait = New System.Windows.Forms.PictureBox()
        Me.pb = New AMTWebEditNET.ProgBarPlus()
        Me.frameURL.SuspendLayout()
        Me.menuHelp.SuspendLayout()
        Me.tbFPS.SuspendLayout()
        Me.sb.SuspendLayout()
        Me.tlpMain.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.tlpLeft.SuspendLayout()
        Me.pFields.SuspendLayout()
        CType(Me.imgField, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpRight.SuspendLayout()
        Me.tlpFieldLegends.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel4.SuspendLayout()
        CType(Me.fps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fps_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pWait.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.tlpTrialOver.SuspendLayout()
        CType(Me.imgWait, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'frameURL
        '
        Me.frameURL.Controls.Add(Me.txtURL)
        Me.frameURL.Controls.Add(Me.cmdFavorites)
        Me.frameURL.Controls.Add(Me.cmdLoadURL)
        Me.frameURL.Controls.Add(Me.menuHelp)
        Me.frameURL.Controls.Add(Me.Label1)
        Me.frameURL.Controls.Add(Me.lblWarning)
        Me.frameURL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.frameURL.Location = New System.Drawing.Point(3, 3)
        Me.frameURL.Name = "frameURL"
        Me.frameURL.Size = New System.Drawing.Size(999, 59)
        Me.frameURL.TabIndex = 0
        Me.frameURL.TabStop = False
        Me.frameURL.Text = "Load SharePoint Site or List"
        '
        'txtURL
        '
        Me.txtURL.FormattingEnabled = True
        Me.txtURL.Location = New System.Drawing.Point(79, 17)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(439, 21)
        Me.txtURL.TabIndex = 1
        '
        'cmdFavorites
        '
        Me.cmdFavorites.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdFavorites.ImageKey = "favorites"
        Me.cmdFavorites.ImageList = Me.ilTree
        Me.cmdFavorites.Location = New System.Drawing.Point(622, 15)
        Me.cmdFavorites.Name = "cmdFavorites"
        Me.cmdFavorites.Size = New System.Drawing.Size(104, 26)
        Me.cmdFavorites.TabIndex = 3
        Me.cmdFavorites.Text = "Favorites..."
        Me.cmdFavorites.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdFavorites.UseVisualStyleBackColor = True
        '
        'ilTree
        '
        Me.ilTree.ImageStream = CType(resources.GetObject("ilTree.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilTree.TransparentColor = System.Drawing.Color.Transparent
        Me.ilTree.Images.SetKeyName(0, "site")
        Me.ilTree.Images.SetKeyName(1, "selected")
        Me.ilTree.Images.SetKeyName(2, "announcement")
        Me.ilTree.Images.SetKeyName(3, "contact")
        Me.ilTree.Images.SetKeyName(4, "discussion")
        Me.ilTree.Images.SetKeyName(5, "event")
        Me.ilTree.Images.SetKeyName(6, "gantt")
        Me.ilTree.Images.SetKeyName(7, "list")
        Me.ilTree.Images.SetKeyName(8, "issue")
        Me.ilTree.Images.SetKeyName(9, "link")
        Me.ilTree.Images.SetKeyName(10, "survey")
        Me.ilTree.Images.SetKeyName(11, "task")
        Me.ilTree.Images.SetKeyName(12, "NewList")
        Me.ilTree.Images.SetKeyName(13, "NewSite")
        Me.ilTree.Images.SetKeyName(14, "url")
        Me.ilTree.Images.SetKeyName(15, "favorites")
        '
        'cmdLoadURL
        '
        Me.cmdLoadURL.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdLoadURL.ImageKey = "url"
        Me.cmdLoadURL.ImageList = Me.ilTree
        Me.cmdLoadURL.Location = New System.Drawing.Point(522, 15)
        Me.cmdLoadURL.Name = "cmdLoadURL"
        Me.cmdLoadURL.Size = New System.Drawing.Size(96, 26)
        Me.cmdLoadURL.TabIndex = 2
        Me.cmdLoadURL.Text = "Retrieve"
        Me.cmdLoadURL.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdLoadURL.UseVisualStyleBackColor = True
        '
        'menuHelp
        '
        Me.menuHelp.AutoSize = False
        Me.menuHelp.BackColor = System.Drawing.Color.Transparent
        Me.menuHelp.Dock = System.Windows.Forms.DockStyle.None
        Me.menuHelp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem})
        Me.menuHelp.Location = New System.Drawing.Point(728, 17)
        Me.menuHelp.Name = "menuHelp"
        Me.menuHelp.Size = New System.Drawing.Size(64, 24)
        Me.menuHelp.TabIndex = 4
        Me.menuHelp.Text = "MenuStrip1"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpManualToolStripMenuItem, Me.ContactUsToolStripMenuItem, Me.ToolStripMenuItem1, Me.LicenseInformationToolStripMenuItem, Me.PurchaseALicenseToolStripMenuItem, Me.ToolStripMenuItem2, Me.VisitProductWebsiteToolStripMenuItem, Me.AboutThisProductToolStripMenuItem})
        Me.HelpToolStripMenuItem.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.HelpToolStripMenuItem.ForeColor = System.Drawing.Color.MediumBlue
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'HelpManualToolStripMenuItem
        '
        Me.HelpManualToolStripMenuItem.Image = CType(resources.GetObject("HelpManualToolStripMenuItem.Image"), System.Drawing.Image)
        Me.HelpManualToolStripMenuItem.Name = "HelpManualToolStripMenuItem"
        Me.HelpManualToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.HelpManualToolStripMenuItem.Text = "Help Manual"
        '
        'ContactUsToolStripMenuItem
        '
        Me.ContactUsToolStripMenuItem.Name = "ContactUsToolStripMenuItem"
        Me.ContactUsToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.ContactUsToolStripMenuItem.Text = "Contact Us"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(183, 6)
        '
        'LicenseInformationToolStripMenuItem
        '
        Me.LicenseInformationToolStripMenuItem.Name = "LicenseInformationToolStripMenuItem"
        Me.LicenseInformationToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.LicenseInformationToolStripMenuItem.Text = "License Information"
        '
        'PurchaseALicenseToolStripMenuItem
        '
        Me.PurchaseALicenseToolStripMenuItem.Name = "PurchaseALicenseToolStripMenuItem"
        Me.PurchaseALicenseToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.PurchaseALicenseToolStripMenuItem.Text = "Purchase a License"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(183, 6)
        '
        'VisitProductWebsiteToolStripMenuItem
        '
        Me.VisitProductWebsiteToolStripMenuItem.Name = "VisitProductWebsiteToolStripMenuItem"
        Me.VisitProductWebsiteToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.VisitProductWebsiteToolStripMenuItem.Text = "Visit Product Website"
        '
        'AboutThisProductToolStripMenuItem
        '
        Me.AboutThisProductToolStripMenuItem.Name = "AboutThisProductToolStripMenuItem"
        Me.AboutThisProductToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.AboutThisProductToolStripMenuItem.Text = "About this Product"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Enter URL"
        '
        'lblWarning
        '
        Me.lblWarning.ForeColor = System.Drawing.Color.Red
        Me.lblWarning.Location = New System.Drawing.Point(81, 39)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(690, 17)
        Me.lblWarning.TabIndex = 5
        '
        'tvSites
        '
        Me.tvSites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvSites.FullRowSelect = True
        Me.tvSites.HideSelection = False
        Me.tvSites.ImageKey = "site"
        Me.tvSites.ImageList = Me.ilTree
        Me.tvSites.Location = New System.Drawing.Point(3, 20)
        Me.tvSites.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.tvSites.Name = "tvSites"
        Me.tvSites.SelectedImageKey = "selected"
        Me.tvSites.ShowLines = False
        Me.tvSites.Size = New System.Drawing.Size(268, 301)
        Me.tvSites.TabIndex = 1
        '
        'lblLists
        '
        Me.lblLists.AutoSize = True
        Me.lblLists.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblLists.Location = New System.Drawing.Point(3, 0)
        Me.lblLists.Name = "lblLists"
        Me.lblLists.Size = New System.Drawing.Size(268, 20)
        Me.lblLists.TabIndex = 0
        Me.lblLists.Text = "Available lists in sites"
        Me.lblLists.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbFPS
        '
        Me.tbFPS.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.tbFPS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbFPS.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbFPS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdSave, Me.ToolStripSeparator1, Me.btnExportToDatabase, Me.ToolStripSeparator2})
        Me.tbFPS.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tbFPS.Location = New System.Drawing.Point(0, 0)
        Me.tbFPS.Name = "tbFPS"
        Me.tbFPS.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.tbFPS.Size = New System.Drawing.Size(562, 50)
        Me.tbFPS.Stretch = True
        Me.tbFPS.TabIndex = 0
        '
        'cmdSave
        '
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(74, 47)
        Me.cmdSave.Text = "Save Config"
        Me.cmdSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 50)
        '
        'btnExportToDatabase
        '
        Me.btnExportToDatabase.Image = CType(resources.GetObject("btnExportToDatabase.Image"), System.Drawing.Image)
        Me.btnExportToDatabase.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnExportToDatabase.Name = "btnExportToDatabase"
        Me.btnExportToDatabase.Size = New System.Drawing.Size(109, 47)
        Me.btnExportToDatabase.Text = "Export to Database"
        Me.btnExportToDatabase.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 50)
        '
        'chkAll
        '
        Me.chkAll.AutoSize = True
        Me.chkAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkAll.Location = New System.Drawing.Point(0, 0)
        Me.chkAll.Margin = New System.Windows.Forms.Padding(0)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(80, 15)
        Me.chkAll.TabIndex = 0
        Me.chkAll.Text = "Select All"
        Me.chkAll.UseVisualStyleBackColor = True
        '
        'sb
        '
        Me.sb.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.txtSite, Me.List, Me.Fields})
        Me.sb.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.sb.Location = New System.Drawing.Point(0, 641)
        Me.sb.Name = "sb"
        Me.sb.Size = New System.Drawing.Size(1005, 22)
        Me.sb.TabIndex = 2
        '
        'txtSite
        '
        Me.txtSite.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.txtSite.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.txtSite.Name = "txtSite"
        Me.txtSite.Size = New System.Drawing.Size(4, 17)
        Me.txtSite.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'List
        '
        Me.List.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.List.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.List.Name = "List"
        Me.List.Size = New System.Drawing.Size(4, 17)
        Me.List.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'Fields
        '
        Me.Fields.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.Fields.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Fields.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Fields.Name = "Fields"
        Me.Fields.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Fields.Size = New System.Drawing.Size(4, 17)
        Me.Fields.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Fields.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'tlpMain
        '
        Me.tlpMain.ColumnCount = 1
        Me.tlpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpMain.Controls.Add(Me.frameURL, 0, 0)
        Me.tlpMain.Controls.Add(Me.Panel1, 0, 1)
        Me.tlpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpMain.Location = New System.Drawing.Point(0, 0)
        Me.tlpMain.Name = "tlpMain"
        Me.tlpMain.RowCount = 2
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpMain.Size = New System.Drawing.Size(1005, 641)
        Me.tlpMain.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.splitMain)
        Me.Panel1.Controls.Add(Me.pWait)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 65)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1005, 576)
        Me.Panel1.TabIndex = 1
        '
        'splitMain
        '
        Me.splitMain.Location = New System.Drawing.Point(3, 3)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.tlpLeft)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.pFields)
        Me.splitMain.Panel2.Controls.Add(Me.tlpRight)
        Me.splitMain.Size = New System.Drawing.Size(736, 324)
        Me.splitMain.SplitterDistance = 274
        Me.splitMain.TabIndex = 0
        '
        'tlpLeft
        '
        Me.tlpLeft.ColumnCount = 1
        Me.tlpLeft.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpLeft.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpLeft.Controls.Add(Me.tvSites, 0, 1)
        Me.tlpLeft.Controls.Add(Me.lblLists, 0, 0)
        Me.tlpLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpLeft.Location = New System.Drawing.Point(0, 0)
        Me.tlpLeft.Name = "tlpLeft"
        Me.tlpLeft.RowCount = 2
        Me.tlpLeft.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpLeft.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpLeft.Size = New System.Drawing.Size(274, 324)
        Me.tlpLeft.TabIndex = 0
        '
        'pFields
        '
        Me.pFields.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.pFields.ColumnCount = 1
        Me.pFields.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pFields.Controls.Add(Me.imgField, 0, 1)
        Me.pFields.Controls.Add(Me.lblPleaseWait, 0, 0)
        Me.pFields.Location = New System.Drawing.Point(3, 210)
        Me.pFields.Name = "pFields"
        Me.pFields.RowCount = 2
        Me.pFields.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.pFields.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pFields.Size = New System.Drawing.Size(432, 99)
        Me.pFields.TabIndex = 1
        '
        'imgField
        '
        Me.imgField.BackColor = System.Drawing.Color.White
        Me.imgField.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgField.Dock = System.Windows.Forms.DockStyle.Fill
        Me.imgField.Image = CType(resources.GetObject("imgField.Image"), System.Drawing.Image)
        Me.imgField.Location = New System.Drawing.Point(0, 20)
        Me.imgField.Margin = New System.Windows.Forms.Padding(0, 0, 3, 3)
        Me.imgField.Name = "imgField"
        Me.imgField.Size = New System.Drawing.Size(429, 76)
        Me.imgField.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.imgField.TabIndex = 7
        Me.imgField.TabStop = False
        '
        'lblPleaseWait
        '
        Me.lblPleaseWait.AutoSize = True
        Me.lblPleaseWait.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.lblPleaseWait.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPleaseWait.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPleaseWait.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblPleaseWait.Location = New System.Drawing.Point(3, 0)
        Me.lblPleaseWait.Name = "lblPleaseWait"
        Me.lblPleaseWait.Size = New System.Drawing.Size(426, 20)
        Me.lblPleaseWait.TabIndex = 0
        Me.lblPleaseWait.Text = "Select a list from the tree to show the fields"
        Me.lblPleaseWait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tlpRight
        '
        Me.tlpRight.ColumnCount = 1
        Me.tlpRight.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpRight.Controls.Add(Me.tlpFieldLegends, 0, 3)
        Me.tlpRight.Controls.Add(Me.TableLayoutPanel4, 0, 1)
        Me.tlpRight.Controls.Add(Me.fps, 0, 2)
        Me.tlpRight.Controls.Add(Me.tbFPS, 0, 0)
        Me.tlpRight.Location = New System.Drawing.Point(0, 0)
        Me.tlpRight.Name = "tlpRight"
        Me.tlpRight.RowCount = 4
        Me.tlpRight.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.tlpRight.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpRight.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpRight.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpRight.Size = New System.Drawing.Size(562, 207)
        Me.tlpRight.TabIndex = 0
        '
        'tlpFieldLegends
        '
        Me.tlpFieldLegends.ColumnCount = 9
        Me.tlpFieldLegends.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.tlpFieldLegends.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlpFieldLegends.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.tlpFieldLegends.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlpFieldLegends.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.tlpFieldLegends.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlpFieldLegends.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.tlpFieldLegends.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlpFieldLegends.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFieldLegends.Controls.Add(Me.chkAll, 0, 0)
        Me.tlpFieldLegends.Controls.Add(Me.lblSharePointFields, 2, 0)
        Me.tlpFieldLegends.Controls.Add(Me.PictureBox5, 1, 0)
        Me.tlpFieldLegends.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpFieldLegends.Location = New System.Drawing.Point(0, 187)
        Me.tlpFieldLegends.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpFieldLegends.Name = "tlpFieldLegends"
        Me.tlpFieldLegends.RowCount = 2
        Me.tlpFieldLegends.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.tlpFieldLegends.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFieldLegends.Size = New System.Drawing.Size(562, 20)
        Me.tlpFieldLegends.TabIndex = 3
        '
        'lblSharePointFields
        '
        Me.lblSharePointFields.AutoSize = True
        Me.lblSharePointFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSharePointFields.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSharePointFields.Location = New System.Drawing.Point(108, 0)
        Me.lblSharePointFields.Name = "lblSharePointFields"
        Me.lblSharePointFields.Size = New System.Drawing.Size(114, 15)
        Me.lblSharePointFields.TabIndex = 1
        Me.lblSharePointFields.Text = "SharePoint Field"
        Me.lblSharePointFields.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox5
        '
        Me.PictureBox5.BackColor = System.Drawing.Color.Khaki
        Me.PictureBox5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox5.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox5.Location = New System.Drawing.Point(83, 3)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(19, 9)
        Me.PictureBox5.TabIndex = 39
        Me.PictureBox5.TabStop = False
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.lblFPS, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.lblFields, 1, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 50)
        Me.TableLayoutPanel4.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(562, 28)
        Me.TableLayoutPanel4.TabIndex = 1
        '
        'lblFPS
        '
        Me.lblFPS.AutoSize = True
        Me.lblFPS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFPS.Location = New System.Drawing.Point(3, 3)
        Me.lblFPS.Name = "lblFPS"
        Me.lblFPS.Size = New System.Drawing.Size(275, 22)
        Me.lblFPS.TabIndex = 19
        Me.lblFPS.Text = "Select fields to be included into the database export"
        Me.lblFPS.UseVisualStyleBackColor = True
        '
        'lblFields
        '
        Me.lblFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFields.ForeColor = System.Drawing.Color.ForestGreen
        Me.lblFields.Location = New System.Drawing.Point(284, 0)
        Me.lblFields.Name = "lblFields"
        Me.lblFields.Size = New System.Drawing.Size(275, 28)
        Me.lblFields.TabIndex = 1
        Me.lblFields.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'fps
        '
        Me.fps.AccessibleDescription = ""
        Me.fps.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.fps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fps.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fps.Location = New System.Drawing.Point(0, 78)
        Me.fps.Margin = New System.Windows.Forms.Padding(0, 0, 3, 3)
        Me.fps.Name = "fps"
        Me.fps.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fps_Sheet1})
        Me.fps.Size = New System.Drawing.Size(559, 106)
        Me.fps.TabIndex = 2
        Me.fps.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'fps_Sheet1
        '
        Me.fps_Sheet1.Reset()
        Me.fps_Sheet1.SheetName = "Sheet1"
        '
        'pWait
        '
        Me.pWait.ColumnCount = 1
        Me.pWait.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pWait.Controls.Add(Me.Panel2, 0, 0)
        Me.pWait.Controls.Add(Me.imgWait, 0, 1)
        Me.pWait.Location = New System.Drawing.Point(9, 344)
        Me.pWait.Name = "pWait"
        Me.pWait.RowCount = 2
        Me.pWait.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.pWait.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pWait.Size = New System.Drawing.Size(706, 164)
        Me.pWait.TabIndex = 1
        Me.pWait.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.tlpTrialOver)
        Me.Panel2.Controls.Add(Me.lblProgressMain)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(700, 64)
        Me.Panel2.TabIndex = 0
        '
        'tlpTrialOver
        '
        Me.tlpTrialOver.ColumnCount = 3
        Me.tlpTrialOver.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 47.96634!))
        Me.tlpTrialOver.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.tlpTrialOver.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 52.03366!))
        Me.tlpTrialOver.Controls.Add(Me.lblProductPage, 2, 0)
        Me.tlpTrialOver.Controls.Add(Me.lblLicenseKey, 0, 0)
        Me.tlpTrialOver.Controls.Add(Me.lblPurchaseLicense, 1, 0)
        Me.tlpTrialOver.Dock = System.Windows.Forms.DockStyle.Top
        Me.tlpTrialOver.Location = New System.Drawing.Point(0, 0)
        Me.tlpTrialOver.Name = "tlpTrialOver"
        Me.tlpTrialOver.RowCount = 1
        Me.tlpTrialOver.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpTrialOver.Size = New System.Drawing.Size(700, 21)
        Me.tlpTrialOver.TabIndex = 0
        Me.tlpTrialOver.Visible = False
        '
        'lblProductPage
        '
        Me.lblProductPage.AutoSize = True
        Me.lblProductPage.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblProductPage.Location = New System.Drawing.Point(401, 0)
        Me.lblProductPage.Name = "lblProductPage"
        Me.lblProductPage.Size = New System.Drawing.Size(115, 21)
        Me.lblProductPage.TabIndex = 2
        Me.lblProductPage.TabStop = True
        Me.lblProductPage.Text = "Go to Product Website"
        '
        'lblLicenseKey
        '
        Me.lblLicenseKey.AutoSize = True
        Me.lblLicenseKey.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblLicenseKey.Location = New System.Drawing.Point(174, 0)
        Me.lblLicenseKey.Name = "lblLicenseKey"
        Me.lblLicenseKey.Size = New System.Drawing.Size(101, 21)
        Me.lblLicenseKey.TabIndex = 0
        Me.lblLicenseKey.TabStop = True
        Me.lblLicenseKey.Text = "Enter a License Key"
        '
        'lblPurchaseLicense
        '
        Me.lblPurchaseLicense.AutoSize = True
        Me.lblPurchaseLicense.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPurchaseLicense.Location = New System.Drawing.Point(281, 0)
        Me.lblPurchaseLicense.Name = "lblPurchaseLicense"
        Me.lblPurchaseLicense.Size = New System.Drawing.Size(114, 21)
        Me.lblPurchaseLicense.TabIndex = 1
        Me.lblPurchaseLicense.TabStop = True
        Me.lblPurchaseLicense.Text = "Purchase a License"
        Me.lblPurchaseLicense.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblProgressMain
        '
        Me.lblProgressMain.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblProgressMain.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgressMain.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblProgressMain.Location = New System.Drawing.Point(0, 24)
        Me.lblProgressMain.Name = "lblProgressMain"
        Me.lblProgressMain.Size = New System.Drawing.Size(700, 40)
        Me.lblProgressMain.TabIndex = 1
        Me.lblProgressMain.Text = "Please wait... retrieving"
        Me.lblProgressMain.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'imgWait
        '
        Me.imgWait.BackColor = System.Drawing.Color.White
        Me.imgWait.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgWait.Dock = System.Windows.Forms.DockStyle.Fill
        Me.imgWait.Image = CType(resources.GetObject("imgWait.Image"), System.Drawing.Image)
        Me.imgWait.Location = New System.Drawing.Point(3, 73)
        Me.imgWait.Name = "imgWait"
        Me.imgWait.Size = New System.Drawing.Size(700, 88)
        Me.imgWait.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.imgWait.TabIndex = 7
        Me.imgWait.TabStop = False
        '
        'pb
        '
        CBlendItems1.iColor = New System.Drawing.Color() {System.Drawing.Color.Navy, System.Drawing.Color.Blue}
        CBlendItems1.iPoint = New Single() {0.0!, 1.0!}
        Me.pb.BarColorBlend = CBlendItems1
        Me.pb.BarColorSolid = System.Drawing.Color.MediumBlue
        Me.pb.BarColorSolidB = System.Drawing.Color.White
        Me.pb.BarLengthValue = CType(25, Short)
        Me.pb.BarPadding = New System.Windows.Forms.Padding(0)
        Me.pb.BarStyleFill = AMTWebEditNET.ProgBarPlus.eBarStyle.Texture
        Me.pb.BarStyleHatch = System.Drawing.Drawing2D.HatchStyle.OutlinedDiamond
        Me.pb.BarStyleLinear = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pb.BarStyleTexture = Nothing
        Me.pb.BarType = AMTWebEditNET.ProgBarPlus.eBarType.Cylon
        Me.pb.BorderWidth = CType(1, Short)
        Me.pb.Corners.All = CType(0, Short)
        Me.pb.Corners.LowerLeft = CType(0, Short)
        Me.pb.Corners.LowerRight = CType(0, Short)
        Me.pb.Corners.UpperLeft = CType(0, Short)
        Me.pb.Corners.UpperRight = CType(0, Short)
        Me.pb.CylonInterval = CType(2, Short)
        Me.pb.CylonMove = 3.0!
        Me.pb.CylonRun = True
        Me.pb.Dock = System.Windows.Forms.DockStyle.Top
        CFocalPoints1.CenterPoint = CType(resources.GetObject("CFocalPoints1.CenterPoint"), System.Drawing.PointF)
        CFocalPoints1.FocusScales = CType(resources.GetObject("CFocalPoints1.FocusScales"), System.Drawing.PointF)
        Me.pb.FocalPoints = CFocalPoints1
        Me.pb.Location = New System.Drawing.Point(0, 0)
        Me.pb.Margin = New System.Windows.Forms.Padding(0)
        Me.pb.Name = "pb"
        Me.pb.ShapeTextFont = New System.Drawing.Font("Arial Black", 30.0!)
        Me.pb.Size = New System.Drawing.Size(1005, 5)
        Me.pb.TabIndex = 0
        Me.pb.Value = 50
        '
        'fMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1005, 663)
        Me.Controls.Add(Me.pb)
        Me.Controls.Add(Me.tlpMain)
        Me.Controls.Add(Me.sb)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.menuHelp
        Me.Name = "fMain"
        Me.Text = "PeldeNor Database Exporter for SharePoint"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.frameURL.ResumeLayout(False)
        Me.frameURL.PerformLayout()
        Me.menuHelp.ResumeLayout(False)
        Me.menuHelp.PerformLayout()
        Me.tbFPS.ResumeLayout(False)
        Me.tbFPS.PerformLayout()
        Me.sb.ResumeLayout(False)
        Me.sb.PerformLayout()
        Me.tlpMain.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.tlpLeft.ResumeLayout(False)
        Me.tlpLeft.PerformLayout()
        Me.pFields.ResumeLayout(False)
        Me.pFields.PerformLayout()
        CType(Me.imgField, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpRight.ResumeLayout(False)
        Me.tlpRight.PerformLayout()
        Me.tlpFieldLegends.ResumeLayout(False)
        Me.tlpFieldLegends.PerformLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        CType(Me.fps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fps_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pWait.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.tlpTrialOver.ResumeLayout(False)
        Me.tlpTrialOver.PerformLayout()
        CType(Me.imgWait, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents frameURL As System.Windows.Forms.GroupBox
    Friend WithEvents cmdFavorites As System.Windows.Forms.Button
    Friend WithEvents cmdLoadURL As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tvSites As System.Windows.Forms.TreeView
    Friend WithEvents lblLists As System.Windows.Forms.Label
    Friend WithEvents chkAll As System.Windows.Forms.CheckBox
    Friend WithEvents txtURL As System.Windows.Forms.ComboBox
    Friend WithEvents menuHelp As System.Windows.Forms.MenuStrip
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpManualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContactUsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PurchaseALicenseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents VisitProductWebsiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutThisProductToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbFPS As System.Windows.Forms.ToolStrip
    Friend WithEvents btnExportToDatabase As System.Windows.Forms.ToolStripButton
    Friend WithEvents sb As System.Windows.Forms.StatusStrip
    Friend WithEvents txtSite As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents List As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Fields As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents tlpMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents fps As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fps_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents tlpLeft As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlpRight As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents pb As AMTWebEditNET.ProgBarPlus
    Friend WithEvents pFields As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents imgField As System.Windows.Forms.PictureBox
    Friend WithEvents lblPleaseWait As System.Windows.Forms.Label
    Friend WithEvents pWait As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents tlpTrialOver As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblProductPage As System.Windows.Forms.LinkLabel
    Friend WithEvents lblLicenseKey As System.Windows.Forms.LinkLabel
    Friend WithEvents lblPurchaseLicense As System.Windows.Forms.LinkLabel
    Friend WithEvents lblProgressMain As System.Windows.Forms.Label
    Friend WithEvents imgWait As System.Windows.Forms.PictureBox
    Friend WithEvents ilTree As System.Windows.Forms.ImageList
    Friend WithEvents cmdSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlpFieldLegends As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSharePointFields As System.Windows.Forms.Label
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents lblFields As System.Windows.Forms.Label
    Friend WithEvents LicenseInformationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblFPS As System.Windows.Forms.CheckBox
End Class
