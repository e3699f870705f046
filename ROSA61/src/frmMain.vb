' Declares the state of the application's main window as one part of a partial form class. It
' holds Friend WithEvents fields for the window's controls, private references to the project,
' drawing and table objects, Boolean flags and text settings. Short, Double and String constants
' give names to grid column positions, option choices, adjustment modes and defaults. Nothing here
' runs on its own: each field holds Nothing, False or zero until it is assigned. Option Explicit
' On makes every variable in this part need a declaration. The Imports let shared members of
' cROSAProject, cAdvancedUnits and System.Math be called without their class names.
Option Explicit On 
Imports ROSA61.cROSAProject
Imports ROSA61.cAdvancedUnits
Imports System.Math

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Friend makes each control reachable from any code in the same assembly. WithEvents lets
    ''' methods bind to its events through Handles clauses, and assigning a different control object
    ''' to one of these fields moves those handlers onto the new object.
    ''' </summary>
    Friend WithEvents tabReport As System.Windows.Forms.TabPage
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents btnDeleteCase As System.Windows.Forms.Button
    Friend WithEvents btnAddCase As System.Windows.Forms.Button
    Friend WithEvents cboBalChem As System.Windows.Forms.ComboBox
    Friend WithEvents txtCompany As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents cboCase As System.Windows.Forms.ComboBox
    Friend WithEvents txtDesignNotes As System.Windows.Forms.TextBox
    Friend WithEvents txtProjectInfo As System.Windows.Forms.TextBox
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents lblSysTempUnit As System.Windows.Forms.Label
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents cboTempUnit As System.Windows.Forms.ComboBox
    Friend WithEvents chkEnterSolutes As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Because the dialog components are fields, each instance keeps properties such as a set
    ''' InitialDirectory, SelectedPath or last FileName between uses.
    ''' </summary>
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblDefaultDir As System.Windows.Forms.Label
    Friend WithEvents txtFeedPct As System.Windows.Forms.TextBox
    Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSysRecoveryData As System.Windows.Forms.Label
    Friend WithEvents cboFeedNo As System.Windows.Forms.ComboBox
    Friend WithEvents lblNFS As System.Windows.Forms.Label
    Friend WithEvents lblTDSUnit As System.Windows.Forms.Label
    Friend WithEvents lblTDS As System.Windows.Forms.Label
    Friend WithEvents cboWater As System.Windows.Forms.ComboBox
    Friend WithEvents txtConfigPermFlux As System.Windows.Forms.TextBox
    Friend WithEvents txtConfigFeedFlow As System.Windows.Forms.TextBox
    Friend WithEvents txtConfigRecovery As System.Windows.Forms.TextBox
    Friend WithEvents txtConfigPermFlow As System.Windows.Forms.TextBox
    Friend WithEvents txtFoulingFactor As System.Windows.Forms.TextBox
    Friend WithEvents chkSameBackPressure As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseSameElement As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnSpecs As System.Windows.Forms.Button
    Friend WithEvents txtFeedPress As System.Windows.Forms.TextBox
    Friend WithEvents lblBoost As System.Windows.Forms.Label
    Friend WithEvents lblFeedPress As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grpStageConfig As System.Windows.Forms.GroupBox
    Friend WithEvents grpPassConfig As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rb1Pass As System.Windows.Forms.RadioButton
    Friend WithEvents rb2Pass As System.Windows.Forms.RadioButton
    Friend WithEvents rbCurrentPass1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCurrentPass2 As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblAdjPh As System.Windows.Forms.Label
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents lblDosingChem As System.Windows.Forms.Label
    Friend WithEvents cboDosingChem As System.Windows.Forms.ComboBox
    Friend WithEvents txtAdjPh As System.Windows.Forms.TextBox
    Friend WithEvents rbNoDegas As System.Windows.Forms.RadioButton
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents rbNoChem As System.Windows.Forms.RadioButton
    Friend WithEvents rbUserAdjPh As System.Windows.Forms.RadioButton
    Friend WithEvents rbIonExch As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents rbAdjFeed As System.Windows.Forms.RadioButton
    Friend WithEvents txtScalingTemp As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtScalingRecovery As System.Windows.Forms.TextBox
    Friend WithEvents lblBalance As System.Windows.Forms.Label
    Friend WithEvents lblAnions As System.Windows.Forms.Label
    Friend WithEvents lblCations As System.Windows.Forms.Label
    Friend WithEvents txtRecircFrom As System.Windows.Forms.TextBox
    Friend WithEvents btnAdjCations As System.Windows.Forms.Button
    Friend WithEvents btnAdjAnions As System.Windows.Forms.Button
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents txtFeedPh As System.Windows.Forms.TextBox
    Friend WithEvents lblFeedFlowUnit As System.Windows.Forms.Label
    Friend WithEvents txtFeedFlow As System.Windows.Forms.TextBox
    Friend WithEvents lblFeedTempUnit As System.Windows.Forms.Label
    Friend WithEvents txtFeedTemp As System.Windows.Forms.TextBox
    Friend WithEvents txtConductivity As System.Windows.Forms.TextBox
    Friend WithEvents btnAdjBoth As System.Windows.Forms.Button
    Friend WithEvents btnAdjCaOrSO4 As System.Windows.Forms.Button
    Friend WithEvents btnAdjNaOrCl As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal, so reading it into a Short or Integer needs a conversion.
    ''' Assigning a Value outside Minimum to Maximum throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents udFeedStreams As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblFNo As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents lblFeedPct As System.Windows.Forms.Label
    Friend WithEvents lblSystemPh As System.Windows.Forms.Label
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents lblSystemTemp As System.Windows.Forms.Label
    Friend WithEvents lblCaLeak As System.Windows.Forms.Label
    Friend WithEvents lblMgLeak As System.Windows.Forms.Label
    ''' <summary>
    ''' MainMenu and MenuItem are the older Windows Forms menu classes, separate from MenuStrip and
    ''' ToolStripMenuItem.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents txtCaLeak As System.Windows.Forms.TextBox
    Friend WithEvents txtMgLeak As System.Windows.Forms.TextBox
    Friend WithEvents lblFeedPH As System.Windows.Forms.Label
    Friend WithEvents lblFeedPctUnit As System.Windows.Forms.Label
    Friend WithEvents cboElements As System.Windows.Forms.ComboBox
    Friend WithEvents lblSysFeedFlowData As System.Windows.Forms.Label
    Friend WithEvents lblSysPermFlowData As System.Windows.Forms.Label
    Friend WithEvents txtFeedTDS As System.Windows.Forms.TextBox
    Friend WithEvents lblPass1ConcFlowUnit As System.Windows.Forms.Label
    Friend WithEvents lblBlendPermFlowUnit As System.Windows.Forms.Label
    ''' <summary>
    ''' StatusBarPanel objects only appear when the owning StatusBar has ShowPanels set to True;
    ''' otherwise the bar shows its single Text.
    ''' </summary>
    Friend WithEvents StatusBarPanel4 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents cboUnits As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtRecircRatio As System.Windows.Forms.TextBox
    Friend WithEvents mnuClose As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cboBoost As System.Windows.Forms.ComboBox
    Friend WithEvents mnuHelpFile As System.Windows.Forms.MenuItem
    Friend WithEvents lblInvalidChar As System.Windows.Forms.Label
    Friend WithEvents lblCalcRecovery As System.Windows.Forms.Label
    Friend WithEvents lblCalcPerm As System.Windows.Forms.Label
    Friend WithEvents grpConfig As System.Windows.Forms.GroupBox
    Friend WithEvents mnuEvaOpenTwo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEvaOpenOne As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEvaNewTwo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEvaNewOne As System.Windows.Forms.MenuItem
    Friend WithEvents cboStageInPass As System.Windows.Forms.ComboBox
    Friend WithEvents lblPermFluxUnit As System.Windows.Forms.Label
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents grpPreferences As System.Windows.Forms.GroupBox
    Friend WithEvents chkDpCalc As System.Windows.Forms.CheckBox
    Friend WithEvents chkSmallComm As System.Windows.Forms.CheckBox
    Friend WithEvents lblUnitSet As System.Windows.Forms.Label
    Friend WithEvents lblBalanceWith As System.Windows.Forms.Label
    Friend WithEvents mnuConvUtil As System.Windows.Forms.MenuItem
    Friend WithEvents lblCompany As System.Windows.Forms.Label
    Friend WithEvents lblAnalysisBy As System.Windows.Forms.Label
    Friend WithEvents grpNotes As System.Windows.Forms.GroupBox
    Friend WithEvents grpProjInfo As System.Windows.Forms.GroupBox
    Friend WithEvents grpFeedParam As System.Windows.Forms.GroupBox
    Friend WithEvents lblFeedFlowRate As System.Windows.Forms.Label
    Friend WithEvents lblFeedTemp As System.Windows.Forms.Label
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents lblCondUnit As System.Windows.Forms.Label
    Friend WithEvents grpChargeBal As System.Windows.Forms.GroupBox
    Friend WithEvents lblWaterType As System.Windows.Forms.Label
    Friend WithEvents lblCase As System.Windows.Forms.Label
    Friend WithEvents mnuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents lblScalingTempUnit As System.Windows.Forms.Label
    Friend WithEvents lblScalingRecoveryUnit As System.Windows.Forms.Label
    Friend WithEvents rbOrigFeed As System.Windows.Forms.RadioButton
    Friend WithEvents lblScalingTemp As System.Windows.Forms.Label
    Friend WithEvents lblScalingRecovery As System.Windows.Forms.Label
    Friend WithEvents grpScalingOpts As System.Windows.Forms.GroupBox
    Friend WithEvents rbCO2Press As System.Windows.Forms.RadioButton
    Friend WithEvents rbPctCarbonRem As System.Windows.Forms.RadioButton
    Friend WithEvents mnuEvaMain As System.Windows.Forms.MenuItem
    Friend WithEvents lblTotalElements As System.Windows.Forms.Label
    Friend WithEvents lblNumElementsPer As System.Windows.Forms.Label
    Friend WithEvents lblNumPressVes As System.Windows.Forms.Label
    Friend WithEvents txtPctDegas As System.Windows.Forms.TextBox
    Friend WithEvents lblBackPressUnit As System.Windows.Forms.Label
    Friend WithEvents lblBackPress As System.Windows.Forms.Label
    Friend WithEvents lblStageInPass As System.Windows.Forms.Label
    Friend WithEvents lblProductName As System.Windows.Forms.Label
    Friend WithEvents lblCfgRecUnit As System.Windows.Forms.Label
    Friend WithEvents lblCfgFeedFlowUnit As System.Windows.Forms.Label
    Friend WithEvents lblCfgPermFlowUnit As System.Windows.Forms.Label
    Friend WithEvents lblCfgPermFlux As System.Windows.Forms.Label
    Friend WithEvents lblCfgFeedFlow As System.Windows.Forms.Label
    ''' <summary>
    ''' This is an ActiveX control wrapped for Windows Forms, so it relies on the underlying COM
    ''' browser component being registered on the machine.
    ''' </summary>
    Friend WithEvents AxWebBrowser1 As AxSHDocVw.AxWebBrowser
    Friend WithEvents lblCfgRecovery As System.Windows.Forms.Label
    Friend WithEvents lblCfgPermFlow As System.Windows.Forms.Label
    Friend WithEvents lblP1 As System.Windows.Forms.Label
    Friend WithEvents lblFF As System.Windows.Forms.Label
    Friend WithEvents lblStagesInPass As System.Windows.Forms.Label
    Friend WithEvents grpRecirc As System.Windows.Forms.GroupBox
    Friend WithEvents chkBlendPerm As System.Windows.Forms.CheckBox
    Friend WithEvents txtBlendPermFlow As System.Windows.Forms.TextBox
    Friend WithEvents txtPumpEff As System.Windows.Forms.TextBox
    Friend WithEvents lblCaLeakUnit As System.Windows.Forms.Label
    Friend WithEvents lblMgLeakUnit As System.Windows.Forms.Label
    Friend WithEvents btnCalcScale As System.Windows.Forms.Button
    Friend WithEvents txtNumElements As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Value must stay between Minimum and Maximum (0 to 100 unless changed). Assigning outside
    ''' that range throws ArgumentOutOfRangeException rather than clamping.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents txtScaleInfo As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtProjectName As System.Windows.Forms.TextBox
    Friend WithEvents lblCationsVal As System.Windows.Forms.Label
    Friend WithEvents txtNumPV As System.Windows.Forms.TextBox
    Friend WithEvents mnuUserData As System.Windows.Forms.MenuItem
    Friend WithEvents lblAnionsVal As System.Windows.Forms.Label
    Friend WithEvents lblBalanceVal As System.Windows.Forms.Label
    ''' <summary>
    ''' Both grids come from a third-party grid library rather than Windows Forms itself, so their
    ''' columns, cell access and events follow that library's API and not DataGridView's.
    ''' </summary>
    Friend WithEvents TDBGridIons As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents TDBGridScaling As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents chkRecirc2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRecirc1 As System.Windows.Forms.CheckBox
    Friend WithEvents txtPass1ConcFlow As System.Windows.Forms.TextBox
    Friend WithEvents txtPass2ConcFlow As System.Windows.Forms.TextBox
    Friend WithEvents lblPass2ConcFlowUnit As System.Windows.Forms.Label
    Friend WithEvents lblSysPermFlow As System.Windows.Forms.Label
    Friend WithEvents lblSysFeedFlow As System.Windows.Forms.Label
    Friend WithEvents mnuFolderOpts As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWelcomeScreen As System.Windows.Forms.MenuItem
    Friend WithEvents lblSysRecovery As System.Windows.Forms.Label
    Friend WithEvents lblConfigFeedPressUnit As System.Windows.Forms.Label
    Friend WithEvents lblPumpPct As System.Windows.Forms.Label
    Friend WithEvents lblPumpEff As System.Windows.Forms.Label
    Friend WithEvents txtOpTemp As System.Windows.Forms.TextBox
    Friend WithEvents lblOpTemp As System.Windows.Forms.Label
    Friend WithEvents lblOpTempUnit As System.Windows.Forms.Label
    Friend WithEvents lblTotalElementsInStage As System.Windows.Forms.Label
    Friend WithEvents txtBackPress As System.Windows.Forms.TextBox
    Friend WithEvents CommandSetMaxPassRecycle As System.Windows.Forms.Button
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents lblCalcFeed As System.Windows.Forms.Label
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents btnWaterLib As System.Windows.Forms.Button
    Friend WithEvents btnSaveWaterProfile As System.Windows.Forms.Button
    Friend WithEvents grpCP As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' A TrackBar together with the nine radio buttons rbCase1 to rbCase9. The TrackBar's Value
    ''' stays between its Minimum and Maximum, and assigning a number outside that range throws.
    ''' </summary>
    Friend WithEvents CaseBar As System.Windows.Forms.TrackBar
    Friend WithEvents rbCase1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCase2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCase3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCase4 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCase5 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCase6 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCase7 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCase8 As System.Windows.Forms.RadioButton
    Friend WithEvents rbCase9 As System.Windows.Forms.RadioButton
    Friend WithEvents lblCase2 As System.Windows.Forms.Label
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents udStagesInPass As System.Windows.Forms.NumericUpDown
    Friend WithEvents mnuSpecialElements As System.Windows.Forms.MenuItem

