Option Strict Off

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
		Me.TabControl1 = New System.Windows.Forms.TabControl
		Me.TabPage1 = New System.Windows.Forms.TabPage
		Me.grpPreferences = New System.Windows.Forms.GroupBox
		Me.cboUnits = New System.Windows.Forms.ComboBox
		Me.PictureBox1 = New System.Windows.Forms.PictureBox
		Me.cboTempUnit = New System.Windows.Forms.ComboBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.lblDefaultDir = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.PictureBox2 = New System.Windows.Forms.PictureBox
		Me.cboBalChem = New System.Windows.Forms.ComboBox
		Me.txtCompany = New System.Windows.Forms.TextBox
		Me.txtName = New System.Windows.Forms.TextBox
		Me.chkDpCalc = New System.Windows.Forms.CheckBox
		Me.chkSmallComm = New System.Windows.Forms.CheckBox
		Me.lblUnitSet = New System.Windows.Forms.Label
		Me.lblBalanceWith = New System.Windows.Forms.Label
		Me.lblCompany = New System.Windows.Forms.Label
		Me.lblAnalysisBy = New System.Windows.Forms.Label
		Me.grpNotes = New System.Windows.Forms.GroupBox
		Me.Label7 = New System.Windows.Forms.Label
		Me.txtDesignNotes = New System.Windows.Forms.TextBox
		Me.lblCase = New System.Windows.Forms.Label
		Me.cboCase = New System.Windows.Forms.ComboBox
		Me.btnAddCase = New System.Windows.Forms.Button
		Me.btnDeleteCase = New System.Windows.Forms.Button
		Me.grpProjInfo = New System.Windows.Forms.GroupBox
		Me.lblInvalidChar = New System.Windows.Forms.Label
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.txtProjectName = New System.Windows.Forms.TextBox
		Me.txtProjectInfo = New System.Windows.Forms.TextBox
		Me.TabPage2 = New System.Windows.Forms.TabPage
		Me.btnSaveWaterProfile = New System.Windows.Forms.Button
		Me.btnWaterLib = New System.Windows.Forms.Button
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.chkEnterSolutes = New System.Windows.Forms.CheckBox
		Me.TDBGridIons = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
		Me.lblMsg = New System.Windows.Forms.Label
		Me.grpFeedParam = New System.Windows.Forms.GroupBox
		Me.txtFeedPh = New System.Windows.Forms.TextBox
		Me.lblFeedPH = New System.Windows.Forms.Label
		Me.lblFeedFlowUnit = New System.Windows.Forms.Label
		Me.txtFeedFlow = New System.Windows.Forms.TextBox
		Me.lblFeedFlowRate = New System.Windows.Forms.Label
		Me.lblFeedTempUnit = New System.Windows.Forms.Label
		Me.txtFeedTemp = New System.Windows.Forms.TextBox
		Me.lblFeedTemp = New System.Windows.Forms.Label
		Me.lblCondUnit = New System.Windows.Forms.Label
		Me.txtConductivity = New System.Windows.Forms.TextBox
		Me.Label44 = New System.Windows.Forms.Label
		Me.grpChargeBal = New System.Windows.Forms.GroupBox
		Me.lblBalanceVal = New System.Windows.Forms.Label
		Me.lblAnionsVal = New System.Windows.Forms.Label
		Me.lblCationsVal = New System.Windows.Forms.Label
		Me.btnAdjBoth = New System.Windows.Forms.Button
		Me.btnAdjAnions = New System.Windows.Forms.Button
		Me.btnAdjCations = New System.Windows.Forms.Button
		Me.btnAdjCaOrSO4 = New System.Windows.Forms.Button
		Me.btnAdjNaOrCl = New System.Windows.Forms.Button
		Me.lblBalance = New System.Windows.Forms.Label
		Me.lblAnions = New System.Windows.Forms.Label
		Me.lblCations = New System.Windows.Forms.Label
		Me.lblSysTempUnit = New System.Windows.Forms.Label
		Me.lblSystemPh = New System.Windows.Forms.Label
		Me.lblSystemTemp = New System.Windows.Forms.Label
		Me.lblFeedPctUnit = New System.Windows.Forms.Label
		Me.txtFeedPct = New System.Windows.Forms.TextBox
		Me.cboFeedNo = New System.Windows.Forms.ComboBox
		Me.udFeedStreams = New System.Windows.Forms.NumericUpDown
		Me.lblFeedPct = New System.Windows.Forms.Label
		Me.lblFNo = New System.Windows.Forms.Label
		Me.lblNFS = New System.Windows.Forms.Label
		Me.lblTDSUnit = New System.Windows.Forms.Label
		Me.txtFeedTDS = New System.Windows.Forms.TextBox
		Me.lblTDS = New System.Windows.Forms.Label
		Me.cboWater = New System.Windows.Forms.ComboBox
		Me.lblWaterType = New System.Windows.Forms.Label
		Me.TabPage3 = New System.Windows.Forms.TabPage
		Me.TDBGridScaling = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
		Me.txtScaleInfo = New System.Windows.Forms.TextBox
		Me.fraUserAdj = New System.Windows.Forms.GroupBox
		Me.cboScalingDosingChem = New System.Windows.Forms.ComboBox
		Me.btnCalScaleConc = New System.Windows.Forms.Button
		Me.txtScaleConc = New System.Windows.Forms.TextBox
		Me.btnCalScalePh = New System.Windows.Forms.Button
		Me.txtScalePh = New System.Windows.Forms.TextBox
		Me.lblScalingDosingChem = New System.Windows.Forms.Label
		Me.lblScalingConc = New System.Windows.Forms.Label
		Me.lblScalingPh = New System.Windows.Forms.Label
		Me.GroupBox9 = New System.Windows.Forms.GroupBox
		Me.lblScalingTempUnit = New System.Windows.Forms.Label
		Me.lblScalingRecoveryUnit = New System.Windows.Forms.Label
		Me.txtScalingRecovery = New System.Windows.Forms.TextBox
		Me.txtScalingTemp = New System.Windows.Forms.TextBox
		Me.rbAdjFeed = New System.Windows.Forms.RadioButton
		Me.rbOrigFeed = New System.Windows.Forms.RadioButton
		Me.lblScalingTemp = New System.Windows.Forms.Label
		Me.lblScalingRecovery = New System.Windows.Forms.Label
		Me.grpScalingOpts = New System.Windows.Forms.GroupBox
		Me.lblMgLeakUnit = New System.Windows.Forms.Label
		Me.lblCaLeakUnit = New System.Windows.Forms.Label
		Me.txtMgLeak = New System.Windows.Forms.TextBox
		Me.txtCaLeak = New System.Windows.Forms.TextBox
		Me.lblMgLeak = New System.Windows.Forms.Label
		Me.lblCaLeak = New System.Windows.Forms.Label
		Me.btnCalcScale = New System.Windows.Forms.Button
		Me.rbIonExch = New System.Windows.Forms.RadioButton
		Me.rbUserAdjPh = New System.Windows.Forms.RadioButton
		Me.rbNoChem = New System.Windows.Forms.RadioButton
		Me.TabPage4 = New System.Windows.Forms.TabPage
		Me.txtPctDegas = New System.Windows.Forms.TextBox
		Me.txtRecircFrom = New System.Windows.Forms.TextBox
		Me.txtRecircRatio = New System.Windows.Forms.TextBox
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.rb1Pass = New System.Windows.Forms.RadioButton
		Me.rb2Pass = New System.Windows.Forms.RadioButton
		Me.grpCP = New System.Windows.Forms.GroupBox
		Me.rbCurrentPass1 = New System.Windows.Forms.RadioButton
		Me.rbCurrentPass2 = New System.Windows.Forms.RadioButton
		Me.grpConfig = New System.Windows.Forms.GroupBox
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.rbCO2Press = New System.Windows.Forms.RadioButton
		Me.rbPctCarbonRem = New System.Windows.Forms.RadioButton
		Me.rbNoDegas = New System.Windows.Forms.RadioButton
		Me.txtAdjPh = New System.Windows.Forms.TextBox
		Me.cboDosingChem = New System.Windows.Forms.ComboBox
		Me.lblAdjPh = New System.Windows.Forms.Label
		Me.lblDosingChem = New System.Windows.Forms.Label
		Me.grpStageConfig = New System.Windows.Forms.GroupBox
		Me.cboBoost = New System.Windows.Forms.ComboBox
		Me.txtNumElements = New System.Windows.Forms.TextBox
		Me.txtNumPV = New System.Windows.Forms.TextBox
		Me.lblTotalElementsInStage = New System.Windows.Forms.Label
		Me.lblPumpPct = New System.Windows.Forms.Label
		Me.txtPumpEff = New System.Windows.Forms.TextBox
		Me.lblPumpEff = New System.Windows.Forms.Label
		Me.cboStageInPass = New System.Windows.Forms.ComboBox
		Me.lblTotalElements = New System.Windows.Forms.Label
		Me.lblNumElementsPer = New System.Windows.Forms.Label
		Me.lblNumPressVes = New System.Windows.Forms.Label
		Me.chkSameBackPressure = New System.Windows.Forms.CheckBox
		Me.chkUseSameElement = New System.Windows.Forms.CheckBox
		Me.btnSpecs = New System.Windows.Forms.Button
		Me.lblBackPressUnit = New System.Windows.Forms.Label
		Me.txtBackPress = New System.Windows.Forms.TextBox
		Me.lblConfigFeedPressUnit = New System.Windows.Forms.Label
		Me.txtFeedPress = New System.Windows.Forms.TextBox
		Me.lblBackPress = New System.Windows.Forms.Label
		Me.lblBoost = New System.Windows.Forms.Label
		Me.lblFeedPress = New System.Windows.Forms.Label
		Me.lblStageInPass = New System.Windows.Forms.Label
		Me.lblProductName = New System.Windows.Forms.Label
		Me.cboElements = New System.Windows.Forms.ComboBox
		Me.lblP1 = New System.Windows.Forms.Label
		Me.grpPassConfig = New System.Windows.Forms.GroupBox
		Me.lblCalcFeed = New System.Windows.Forms.Label
		Me.lblCalcRecovery = New System.Windows.Forms.Label
		Me.lblCalcPerm = New System.Windows.Forms.Label
		Me.lblOpTempUnit = New System.Windows.Forms.Label
		Me.lblOpTemp = New System.Windows.Forms.Label
		Me.txtOpTemp = New System.Windows.Forms.TextBox
		Me.grpRecirc = New System.Windows.Forms.GroupBox
		Me.CommandSetMaxPassRecycle = New System.Windows.Forms.Button
		Me.lblPass2ConcFlowUnit = New System.Windows.Forms.Label
		Me.txtPass2ConcFlow = New System.Windows.Forms.TextBox
		Me.chkRecirc2 = New System.Windows.Forms.CheckBox
		Me.lblPass1ConcFlowUnit = New System.Windows.Forms.Label
		Me.txtPass1ConcFlow = New System.Windows.Forms.TextBox
		Me.lblBlendPermFlowUnit = New System.Windows.Forms.Label
		Me.txtBlendPermFlow = New System.Windows.Forms.TextBox
		Me.chkRecirc1 = New System.Windows.Forms.CheckBox
		Me.chkBlendPerm = New System.Windows.Forms.CheckBox
		Me.lblCfgRecUnit = New System.Windows.Forms.Label
		Me.lblPermFluxUnit = New System.Windows.Forms.Label
		Me.lblCfgFeedFlowUnit = New System.Windows.Forms.Label
		Me.lblCfgPermFlowUnit = New System.Windows.Forms.Label
		Me.txtConfigPermFlux = New System.Windows.Forms.TextBox
		Me.lblCfgPermFlux = New System.Windows.Forms.Label
		Me.txtConfigFeedFlow = New System.Windows.Forms.TextBox
		Me.lblCfgFeedFlow = New System.Windows.Forms.Label
		Me.lblCfgRecovery = New System.Windows.Forms.Label
		Me.txtConfigRecovery = New System.Windows.Forms.TextBox
		Me.lblCfgPermFlow = New System.Windows.Forms.Label
		Me.txtConfigPermFlow = New System.Windows.Forms.TextBox
		Me.txtFoulingFactor = New System.Windows.Forms.TextBox
		Me.lblFF = New System.Windows.Forms.Label
		Me.lblStagesInPass = New System.Windows.Forms.Label
		Me.udStagesInPass = New System.Windows.Forms.NumericUpDown
		Me.tabReport = New System.Windows.Forms.TabPage
		Me.AxWebBrowser1 = New AxSHDocVw.AxWebBrowser
		Me.MainMenu1 = New System.Windows.Forms.MainMenu
		Me.mnuFile = New System.Windows.Forms.MenuItem
		Me.mnuNew = New System.Windows.Forms.MenuItem
		Me.mnuOpen = New System.Windows.Forms.MenuItem
		Me.mnuClose = New System.Windows.Forms.MenuItem
		Me.mnuSave = New System.Windows.Forms.MenuItem
		Me.mnuSaveAs = New System.Windows.Forms.MenuItem
		Me.MenuItem1 = New System.Windows.Forms.MenuItem
		Me.mnuConvUtil = New System.Windows.Forms.MenuItem
		Me.mnuSpecialElements = New System.Windows.Forms.MenuItem
		Me.MenuItem2 = New System.Windows.Forms.MenuItem
		Me.mnuExit = New System.Windows.Forms.MenuItem
		Me.mnuOptions = New System.Windows.Forms.MenuItem
		Me.mnuFolderOpts = New System.Windows.Forms.MenuItem
		Me.mnuUserData = New System.Windows.Forms.MenuItem
		Me.mnuEvaMain = New System.Windows.Forms.MenuItem
		Me.MenuItem4 = New System.Windows.Forms.MenuItem
		Me.mnuEvaNewOne = New System.Windows.Forms.MenuItem
		Me.mnuEvaNewTwo = New System.Windows.Forms.MenuItem
		Me.MenuItem5 = New System.Windows.Forms.MenuItem
		Me.mnuEvaOpenOne = New System.Windows.Forms.MenuItem
		Me.mnuEvaOpenTwo = New System.Windows.Forms.MenuItem
		Me.mnuHelp = New System.Windows.Forms.MenuItem
		Me.mnuAbout = New System.Windows.Forms.MenuItem
		Me.mnuWelcomeScreen = New System.Windows.Forms.MenuItem
		Me.mnuHelpFile = New System.Windows.Forms.MenuItem
		Me.StatusBar1 = New System.Windows.Forms.StatusBar
		Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
		Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
		Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel
		Me.StatusBarPanel4 = New System.Windows.Forms.StatusBarPanel
		Me.lblSysPermFlow = New System.Windows.Forms.Label
		Me.lblSysFeedFlow = New System.Windows.Forms.Label
		Me.lblSysRecovery = New System.Windows.Forms.Label
		Me.lblSysPermFlowData = New System.Windows.Forms.Label
		Me.lblSysFeedFlowData = New System.Windows.Forms.Label
		Me.lblSysRecoveryData = New System.Windows.Forms.Label
		Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.CaseBar = New System.Windows.Forms.TrackBar
		Me.rbCase1 = New System.Windows.Forms.RadioButton
		Me.lblCase2 = New System.Windows.Forms.Label
		Me.rbCase2 = New System.Windows.Forms.RadioButton
		Me.rbCase3 = New System.Windows.Forms.RadioButton
		Me.rbCase4 = New System.Windows.Forms.RadioButton
		Me.rbCase5 = New System.Windows.Forms.RadioButton
		Me.rbCase6 = New System.Windows.Forms.RadioButton
		Me.rbCase7 = New System.Windows.Forms.RadioButton
		Me.rbCase8 = New System.Windows.Forms.RadioButton
		Me.rbCase9 = New System.Windows.Forms.RadioButton
		Me.TabControl1.SuspendLayout()
		Me.TabPage1.SuspendLayout()
		Me.grpPreferences.SuspendLayout()
		Me.grpNotes.SuspendLayout()
		Me.grpProjInfo.SuspendLayout()
		Me.TabPage2.SuspendLayout()
		CType(Me.TDBGridIons, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.grpFeedParam.SuspendLayout()
		Me.grpChargeBal.SuspendLayout()
		CType(Me.udFeedStreams, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TabPage3.SuspendLayout()
		CType(Me.TDBGridScaling, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.fraUserAdj.SuspendLayout()
		Me.GroupBox9.SuspendLayout()
		Me.grpScalingOpts.SuspendLayout()
		Me.TabPage4.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.grpCP.SuspendLayout()
		Me.grpConfig.SuspendLayout()
		Me.grpStageConfig.SuspendLayout()
		Me.grpPassConfig.SuspendLayout()
		Me.grpRecirc.SuspendLayout()
		CType(Me.udStagesInPass, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.tabReport.SuspendLayout()
		CType(Me.AxWebBrowser1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.CaseBar, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'TabControl1
		'
		Me.TabControl1.AccessibleDescription = resources.GetString("TabControl1.AccessibleDescription")
		Me.TabControl1.AccessibleName = resources.GetString("TabControl1.AccessibleName")
		Me.TabControl1.Alignment = CType(resources.GetObject("TabControl1.Alignment"), System.Windows.Forms.TabAlignment)
		Me.TabControl1.Anchor = CType(resources.GetObject("TabControl1.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.TabControl1.Appearance = CType(resources.GetObject("TabControl1.Appearance"), System.Windows.Forms.TabAppearance)
		Me.TabControl1.BackgroundImage = CType(resources.GetObject("TabControl1.BackgroundImage"), System.Drawing.Image)
		Me.TabControl1.Controls.Add(Me.TabPage1)
		Me.TabControl1.Controls.Add(Me.TabPage2)
		Me.TabControl1.Controls.Add(Me.TabPage3)
		Me.TabControl1.Controls.Add(Me.TabPage4)
		Me.TabControl1.Controls.Add(Me.tabReport)
		Me.TabControl1.Dock = CType(resources.GetObject("TabControl1.Dock"), System.Windows.Forms.DockStyle)
		Me.TabControl1.Enabled = CType(resources.GetObject("TabControl1.Enabled"), Boolean)
		Me.TabControl1.Font = CType(resources.GetObject("TabControl1.Font"), System.Drawing.Font)
		Me.TabControl1.HotTrack = True
		Me.TabControl1.ImeMode = CType(resources.GetObject("TabControl1.ImeMode"), System.Windows.Forms.ImeMode)
		Me.TabControl1.ItemSize = CType(resources.GetObject("TabControl1.ItemSize"), System.Drawing.Size)
		Me.TabControl1.Location = CType(resources.GetObject("TabControl1.Location"), System.Drawing.Point)
		Me.TabControl1.Name = "TabControl1"
		Me.TabControl1.Padding = CType(resources.GetObject("TabControl1.Padding"), System.Drawing.Point)
		Me.TabControl1.RightToLeft = CType(resources.GetObject("TabControl1.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.TabControl1.SelectedIndex = 0
		Me.TabControl1.ShowToolTips = CType(resources.GetObject("TabControl1.ShowToolTips"), Boolean)
		Me.TabControl1.Size = CType(resources.GetObject("TabControl1.Size"), System.Drawing.Size)
		Me.TabControl1.TabIndex = CType(resources.GetObject("TabControl1.TabIndex"), Integer)
		Me.TabControl1.Text = resources.GetString("TabControl1.Text")
		Me.TabControl1.Visible = CType(resources.GetObject("TabControl1.Visible"), Boolean)
		'
		'TabPage1
		'
		Me.TabPage1.AccessibleDescription = resources.GetString("TabPage1.AccessibleDescription")
		Me.TabPage1.AccessibleName = resources.GetString("TabPage1.AccessibleName")
		Me.TabPage1.Anchor = CType(resources.GetObject("TabPage1.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.TabPage1.AutoScroll = CType(resources.GetObject("TabPage1.AutoScroll"), Boolean)
		Me.TabPage1.AutoScrollMargin = CType(resources.GetObject("TabPage1.AutoScrollMargin"), System.Drawing.Size)
		Me.TabPage1.AutoScrollMinSize = CType(resources.GetObject("TabPage1.AutoScrollMinSize"), System.Drawing.Size)
		Me.TabPage1.BackColor = System.Drawing.Color.White
		Me.TabPage1.BackgroundImage = CType(resources.GetObject("TabPage1.BackgroundImage"), System.Drawing.Image)
		Me.TabPage1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.TabPage1.Controls.Add(Me.grpPreferences)
		Me.TabPage1.Controls.Add(Me.grpNotes)
		Me.TabPage1.Controls.Add(Me.grpProjInfo)
		Me.TabPage1.Dock = CType(resources.GetObject("TabPage1.Dock"), System.Windows.Forms.DockStyle)
		Me.TabPage1.Enabled = CType(resources.GetObject("TabPage1.Enabled"), Boolean)
		Me.TabPage1.Font = CType(resources.GetObject("TabPage1.Font"), System.Drawing.Font)
		Me.TabPage1.ImageIndex = CType(resources.GetObject("TabPage1.ImageIndex"), Integer)
		Me.TabPage1.ImeMode = CType(resources.GetObject("TabPage1.ImeMode"), System.Windows.Forms.ImeMode)
		Me.TabPage1.Location = CType(resources.GetObject("TabPage1.Location"), System.Drawing.Point)
		Me.TabPage1.Name = "TabPage1"
		Me.TabPage1.RightToLeft = CType(resources.GetObject("TabPage1.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.TabPage1.Size = CType(resources.GetObject("TabPage1.Size"), System.Drawing.Size)
		Me.TabPage1.TabIndex = CType(resources.GetObject("TabPage1.TabIndex"), Integer)
		Me.TabPage1.Text = resources.GetString("TabPage1.Text")
		Me.TabPage1.ToolTipText = resources.GetString("TabPage1.ToolTipText")
		Me.TabPage1.Visible = CType(resources.GetObject("TabPage1.Visible"), Boolean)
		'
		'grpPreferences
		'
		Me.grpPreferences.AccessibleDescription = resources.GetString("grpPreferences.AccessibleDescription")
		Me.grpPreferences.AccessibleName = resources.GetString("grpPreferences.AccessibleName")
		Me.grpPreferences.Anchor = CType(resources.GetObject("grpPreferences.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.grpPreferences.BackColor = System.Drawing.Color.White
		Me.grpPreferences.BackgroundImage = CType(resources.GetObject("grpPreferences.BackgroundImage"), System.Drawing.Image)
		Me.grpPreferences.Controls.Add(Me.cboUnits)
		Me.grpPreferences.Controls.Add(Me.PictureBox1)
		Me.grpPreferences.Controls.Add(Me.cboTempUnit)
		Me.grpPreferences.Controls.Add(Me.Label2)
		Me.grpPreferences.Controls.Add(Me.lblDefaultDir)
		Me.grpPreferences.Controls.Add(Me.Label1)
		Me.grpPreferences.Controls.Add(Me.PictureBox2)
		Me.grpPreferences.Controls.Add(Me.cboBalChem)
		Me.grpPreferences.Controls.Add(Me.txtCompany)
		Me.grpPreferences.Controls.Add(Me.txtName)
		Me.grpPreferences.Controls.Add(Me.chkDpCalc)
		Me.grpPreferences.Controls.Add(Me.chkSmallComm)
		Me.grpPreferences.Controls.Add(Me.lblUnitSet)
		Me.grpPreferences.Controls.Add(Me.lblBalanceWith)
		Me.grpPreferences.Controls.Add(Me.lblCompany)
		Me.grpPreferences.Controls.Add(Me.lblAnalysisBy)
		Me.grpPreferences.Dock = CType(resources.GetObject("grpPreferences.Dock"), System.Windows.Forms.DockStyle)
		Me.grpPreferences.Enabled = CType(resources.GetObject("grpPreferences.Enabled"), Boolean)
		Me.grpPreferences.Font = CType(resources.GetObject("grpPreferences.Font"), System.Drawing.Font)
		Me.grpPreferences.ForeColor = System.Drawing.Color.Blue
		Me.grpPreferences.ImeMode = CType(resources.GetObject("grpPreferences.ImeMode"), System.Windows.Forms.ImeMode)
		Me.grpPreferences.Location = CType(resources.GetObject("grpPreferences.Location"), System.Drawing.Point)
		Me.grpPreferences.Name = "grpPreferences"
		Me.grpPreferences.RightToLeft = CType(resources.GetObject("grpPreferences.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.grpPreferences.Size = CType(resources.GetObject("grpPreferences.Size"), System.Drawing.Size)
		Me.grpPreferences.TabIndex = CType(resources.GetObject("grpPreferences.TabIndex"), Integer)
		Me.grpPreferences.TabStop = False
		Me.grpPreferences.Text = resources.GetString("grpPreferences.Text")
		Me.grpPreferences.Visible = CType(resources.GetObject("grpPreferences.Visible"), Boolean)
		'
		'cboUnits
		'
		Me.cboUnits.AccessibleDescription = resources.GetString("cboUnits.AccessibleDescription")
		Me.cboUnits.AccessibleName = resources.GetString("cboUnits.AccessibleName")
		Me.cboUnits.Anchor = CType(resources.GetObject("cboUnits.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.cboUnits.BackgroundImage = CType(resources.GetObject("cboUnits.BackgroundImage"), System.Drawing.Image)
		Me.cboUnits.Dock = CType(resources.GetObject("cboUnits.Dock"), System.Windows.Forms.DockStyle)
		Me.cboUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboUnits.Enabled = CType(resources.GetObject("cboUnits.Enabled"), Boolean)
		Me.cboUnits.Font = CType(resources.GetObject("cboUnits.Font"), System.Drawing.Font)
		Me.cboUnits.ImeMode = CType(resources.GetObject("cboUnits.ImeMode"), System.Windows.Forms.ImeMode)
		Me.cboUnits.IntegralHeight = CType(resources.GetObject("cboUnits.IntegralHeight"), Boolean)
		Me.cboUnits.ItemHeight = CType(resources.GetObject("cboUnits.ItemHeight"), Integer)
		Me.cboUnits.Location = CType(resources.GetObject("cboUnits.Location"), System.Drawing.Point)
		Me.cboUnits.MaxDropDownItems = CType(resources.GetObject("cboUnits.MaxDropDownItems"), Integer)
		Me.cboUnits.MaxLength = CType(resources.GetObject("cboUnits.MaxLength"), Integer)
		Me.cboUnits.Name = "cboUnits"
		Me.cboUnits.RightToLeft = CType(resources.GetObject("cboUnits.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.cboUnits.Size = CType(resources.GetObject("cboUnits.Size"), System.Drawing.Size)
		Me.cboUnits.TabIndex = CType(resources.GetObject("cboUnits.TabIndex"), Integer)
		Me.cboUnits.Text = resources.GetString("cboUnits.Text")
		Me.cboUnits.Visible = CType(resources.GetObject("cboUnits.Visible"), Boolean)
		'
		'PictureBox1
		'
		Me.PictureBox1.AccessibleDescription = resources.GetString("PictureBox1.AccessibleDescription")
		Me.PictureBox1.AccessibleName = resources.GetString("PictureBox1.AccessibleName")
		Me.PictureBox1.Anchor = CType(resources.GetObject("PictureBox1.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), System.Drawing.Image)
		Me.PictureBox1.Dock = CType(resources.GetObject("PictureBox1.Dock"), System.Windows.Forms.DockStyle)
		Me.PictureBox1.Enabled = CType(resources.GetObject("PictureBox1.Enabled"), Boolean)
		Me.PictureBox1.Font = CType(resources.GetObject("PictureBox1.Font"), System.Drawing.Font)
		Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
		Me.PictureBox1.ImeMode = CType(resources.GetObject("PictureBox1.ImeMode"), System.Windows.Forms.ImeMode)
		Me.PictureBox1.Location = CType(resources.GetObject("PictureBox1.Location"), System.Drawing.Point)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.RightToLeft = CType(resources.GetObject("PictureBox1.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.PictureBox1.Size = CType(resources.GetObject("PictureBox1.Size"), System.Drawing.Size)
		Me.PictureBox1.SizeMode = CType(resources.GetObject("PictureBox1.SizeMode"), System.Windows.Forms.PictureBoxSizeMode)
		Me.PictureBox1.TabIndex = CType(resources.GetObject("PictureBox1.TabIndex"), Integer)
		Me.PictureBox1.TabStop = False
		Me.PictureBox1.Text = resources.GetString("PictureBox1.Text")
		Me.PictureBox1.Visible = CType(resources.GetObject("PictureBox1.Visible"), Boolean)
		'
		'cboTempUnit
		'
		Me.cboTempUnit.AccessibleDescription = resources.GetString("cboTempUnit.AccessibleDescription")
		Me.cboTempUnit.AccessibleName = resources.GetString("cboTempUnit.AccessibleName")
		Me.cboTempUnit.Anchor = CType(resources.GetObject("cboTempUnit.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.cboTempUnit.BackgroundImage = CType(resources.GetObject("cboTempUnit.BackgroundImage"), System.Drawing.Image)
		Me.cboTempUnit.Dock = CType(resources.GetObject("cboTempUnit.Dock"), System.Windows.Forms.DockStyle)
		Me.cboTempUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboTempUnit.Enabled = CType(resources.GetObject("cboTempUnit.Enabled"), Boolean)
		Me.cboTempUnit.Font = CType(resources.GetObject("cboTempUnit.Font"), System.Drawing.Font)
		Me.cboTempUnit.ImeMode = CType(resources.GetObject("cboTempUnit.ImeMode"), System.Windows.Forms.ImeMode)
		Me.cboTempUnit.IntegralHeight = CType(resources.GetObject("cboTempUnit.IntegralHeight"), Boolean)
		Me.cboTempUnit.ItemHeight = CType(resources.GetObject("cboTempUnit.ItemHeight"), Integer)
		Me.cboTempUnit.Items.AddRange(New Object() {resources.GetString("cboTempUnit.Items"), resources.GetString("cboTempUnit.Items1")})
		Me.cboTempUnit.Location = CType(resources.GetObject("cboTempUnit.Location"), System.Drawing.Point)
		Me.cboTempUnit.MaxDropDownItems = CType(resources.GetObject("cboTempUnit.MaxDropDownItems"), Integer)
		Me.cboTempUnit.MaxLength = CType(resources.GetObject("cboTempUnit.MaxLength"), Integer)
		Me.cboTempUnit.Name = "cboTempUnit"
		Me.cboTempUnit.RightToLeft = CType(resources.GetObject("cboTempUnit.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.cboTempUnit.Size = CType(resources.GetObject("cboTempUnit.Size"), System.Drawing.Size)
		Me.cboTempUnit.TabIndex = CType(resources.GetObject("cboTempUnit.TabIndex"), Integer)
		Me.cboTempUnit.Text = resources.GetString("cboTempUnit.Text")
		Me.cboTempUnit.Visible = CType(resources.GetObject("cboTempUnit.Visible"), Boolean)
		'
		'Label2
		'
		Me.Label2.AccessibleDescription = resources.GetString("Label2.AccessibleDescription")
		Me.Label2.AccessibleName = resources.GetString("Label2.AccessibleName")
		Me.Label2.Anchor = CType(resources.GetObject("Label2.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Label2.AutoSize = CType(resources.GetObject("Label2.AutoSize"), Boolean)
		Me.Label2.Dock = CType(resources.GetObject("Label2.Dock"), System.Windows.Forms.DockStyle)
		Me.Label2.Enabled = CType(resources.GetObject("Label2.Enabled"), Boolean)
		Me.Label2.Font = CType(resources.GetObject("Label2.Font"), System.Drawing.Font)
		Me.Label2.Image = CType(resources.GetObject("Label2.Image"), System.Drawing.Image)
		Me.Label2.ImageAlign = CType(resources.GetObject("Label2.ImageAlign"), System.Drawing.ContentAlignment)
		Me.Label2.ImageIndex = CType(resources.GetObject("Label2.ImageIndex"), Integer)
		Me.Label2.ImeMode = CType(resources.GetObject("Label2.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Label2.Location = CType(resources.GetObject("Label2.Location"), System.Drawing.Point)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = CType(resources.GetObject("Label2.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Label2.Size = CType(resources.GetObject("Label2.Size"), System.Drawing.Size)
		Me.Label2.TabIndex = CType(resources.GetObject("Label2.TabIndex"), Integer)
		Me.Label2.Text = resources.GetString("Label2.Text")
		Me.Label2.TextAlign = CType(resources.GetObject("Label2.TextAlign"), System.Drawing.ContentAlignment)
		Me.Label2.Visible = CType(resources.GetObject("Label2.Visible"), Boolean)
		'
		'lblDefaultDir
		'
		Me.lblDefaultDir.AccessibleDescription = resources.GetString("lblDefaultDir.AccessibleDescription")
		Me.lblDefaultDir.AccessibleName = resources.GetString("lblDefaultDir.AccessibleName")
		Me.lblDefaultDir.Anchor = CType(resources.GetObject("lblDefaultDir.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.lblDefaultDir.AutoSize = CType(resources.GetObject("lblDefaultDir.AutoSize"), Boolean)
		Me.lblDefaultDir.BackColor = System.Drawing.Color.WhiteSmoke
		Me.lblDefaultDir.Dock = CType(resources.GetObject("lblDefaultDir.Dock"), System.Windows.Forms.DockStyle)
		Me.lblDefaultDir.Enabled = CType(resources.GetObject("lblDefaultDir.Enabled"), Boolean)
		Me.lblDefaultDir.Font = CType(resources.GetObject("lblDefaultDir.Font"), System.Drawing.Font)
		Me.lblDefaultDir.ForeColor = System.Drawing.Color.Black
		Me.lblDefaultDir.Image = CType(resources.GetObject("lblDefaultDir.Image"), System.Drawing.Image)
		Me.lblDefaultDir.ImageAlign = CType(resources.GetObject("lblDefaultDir.ImageAlign"), System.Drawing.ContentAlignment)
		Me.lblDefaultDir.ImageIndex = CType(resources.GetObject("lblDefaultDir.ImageIndex"), Integer)
		Me.lblDefaultDir.ImeMode = CType(resources.GetObject("lblDefaultDir.ImeMode"), System.Windows.Forms.ImeMode)
		Me.lblDefaultDir.Location = CType(resources.GetObject("lblDefaultDir.Location"), System.Drawing.Point)
		Me.lblDefaultDir.Name = "lblDefaultDir"
		Me.lblDefaultDir.RightToLeft = CType(resources.GetObject("lblDefaultDir.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.lblDefaultDir.Size = CType(resources.GetObject("lblDefaultDir.Size"), System.Drawing.Size)
		Me.lblDefaultDir.TabIndex = CType(resources.GetObject("lblDefaultDir.TabIndex"), Integer)
		Me.lblDefaultDir.Text = resources.GetString("lblDefaultDir.Text")
		Me.lblDefaultDir.TextAlign = CType(resources.GetObject("lblDefaultDir.TextAlign"), System.Drawing.ContentAlignment)
		Me.lblDefaultDir.Visible = CType(resources.GetObject("lblDefaultDir.Visible"), Boolean)
		'
		'Label1
		'
		Me.Label1.AccessibleDescription = resources.GetString("Label1.AccessibleDescription")
		Me.Label1.AccessibleName = resources.GetString("Label1.AccessibleName")
		Me.Label1.Anchor = CType(resources.GetObject("Label1.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Label1.AutoSize = CType(resources.GetObject("Label1.AutoSize"), Boolean)
		Me.Label1.Dock = CType(resources.GetObject("Label1.Dock"), System.Windows.Forms.DockStyle)
		Me.Label1.Enabled = CType(resources.GetObject("Label1.Enabled"), Boolean)
		Me.Label1.Font = CType(resources.GetObject("Label1.Font"), System.Drawing.Font)
		Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
		Me.Label1.ImageAlign = CType(resources.GetObject("Label1.ImageAlign"), System.Drawing.ContentAlignment)
		Me.Label1.ImageIndex = CType(resources.GetObject("Label1.ImageIndex"), Integer)
		Me.Label1.ImeMode = CType(resources.GetObject("Label1.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Label1.Location = CType(resources.GetObject("Label1.Location"), System.Drawing.Point)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = CType(resources.GetObject("Label1.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Label1.Size = CType(resources.GetObject("Label1.Size"), System.Drawing.Size)
		Me.Label1.TabIndex = CType(resources.GetObject("Label1.TabIndex"), Integer)
		Me.Label1.Text = resources.GetString("Label1.Text")
		Me.Label1.TextAlign = CType(resources.GetObject("Label1.TextAlign"), System.Drawing.ContentAlignment)
		Me.Label1.Visible = CType(resources.GetObject("Label1.Visible"), Boolean)
		'
		'PictureBox2
		'
		Me.PictureBox2.AccessibleDescription = resources.GetString("PictureBox2.AccessibleDescription")
		Me.PictureBox2.AccessibleName = resources.GetString("PictureBox2.AccessibleName")
		Me.PictureBox2.Anchor = CType(resources.GetObject("PictureBox2.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.PictureBox2.BackgroundImage = CType(resources.GetObject("PictureBox2.BackgroundImage"), System.Drawing.Image)
		Me.PictureBox2.Dock = CType(resources.GetObject("PictureBox2.Dock"), System.Windows.Forms.DockStyle)
		Me.PictureBox2.Enabled = CType(resources.GetObject("PictureBox2.Enabled"), Boolean)
		Me.PictureBox2.Font = CType(resources.GetObject("PictureBox2.Font"), System.Drawing.Font)
		Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
		Me.PictureBox2.ImeMode = CType(resources.GetObject("PictureBox2.ImeMode"), System.Windows.Forms.ImeMode)
		Me.PictureBox2.Location = CType(resources.GetObject("PictureBox2.Location"), System.Drawing.Point)
		Me.PictureBox2.Name = "PictureBox2"
		Me.PictureBox2.RightToLeft = CType(resources.GetObject("PictureBox2.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.PictureBox2.Size = CType(resources.GetObject("PictureBox2.Size"), System.Drawing.Size)
		Me.PictureBox2.SizeMode = CType(resources.GetObject("PictureBox2.SizeMode"), System.Windows.Forms.PictureBoxSizeMode)
		Me.PictureBox2.TabIndex = CType(resources.GetObject("PictureBox2.TabIndex"), Integer)
		Me.PictureBox2.TabStop = False
		Me.PictureBox2.Text = resources.GetString("PictureBox2.Text")
		Me.PictureBox2.Visible = CType(resources.GetObject("PictureBox2.Visible"), Boolean)
		'
		'cboBalChem
		'
		Me.cboBalChem.AccessibleDescription = resources.GetString("cboBalChem.AccessibleDescription")
		Me.cboBalChem.AccessibleName = resources.GetString("cboBalChem.AccessibleName")
		Me.cboBalChem.Anchor = CType(resources.GetObject("cboBalChem.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.cboBalChem.BackgroundImage = CType(resources.GetObject("cboBalChem.BackgroundImage"), System.Drawing.Image)
		Me.cboBalChem.Dock = CType(resources.GetObject("cboBalChem.Dock"), System.Windows.Forms.DockStyle)
		Me.cboBalChem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboBalChem.Enabled = CType(resources.GetObject("cboBalChem.Enabled"), Boolean)
		Me.cboBalChem.Font = CType(resources.GetObject("cboBalChem.Font"), System.Drawing.Font)
		Me.cboBalChem.ImeMode = CType(resources.GetObject("cboBalChem.ImeMode"), System.Windows.Forms.ImeMode)
		Me.cboBalChem.IntegralHeight = CType(resources.GetObject("cboBalChem.IntegralHeight"), Boolean)
		Me.cboBalChem.ItemHeight = CType(resources.GetObject("cboBalChem.ItemHeight"), Integer)
		Me.cboBalChem.Items.AddRange(New Object() {resources.GetString("cboBalChem.Items"), resources.GetString("cboBalChem.Items1"), resources.GetString("cboBalChem.Items2")})
		Me.cboBalChem.Location = CType(resources.GetObject("cboBalChem.Location"), System.Drawing.Point)
		Me.cboBalChem.MaxDropDownItems = CType(resources.GetObject("cboBalChem.MaxDropDownItems"), Integer)
		Me.cboBalChem.MaxLength = CType(resources.GetObject("cboBalChem.MaxLength"), Integer)
		Me.cboBalChem.Name = "cboBalChem"
		Me.cboBalChem.RightToLeft = CType(resources.GetObject("cboBalChem.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.cboBalChem.Size = CType(resources.GetObject("cboBalChem.Size"), System.Drawing.Size)
		Me.cboBalChem.TabIndex = CType(resources.GetObject("cboBalChem.TabIndex"), Integer)
		Me.cboBalChem.Text = resources.GetString("cboBalChem.Text")
		Me.cboBalChem.Visible = CType(resources.GetObject("cboBalChem.Visible"), Boolean)
		'
		'txtCompany
		'
		Me.txtCompany.AccessibleDescription = resources.GetString("txtCompany.AccessibleDescription")
		Me.txtCompany.AccessibleName = resources.GetString("txtCompany.AccessibleName")
		Me.txtCompany.Anchor = CType(resources.GetObject("txtCompany.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.txtCompany.AutoSize = CType(resources.GetObject("txtCompany.AutoSize"), Boolean)
		Me.txtCompany.BackgroundImage = CType(resources.GetObject("txtCompany.BackgroundImage"), System.Drawing.Image)
		Me.txtCompany.Dock = CType(resources.GetObject("txtCompany.Dock"), System.Windows.Forms.DockStyle)
		Me.txtCompany.Enabled = CType(resources.GetObject("txtCompany.Enabled"), Boolean)
		Me.txtCompany.Font = CType(resources.GetObject("txtCompany.Font"), System.Drawing.Font)
		Me.txtCompany.ImeMode = CType(resources.GetObject("txtCompany.ImeMode"), System.Windows.Forms.ImeMode)
		Me.txtCompany.Location = CType(resources.GetObject("txtCompany.Location"), System.Drawing.Point)
		Me.txtCompany.MaxLength = CType(resources.GetObject("txtCompany.MaxLength"), Integer)
		Me.txtCompany.Multiline = CType(resources.GetObject("txtCompany.Multiline"), Boolean)
		Me.txtCompany.Name = "txtCompany"
		Me.txtCompany.PasswordChar = CType(resources.GetObject("txtCompany.PasswordChar"), Char)
		Me.txtCompany.RightToLeft = CType(resources.GetObject("txtCompany.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.txtCompany.ScrollBars = CType(resources.GetObject("txtCompany.ScrollBars"), System.Windows.Forms.ScrollBars)
		Me.txtCompany.Size = CType(resources.GetObject("txtCompany.Size"), System.Drawing.Size)
		Me.txtCompany.TabIndex = CType(resources.GetObject("txtCompany.TabIndex"), Integer)
		Me.txtCompany.Text = resources.GetString("txtCompany.Text")
		Me.txtCompany.TextAlign = CType(resources.GetObject("txtCompany.TextAlign"), System.Windows.Forms.HorizontalAlignment)
		Me.txtCompany.Visible = CType(resources.GetObject("txtCompany.Visible"), Boolean)
		Me.txtCompany.WordWrap = CType(resources.GetObject("txtCompany.WordWrap"), Boolean)
		'
		'txtName
		'
		Me.txtName.AccessibleDescription = resources.GetString("txtName.AccessibleDescription")
		Me.txtName.AccessibleName = resources.GetString("txtName.AccessibleName")
		Me.txtName.Anchor = CType(resources.GetObject("txtName.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.txtName.AutoSize = CType(resources.GetObject("txtName.AutoSize"), Boolean)
		Me.txtName.BackgroundImage = CType(resources.GetObject("txtName.BackgroundImage"), System.Drawing.Image)
		Me.txtName.Dock = CType(resources.GetObject("txtName.Dock"), System.Windows.Forms.DockStyle)
		Me.txtName.Enabled = CType(resources.GetObject("txtName.Enabled"), Boolean)
		Me.txtName.Font = CType(resources.GetObject("txtName.Font"), System.Drawing.Font)
		Me.txtName.ImeMode = CType(resources.GetObject("txtName.ImeMode"), System.Windows.Forms.ImeMode)
		Me.txtName.Location = CType(resources.GetObject("txtName.Location"), System.Drawing.Point)
		Me.InitializeComponentPart2()
		Me.InitializeComponentPart3()
		Me.InitializeComponentPart4()
		Me.InitializeComponentPart5()
		Me.InitializeComponentPart6()
		Me.InitializeComponentPart7()
		Me.InitializeComponentPart8()
		Me.InitializeComponentPart9()
		Me.InitializeComponentPart10()
		Me.InitializeComponentPart11()
		Me.InitializeComponentPart12()
		Me.InitializeComponentPart13()
		Me.InitializeComponentPart14()
	End Sub

#End Region

End Class
