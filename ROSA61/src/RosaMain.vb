' Holds the application-wide state and the startup routine, plus a few helpers shared by the rest
' of the program. Main opens a log, sets the thread culture from the registry, and refuses to run
' from a drive root. It then sets file paths and loads the configuration XML into goConfigDB, from
' which every global unit and lookup collection is built, before it shows the welcome and main
' forms. The configuration document must be loaded before any of those collections are built, and
' the log stays open until the main form closes. The helpers remove result files, check a
' temperature against fixed limits, total the membrane area of a pass, and put trace values in
' place of zero calcium, carbonate and bicarbonate concentrations.
Option Strict Off
Option Explicit On

Imports System.Xml

Module RosaMain
	Private Declare Function SHGetFolderPath Lib "shfolder" Alias "SHGetFolderPathA" (ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByVal hToken As Integer, ByVal dwFlags As Integer, ByVal pszPath As String) As Integer
    Const S_OK As Short = 0
    Const S_FALSE As Short = 1
    Const E_INVALIDARG As Integer = &H80070057
	Const CSIDL_FLAG_CREATE As Integer = &H8000
	Const CSIDL_PERSONAL As Short = &H5
	Const SHGFP_TYPE_CURRENT As Short = 0
	Const SHGFP_TYPE_DEFAULT As Short = 1
	Const MAX_PATH As Short = 260
	Public Const MAXTDS As Short = 10000
	''' <summary>
	''' Trace concentration that Main gives to carbonate and bicarbonate, which IniMinimumValues
	''' then writes in place of zero concentrations.
	''' </summary>
	Public Const MIN_P As Double = 0.000001
	Public gvarTcf As Object
	Public gvarBic As Object
	Public gvarCa As Object
	Public gvarPhr As Object
	Public gvarTDSs As Object
	Public gsngITVal As Single
	Public gvarLSIFeed As Object
	Public gvarLSIAdj As Object
	Public gvarLsi As Object
	Public gvarUC As Object
	Public Phs As Object
    Dim i As Short
	Dim j As Short
	Dim k As Short
	Dim iSol As Short
	Dim intConcUnitIdx As Integer
	Dim intAreaUnitIdx As Short
	Dim strConcUnit As String
	Dim strTempUnit As String
	Dim strAVUnit As String
	Dim strBVUnit As String
	Dim strPUnit As String
	Dim strFlowUnit As String
	Dim strAreaUnit As Short
	Dim sMsg As String
	Dim dblTDS As Double
	Dim dblW As Double
	Dim sngConc As Single
	Public bShowWelcome As Boolean
    Public EH As clsErrors			'Error handeling object
    Public WatersT As clsWaterTypes
    Public Const RES_ZEROFLUXMSG As Short = 1101
    ''' <summary>
    ''' Compared with Err.Number to tell whether an error is pending.
    ''' </summary>
    Public Const ERROR_NONE As Integer = 0
	''' <summary>
	''' Celsius limits used by chkTemperature: 0 and 45 bound the normal range, and 65 is the
	''' highest value accepted with only a warning.
	''' </summary>
	Public Const MAX_TEMP As Short = 65
	Public Const MIN_TEMP As Short = 0
	Public Const UPPER_TEMP As Short = 45
	Public Const LOWER_TEMP As Short = 0
    Public Const DB_SELECT As Short = 1
    Public Const DB_CREATE As Short = 2
    Public Const CHEM_BASIC As Short = 0
    Public Const CHEM_ACID As Short = 1
	Public Const HKEY As Integer = &H80000001
	Public Const APPKEY As String = "Software\Dow\ROSA"
    ''' <summary>
    ''' File number from FreeFile. Main opens it and closes it on both the normal path and the error
    ''' path.
    ''' </summary>
    Public LogFile As Integer
    Public gblnUseSameElement As Boolean
    Public gblnGuidelineDetail As Boolean
    Public gblnUPWunits As Boolean
	Public gblnVerboseFlag As Boolean
	Public gintScaleOpn As Integer 'For chem binder
    Public gsngUPWconv As Single
	Public gvarBicAdj As Single
	Public gvarBaFeed As Single
	Public gvarBicRej As Single
	Public gvarCo3Adj As Single
	Public gvarCo3Feed As Single
    Public gvarCo3Rej As Single
	Public gvarCooAdj As Single
	Public gvarCooFeed As Single
	Public gvarCooRej As Single
	Public gvarFFeed As Single
	Public gvarIPBaSO4FeedSat As Single
	Public gvarIPBaSO4RejSat As Single
	Public gvarIPCaF2FeedSat As Single
	Public gvarIPCaF2RejSat As Single
	Public gvarIPCaSO4FeedSat As Single
	Public gvarIPCaSO4RejSat As Single
	Public gvarIPSiO2FeedSat As Single
	Public gvarIPSiO2RejSat As Single
	Public gvarIPSrSO4FeedSat As Single
	Public gvarIPSrSO4RejSat As Single
	Public gvarIsAdj As Single
	Public gvarIsFeed As Single
	Public gvarIsRej As Single
	Public gvarLSiRej As Single
	Public gvarPHADJ As Single
	Public gvarpHRej As Single
	Public gvarSiO2Feed As Single
	Public gvarSrFeed As Single
	Public gvarSulfAcid As Single
	Public gvarSulFeed As Single
	Public gvarTDSAdj As Single
	Public gvarTDSRej As Single
	Public gintMaxNumPasses As Short
    Public gdblTraceCalcium As Double  ' Pick up exclusion action trace calcium value
    Public gdblTraceCarbonate As Double  ' Pick up exclusion action trace carbonate value
    Public gdblTraceBicarbonate As Double  ' Pick up exclusion action trace Bicarbonate value
    Public gblnDWS As Boolean
    Public gstrErrLog As String
    Public gstrINIFile As String	   'path and file name
    Public gstrWorkDb As String
    Public gstrEmptyDB As String
    Public gstrCfgDb As String
    Public gstrCfgDbPswd As String
    Public gstrCfgDbUser As String
    Public gstrDBProvider As String
    Public gblnAutoOpen As Boolean
    Public gstrCompanyName As String
    Public gstrRODCompanyName As String    'Internal Rodi variable for comparison
    Public gstrRodUserName As String
    Public gstrUserName As String
    Public gstrHelpFile As String
    Public gstrResultsFileExt As String
    Public gstrROSAVersion As String
    Public gintMetric As Short
	Public gintUnitSet As Short
	Public gintBalanceChemID As Short
	Public gintLanguage As Short   'display lookups for solute, WatType, units set, intro lab and can choose countries or regions
	Public goWater As cWater
	Public goLans As colDesc			 'lsit of laguages sorted by culture
	Public goUnitSets As colDesc
	Public goBanChems As colDesc
	Public goDosingChems As colDesc
    Public goWaterType As colDesc
	Public goConcUnit As colQty
	Public goFlowUnit As colQty
	Public goPUnit As colQty
	Public goAreaUnit As colQty
	Public goLenUnit As colQty
	Public goAVUnit As colQty
	Public goBVUnit As colQty
	Public goTempUnit As colQty
	Public goProdPLimit As colQty
    Public goPowerUnit As colQty
    Public goSpecificEnergyUnit As colQty
    Public goSpareSalts As colSpareSalts
    Public goElementProd As colDesc
    Public goGLEleProd As colDesc
	''' <summary>
	''' Loaded once in Main from the configuration file; every unit and lookup collection below is
	''' read from it.
	''' </summary>
	Public goConfigDB As XmlDocument  'XML DB File
	Public goProjectFile As XmlDocument ' XML Project File
	Public gdblGLEleRecovery As Double
	Public goRosa As cROSAMain
	

	<STAThread()> _
	Public Sub Main()


        EH = New clsErrors
        On Error GoTo EHandler

        LogFile = FreeFile()	  ' Save LogFile number for modPrint
        ' Output mode truncates the log on each start, so it only ever holds the current run;
        ' shared access lets other readers open it while it is held.
        FileOpen(LogFile, Application.StartupPath & "\Rosa61.log", OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
        PrintLine(LogFile, "ROSA.NET Logfile [" & LogFile & "]")
        PrintLine(LogFile, Now)
        PrintLine(LogFile, "-------------------------------------")
        PrintLine(LogFile, "STARTUP->modRosaMain:Main")
        PrintLine(LogFile, "OS=" & Environment.OSVersion.ToString)
        PrintLine(LogFile, "OS Culture=" & System.Globalization.CultureInfo.CurrentCulture.Name & " " & System.Globalization.CultureInfo.CurrentCulture.EnglishName)
        PrintLine(LogFile, "DBCS=" & System.Windows.Forms.SystemInformation.DbcsEnabled)
        PrintLine(LogFile, "User=" & Environment.UserName)
        PrintLine(LogFile, "Command=" & Environment.CommandLine)
        PrintLine(LogFile, "Version=" & cState.sVersion & " - Released " & cState.sReleaseDate)

        ' Moved down in order to track well before into the ROSA log
        Dim sDefault As String
        sDefault = clsAppRegistry.GetUILanguage()
        ' Both cultures are set: CurrentCulture governs number and date formatting, and
        ' CurrentUICulture governs resource lookup. A registry value that is not a valid culture
        ' name makes the CultureInfo constructor throw, which sends control to EHandler.
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(sDefault)
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(sDefault)

        'Disallow installation on root drive of h:
		Dim iBS As Short, iCmdLine As Short
        Dim sCmdLine As String
		sCmdLine = Application.ExecutablePath
		' Counts every backslash in the executable's full path. Exactly one means
		' the executable sits directly under a drive root, e.g. C:\App.exe.
		For iBS = 0 To sCmdLine.Length - 1
			If sCmdLine.Chars(iBS) = "\" Then iCmdLine = iCmdLine + 1
		Next iBS

		' Chinese (PRC) culture gets its own dialog form and every other culture gets an English
		' message box; End then stops the process at once, so nothing below runs.
		If iCmdLine = 1 Then
			If (System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN") Then
                Dim frmEHCh As New frmInstallErrCh
                frmEHCh.ShowDialog()
            Else
                System.Windows.Forms.MessageBox.Show("Application installed on root drive. Please reinstall in a folder.", sCmdLine, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End If

			End
		End If
        ' The INI and error-log names follow the assembly name, so a renamed executable looks for
        ' differently named files in its startup folder.
        gstrINIFile = Application.StartupPath & "\" & Reflection.Assembly.GetExecutingAssembly.GetName.Name & ".ini"
        gstrErrLog = Application.StartupPath & "\" & Reflection.Assembly.GetExecutingAssembly.GetName.Name & ".log"
        gstrResultsFileExt = "XML"
		gstrWorkDb = ""
        gstrCfgDb = Application.StartupPath & "\ROSACFG.ROSADB"

        ' The help file name carries the file's major version, e.g. major part 6 gives rosa6.chm.
        gstrHelpFile = Application.StartupPath & "\rosa" & FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart & ".chm"

        ' Test if the system enables DWS
        If Not Err.Number = ERROR_NONE Then
            gblnDWS = False
            Err.Clear()
        Else
            gblnDWS = True
        End If

        gdblTraceCarbonate = MIN_P
        gdblTraceBicarbonate = MIN_P
        ' Calcium's trace value, 1e-7, is ten times smaller than the 1e-6 used for carbonate and
        ' bicarbonate.
        gdblTraceCalcium = 0.0000001
        gintMaxNumPasses = 2
        gintBalanceChemID = 1
        ' Initialize Global Declares

        SHELLFOR.GlobalInit()


        goRosa = New cROSAMain
        Dim ConfigDB As New ZipFile
        goConfigDB = New XmlDocument()
        ' Fills goConfigDB from the file at gstrCfgDb. If the version node is missing,
        ' SelectSingleNode returns Nothing and reading InnerText raises an error, which sends
        ' control to EHandler.
        ConfigDB.LoadCFG(goConfigDB, gstrCfgDb)

        cState.sConfigDB = goConfigDB.SelectSingleNode("/dataroot/CFGID/CFGID_Version").InnerText
        PrintLine(LogFile, "ConfigDB=" & cState.sConfigDB)

        ' Each lookup list and unit collection is built from the same configuration document, each
        ' selected by its own type code.
        goUnitSets = goRosa.GetCollectionDataXML(cROSAMain.Typlst.UnitSet, goConfigDB)
        goBanChems = goRosa.GetCollectionDataXML(cROSAMain.Typlst.BalanceChem, goConfigDB)
        goDosingChems = goRosa.GetCollectionDataXML(cROSAMain.Typlst.DosingChem, goConfigDB)
        goElementProd = goRosa.GetCollectionDataXML(cROSAMain.Typlst.ElementProd, goConfigDB)
        goWaterType = goRosa.GetCollectionDataXML(cROSAMain.Typlst.WaterType, goConfigDB)
        goLans = goRosa.GetCollectionDataXML(cROSAMain.Typlst.Language, goConfigDB)

		goFlowUnit = goRosa.GetQtyDataXML(cROSAMain.QtyType.flowunit, goConfigDB)
        goPUnit = goRosa.GetQtyDataXML(cROSAMain.QtyType.PressureUnit, goConfigDB)
		goProdPLimit = goRosa.GetQtyDataXML(cROSAMain.QtyType.PressureLimit, goConfigDB)
		goConcUnit = goRosa.GetQtyDataXML(cROSAMain.QtyType.ConcentrationUnit, goConfigDB)
		goAreaUnit = goRosa.GetQtyDataXML(cROSAMain.QtyType.AreaUnit, goConfigDB)
		goAVUnit = goRosa.GetQtyDataXML(cROSAMain.QtyType.AValueUnit, goConfigDB)
		goBVUnit = goRosa.GetQtyDataXML(cROSAMain.QtyType.BValueUnit, goConfigDB)
		goTempUnit = goRosa.GetQtyDataXML(cROSAMain.QtyType.TemperatureUnit, goConfigDB)
		goLenUnit = goRosa.GetQtyDataXML(cROSAMain.QtyType.LengthUnit, goConfigDB)
        goPowerUnit = goRosa.GetQtyDataXML(cROSAMain.QtyType.PowerUnit, goConfigDB)
        goSpecificEnergyUnit = goRosa.GetQtyDataXML(cROSAMain.QtyType.SpecificEnergyUnit, goConfigDB)
        goSpareSalts = goRosa.GetSpareSaltsXML(goConfigDB)


        ' Autoopen passed in empty work databse name
        Dim OpenEmptyDB As String
        ' Command() returns everything after the executable name, so the whole argument string is
        ' treated as one work-database path. Trim runs first so surrounding spaces don't hide the
        ' quotes, e.g. "C:\p\a.db" becomes C:\p\a.db.
        OpenEmptyDB = Trim(Command())
        If Not OpenEmptyDB = "" Then
            ' Check for leading \"
            If Left(OpenEmptyDB, 1) = """" Then
                OpenEmptyDB = Right(OpenEmptyDB, Len(OpenEmptyDB) - 1) ' Strip first "
            End If

            ' Check for trailing \"
            If Right(OpenEmptyDB, 1) = """" Then
                OpenEmptyDB = Left(OpenEmptyDB, Len(OpenEmptyDB) - 1) ' Strip last "
            End If
            gstrWorkDb = OpenEmptyDB
            gblnAutoOpen = True
        Else
            gblnAutoOpen = False
        End If
        ' Work starts on case 1.
        cState.nCurrentCase = 1

        ' Get user options
        bShowWelcome = clsAppRegistry.GetShowWelcome()
        If bShowWelcome Then
            Dim wg As New frmWelcome
            wg.ShowDialog()
        End If

        ' Create user project directory if this does not exist
        If Not System.IO.Directory.Exists(Application.StartupPath & "\MyProjects") Then System.IO.Directory.CreateDirectory(Application.StartupPath & "\MyProjects")
        If Not System.IO.Directory.Exists(Application.StartupPath & "\WaterLibrary") Then System.IO.Directory.CreateDirectory(Application.StartupPath & "\WaterLibrary")

        PrintLine(LogFile, "modRosaMain:Main completed.")

        ' ShowDialog blocks until the main form closes, so the lines below run only at shutdown.
        Dim o As New frmMain
		o.ShowDialog()

        PrintLine(LogFile, "------------------------------")
        PrintLine(LogFile, Now)
        PrintLine(LogFile, "Closing log file.")
        FileClose(LogFile)
        ' The error manager form is shown after the log is closed.
        If cState.bAbort Then
            Dim frmE As New frmErrorMgr
            frmE.ShowDialog()

        End If
        End
        Exit Sub
EHandler:
        ' The log itself may be what failed to open, so the writes below may fail too. Each On Error
        ' clears Err, so the error is kept and put back for the log.
        Dim lStartErr As Integer = Err.Number, sStartErr As String = Err.Description
        On Error GoTo -1
        On Error Resume Next
        Err.Number = lStartErr
        Err.Description = sStartErr
        ' Records the restored error under this routine's name before the user is pointed to the
        ' log.
        EH.LogError(Err, "modRosaMain:Main")
        MessageBox.Show("Please see log file for error information.", "Startup Error in Main", MessageBoxButtons.OK, MessageBoxIcon.Error)
        PrintLine(LogFile, "------------------------------")
        PrintLine(LogFile, Now)
        PrintLine(LogFile, "Closing LogFile.")
        FileClose(LogFile)
        End
    End Sub

    ''' <summary>
    ''' Deletes the HTML result file and, unless the name already contains ".htm", the XML file
    ''' beside it. For example, run1 removes run1.html and run1.xml, while run1.htm removes only
    ''' run1.htm. Resume Next means a failed delete is skipped without any report.
    ''' </summary>
    Public Sub RmResultFiles(ByVal sFName As String)

        On Error Resume Next

        Dim sFileHtml As String

        'First, remove the html file
        If Trim(sFName) > "" Then
            sFileHtml = getResultHtmlFile(sFName)
            ' Dir returns an empty string when the file does not exist, so Kill only runs on an
            ' existing file.
            If Dir(sFileHtml) > "" Then
                Kill(sFileHtml)
            End If

            'Second, remove xml file if sFName is not .html or .htm file
            If InStrRev(sFName, ".htm", , CompareMethod.Text) = 0 Then
                sFileHtml = sFName & ".xml"
                If Dir(sFileHtml) > "" Then
                    Kill(sFileHtml)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Matches ".htm" anywhere in the name, ignoring case. Report.HTM and a.html come back
    ''' unchanged, while report becomes report.html, so RmResultFiles and any other caller resolve
    ''' the same HTML file.
    ''' </summary>
    Public Function getResultHtmlFile(ByVal sFName As String) As String
        If InStrRev(sFName, ".htm", , CompareMethod.Text) = 0 Then
            getResultHtmlFile = sFName & ".html"
        Else
            getResultHtmlFile = sFName
        End If
    End Function

    ' Test temperature
    Public Function chkTemperature(ByRef dblT As Double, ByVal intTUnit As Short, ByRef blnWarnOnly As Boolean) As String
        Dim minTUpBound As Double
        Dim minTLowBound As Double
        Dim maxTUpBound As Double
        Dim maxTLowBound As Double
        Dim T As Double

        On Error GoTo EHandler

        'Set threshold temp for min and max temperature
        If intTUnit = cROSAMain.TempUnit.Fahrenheit Then
            ' Fahrenheit equivalents of the Celsius limits: 32 matches 0, 113 matches 45, and 149
            ' matches 65.
            minTUpBound = 32
            minTLowBound = 32
            maxTUpBound = 113
            maxTLowBound = 149
        Else
            minTUpBound = LOWER_TEMP
            minTLowBound = LOWER_TEMP
            maxTUpBound = UPPER_TEMP
            maxTLowBound = MAX_TEMP

        End If

        'Check temperature to within min and max temperature
        T = dblT
        ' Both low bounds are equal, so only a temperature exactly at the bound, 0 C or 32 F,
        ' gives TempLow.
        If (T <= minTUpBound) And (T >= minTLowBound) Then
            blnWarnOnly = True 'To warn only
            chkTemperature = "TempLow"
        ElseIf (T < minTLowBound) Then
            blnWarnOnly = False
            dblT = minTUpBound
            chkTemperature = "TempBeyondLimit"
        ElseIf ((T >= maxTUpBound) And (T <= maxTLowBound)) Then
            blnWarnOnly = True
            chkTemperature = "TempHigh"
        ElseIf (T > maxTLowBound) Then
            blnWarnOnly = False 'Not to warn only
            dblT = maxTUpBound
            chkTemperature = "TempBeyondLimit"
        End If
        Exit Function

EHandler:
        EH.LogError(Err, "modRosaMain:chkTemperature")

    End Function


    ' Calculate total area in system pass
    Public Sub CalcTotalAreainPass(ByRef oP As cSystemPass, ByVal iUnitIdx As Short)
        Dim dblTA As Double
        Dim iUnit As Short
        Dim iStage As Short
        Dim iElement As Short
        Dim sUnit As String

        On Error GoTo EHandler

        'Set unit index temporary
        If iUnitIdx = 0 Then
            iUnitIdx = 1
        End If

        ' An index outside 0 to 4 leaves iUnit at 0, and that 0 is passed to getUnitDesc and
        ' ConvertUnit.
        Select Case iUnitIdx
            Case 1, 2
                iUnit = 1

            Case 3, 4
                iUnit = 2

        End Select

        ' Every stage is indexed through PressureVessels.Item(1), so each stage needs at least one
        ' vessel; a stage without one raises an error here and ends in EHandler.
        For iStage = 1 To oP.Stages.Count
            For iElement = 1 To oP.Stages(iStage).PressureVessels.Item(1).Elements.Count
                dblTA = dblTA + oP.Stages.Item(iStage).Num_PVs * oP.Stages.Item(iStage).PressureVessels(1).Elements.Item(iElement).Effective_Surface_Area.Value
            Next iElement
        Next iStage

        oP.TotalArea.Value = dblTA

        If oP.Stages.Count > 0 Then
            If oP.Stages.Item(1).PressureVessels.Item(1).Elements.Count > 0 Then
                ' The source unit is taken from the first element of the first stage, so all
                ' summed areas are taken to be in that unit.
                oP.TotalArea.Unit = oP.Stages.Item(1).PressureVessels.Item(1).Elements.Item(1).Effective_Surface_Area.Unit
                oP.TotalArea.Unit_Index = oP.Stages.Item(1).PressureVessels.Item(1).Elements.Item(1).Effective_Surface_Area.Unit_Index
            End If
        End If

        sUnit = getUnitDesc(iUnit, goAreaUnit)
        ' Converts from the element's unit index to the chosen target index, and the pass then
        ' takes on the target unit's description.
        dblTA = goRosa.ConvertUnit(iUnit, cROSAMain.QtyType.AreaUnit, dblTA, oP.TotalArea.Unit_Index, "modRosaMain:CalcTotalAreainPass")

        'Store the value
        oP.TotalArea.Value = dblTA
        oP.TotalArea.Unit_Index = iUnit
        oP.TotalArea.Unit = sUnit
        Exit Sub

EHandler:
        EH.LogError(Err, "modRosaMain:CalcTotalAreainPass")

    End Sub

    ''' <summary>
    ''' Replaces a concentration of exactly zero for Ca, CO3 and HCO3 with the module's trace
    ''' values, first in every water feed and then in WaterFed. Non-zero values are left as they
    ''' are.
    ''' </summary>
    Public Sub IniMinimumValues(ByRef o As cROSAProjItem)
        Dim iFD As Integer
        Dim iCA As Integer
        Dim [iS] As Integer

        On Error GoTo EHandler

        iFD = o.WaterFeeds.Count

        If iFD = 0 Then
            ' With no feeds, WaterFed is left untouched as well.
            Exit Sub
        End If

        ' Set trace ion values for Trace Ca+,CO3-2 and HCO3- if non exist

        For [iS] = 1 To iFD
            ' fdSoluteIndex finds the solute's position by its code, and that position then
            ' indexes Impurities.
            iCA = o.WaterFeeds.Item([iS]).fdSoluteIndex("CA")
            If o.WaterFeeds.Item([iS]).Impurities.Item(iCA).Concentration.Value = 0 Then
                o.WaterFeeds.Item([iS]).Impurities.Item(iCA).Concentration.Value = RosaMain.gdblTraceCalcium
            End If
            iCA = o.WaterFeeds.Item([iS]).fdSoluteIndex("CO3")
            If o.WaterFeeds.Item([iS]).Impurities.Item(iCA).Concentration.Value = 0 Then
                o.WaterFeeds.Item([iS]).Impurities.Item(iCA).Concentration.Value = RosaMain.gdblTraceCarbonate
            End If
            iCA = o.WaterFeeds.Item([iS]).fdSoluteIndex("HCO3")
            If o.WaterFeeds.Item([iS]).Impurities.Item(iCA).Concentration.Value = 0 Then
                o.WaterFeeds.Item([iS]).Impurities.Item(iCA).Concentration.Value = RosaMain.gdblTraceBicarbonate
            End If
        Next [iS]

        ' WaterFed gets the same three replacements after all the feeds are done.
        iCA = o.WaterFed.fdSoluteIndex("CA")
        If o.WaterFed.Impurities.Item(iCA).Concentration.Value = 0 Then
            o.WaterFed.Impurities.Item(iCA).Concentration.Value = RosaMain.gdblTraceCalcium
        End If
        iCA = o.WaterFed.fdSoluteIndex("CO3")
        If o.WaterFed.Impurities.Item(iCA).Concentration.Value = 0 Then
            o.WaterFed.Impurities.Item(iCA).Concentration.Value = RosaMain.gdblTraceCarbonate
        End If
        iCA = o.WaterFed.fdSoluteIndex("HCO3")
        If o.WaterFed.Impurities.Item(iCA).Concentration.Value = 0 Then
            o.WaterFed.Impurities.Item(iCA).Concentration.Value = RosaMain.gdblTraceBicarbonate
        End If

        Exit Sub

EHandler:
        EH.LogError(Err, "modRosaMain:IniMinimumValues")
    End Sub

End Module