#Region " Windows Form Designer generated code "

	' Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Private oDrawing As cDrawing
	''' <summary>
	''' As a class-level reference the project object is Nothing until one is created or assigned,
	''' so any member call on it before then throws NullReferenceException.
	''' </summary>
	Private oProject As cROSAProject
    Private IonT As clsIonTable        ' for table of ions used in EVALUATE
    ''' <summary>
    ''' Like IonT above, this table reference starts as Nothing and must be set before its members
    ''' are used.
    ''' </summary>
    Private ScalingT As clsScalingTable

	'Use it to determine if you can load Evaluate
	Private bFormLoaded As Boolean
	''' <summary>
	''' These flags start as False, as every Boolean field in VB does, so a check of bFileOpening or
	''' bCaseChanging before anything sets it reads as not opening and not changing.
	''' </summary>
	Private bFileOpening As Boolean
	Private bCaseChanging As Boolean
	Private bEvaOn As Boolean	'If all components have been loaded
	''' <summary>
	''' The report form reference is Nothing until an instance is assigned to it.
	''' </summary>
	Private ReportForm As frmReport

	''' <summary>
	''' Declared Short: 2000 fits well inside Short's range of -32768 to 32767, and comparing it
	''' with a Double pressure widens it to Double.
	''' </summary>
	Private Const MaxPressure As Short = 2000 '2000 psi was orig. 1200 psi
	''' <summary>
	''' The three codes are single-digit strings, not numbers, so a value tested against them must
	''' also be text. For example, "01" would not match SPEC even though it reads as one.
	''' </summary>
	Const CALC As String = "2"
	Const SPEC As String = "1"
	Const NONE As String = "0"
    ''' <summary>
    ''' Dim at class level makes this field Private. It is separate from the NONE constant and holds
    ''' Nothing until assigned.
    ''' </summary>
    Dim sNone As String
	''' <summary>
	''' The three mbln flags start as False until set.
	''' </summary>
	Private mblnUseSameElement As Boolean
	Private mblnSameBackPressure As Boolean
	Private mblnScaleCalced As Boolean
	Private bDirectClickOnStageCombo As Boolean
	''' <summary>
	''' The String settings from here down start as Nothing, so calling a method on one of them,
	''' such as Trim or Length, before assignment throws NullReferenceException.
	''' </summary>
	Private sBalChem As String
	Private sUnitsID As String
	Private sDir As String
	Private sCompany As String
	Private sName As String
	Private sTemp As String
	Private sReportLanguage As String
	''' <summary>
	''' Starts as False like the other Boolean fields.
	''' </summary>
	Private mblnEnableScaling As Boolean

	'Commonly used scaling parameters
	Dim mstrppMCaCO3() As String
	''' <summary>
	''' Like the array above, this is declared without bounds, so it is Nothing until ReDim or an
	''' assignment gives it elements. Indexing it before then throws NullReferenceException.
	''' </summary>
	Dim mstrEqConc() As String

    ''' <summary>
    ''' Dim at class level makes these four strings Private, and each holds Nothing until assigned.
    ''' </summary>
    Dim mstrBalCatIon As String
    Dim mstrBalAnion As String
    Dim mstrDosingCatIon As String
    Dim mstrDosingAnion As String

	'scaling constants
	Const MCS_TXT_SCALE_PH As Short = 0
	''' <summary>
	''' Together with MCS_TXT_SCALE_PH at 0, these number seven consecutive slots from 0 to 6. A new
	''' entry in this group needs an unused number to stay distinct.
	''' </summary>
	Const MCS_TXT_SCALE_TEMP As Short = 1
	Const MCS_TXT_SCALE_MISC As Short = 2
	Const MCS_TXT_SCALE_RECOVERY As Short = 3
	Const MCS_TXT_SCALE_LSI As Short = 4
	Const MCS_TXT_SCALE_MG_LEAK As Short = 5
	Const MCS_TXT_SCALE_CA_LEAK As Short = 6

	''' <summary>
	''' Three option values from 0 to 2. They share numbers with other groups below
	''' (OPT_SCALE_NO_CHEMICAL is also 0), so a value only has meaning inside its own group.
	''' </summary>
	Const MCC_OPT_NODEGAS As Short = 0
	Const MCC_OPT_PCT_C_REMOVAL As Short = 1
	Const MCC_OPT_PCT_AIR_EQUI As Short = 2

	'GUI
	Const MC_CBO_PASS_NUM As Short = 6
	''' <summary>
	''' Not a contiguous range: 6, 7 and 12 leave gaps, so a loop from MC_CBO_PASS_NUM to
	''' MC_CBO_STAGES_IN_PASS would also visit 8 through 11.
	''' </summary>
	Const MC_CBO_PVS As Short = 7
	Const MC_CBO_STAGES_IN_PASS As Short = 12

	''' <summary>
	''' Two values, 0 and 1. They equal MCC_OPT_NODEGAS and MCC_OPT_PCT_C_REMOVAL numerically, and
	''' all are Short, so passing a constant from the wrong group is not caught by the compiler.
	''' </summary>
	Const CHK_PASS_RECIRC As Short = 0
	Const CHK_STAGE_RECIRC As Short = 1

	''' <summary>
	''' Three values from 0 to 2 for this command group, again overlapping the numbers used by the
	''' other groups.
	''' </summary>
	Const CMD_SCALE_PH As Short = 0
	Const CMD_SCALE_LSI As Short = 1
	Const CMD_SCALE_IONEX As Short = 2

	'Columns for cations/anions datagrid
    ' Make them private members here for correct columns, due to correct CheckATable function
	''' <summary>
	''' This is a count, not a column index. It is one past COL_TOTAL_CONC, so using it as an index
	''' would point past the last column.
	''' </summary>
	Const TOTAL_NUM_FEED_COL As Short = 13

	'Columns for scaling datagrid
	Const COL_SCALE_HEADER As Short = 0
	''' <summary>
	''' The header sits in column 0 and the three data columns follow at 1, 2 and 3. TOTAL_SCALE_COL
	''' is the count of 4, one past COL_SCALE_REJECT, so a column loop runs 0 To TOTAL_SCALE_COL -
	''' 1, and indexing with TOTAL_SCALE_COL itself is out of range.
	''' </summary>
	Const COL_SCALE_FEED As Short = 1
	Const COL_SCALE_ADJUST As Short = 2
	Const COL_SCALE_REJECT As Short = 3
	Const TOTAL_SCALE_COL As Short = 4

	''' <summary>
	''' Three distinct values from 0 to 2 for the scaling treatment choice.
	''' </summary>
	Const OPT_SCALE_NO_CHEMICAL As Short = 0
	Const OPT_SCALE_ADJUST As Short = 1
	Const OPT_SCALE_SOFTENING As Short = 2

    ''' <summary>
    ''' These two reuse 0 and 1, the same numbers as OPT_SCALE_NO_CHEMICAL and OPT_SCALE_ADJUST. A
    ''' stored value does not say which of the two groups it came from, so each group needs its own
    ''' variable.
    ''' </summary>
    Const OPT_SCALE_USE_ORIGINAL As Short = 0
    Const OPT_SCALE_USE_ADJUST As Short = 1

	''' <summary>
	''' Five adjustment modes numbered 0 to 4 with no gaps, so a value outside that range matches
	''' none of them. For example, 5 falls through any Select Case that lists only these.
	''' </summary>
	Const AdjustNaorCl As Short = 0
	Const AdjustCaorSO4 As Short = 1
	Const AdjustCations As Short = 2
	Const AdjustAnions As Short = 3
	Const AdjustBoth As Short = 4
	''' <summary>
	''' A fraction, not a percentage: 0.8 equals 80 percent. A number given as a percentage must be
	''' divided by 100 to compare with it, so 75 becomes 0.75.
	''' </summary>
	Const DEFAULT_PUMP_EFFICIENCY As Double = 0.8
	' A new project has one case of one pass with one stage. The leakages are the values
	' ChkScaleSoftening falls back to. r61.mdb holds the special elements.
	Const DEFAULT_NUM_PASSES As Short = 1
	''' <summary>
	''' Each default count and case number is 1, so the first pass, stage and case are counted from
	''' 1 rather than 0.
	''' </summary>
	Const DEFAULT_NUM_STAGES As Short = 1
	Const DEFAULT_CURRENT_CASE_NUM As Short = 1
	''' <summary>
	''' Declared Double, unlike the Short counts above, so fractional leakages fit: 0.1 for the Ca
	''' leak and 0 for the Mg leak.
	''' </summary>
	Const DEFAULT_SCALE_CA_LEAK As Double = 0.1
	Const DEFAULT_SCALE_MG_LEAK As Double = 0
	''' <summary>
	''' A bare file name with no folder. Used as is, it would resolve against the process's current
	''' directory, so a full path has to be built from it before opening.
	''' </summary>
	Const ROSA_MAIN_DB As String = "r61.mdb"
	''' <summary>
	''' The threshold is 1E-8. A computed 0.000000003 lies below it, while 0.00001 does not.
	''' </summary>
	Const CONST_MINBOOST_PRESS As Double = 0.00000001 ' make sys boost press to 0 if it's rounding weird.  2/16/2009

	''' <summary>
	''' Dim at class level makes this reference Private, and it is Nothing until created. Through a
	''' ResourceManager, GetString returns Nothing for a key that is not found rather than throwing.
	''' </summary>
	Dim rm As Resources.ResourceManager
#End Region
End Class
