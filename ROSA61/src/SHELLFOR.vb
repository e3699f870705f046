Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Module SHELLFOR
	
	'---------------------------------
	'SHELL FROM ROSA MAIN - ROSAMAIN.FRM (30)
	'---------------------------------
	
	'SHELL FROM ROSA RO SIMULATION FORM - FEART050.FRM (31)
	
	'SHELL FROM ROSA MF SIMULATION MULTY FEED NO FEED
	'SHELL FROM ROSA MF SIMULATION TOP FEED ONLY  FEEDTOP.FRM (23)
	'SHELL FROM ROSA MF SIMULATION BOTTOM FEED ONLY FRBotFd.FRM (24)
	'SHELL FROM ROSA MF SIMULATION BOTH FEEDS FRMultyF.FRM (22)
	
	'---------------------------------
	'SHELL FROM ROSA RO MANUFACTURERS DATA - MANUFEED (28)
	'---------------------------------
	
	'SHELL FROM ROSA DATUM POINT RO MODULE - DATUMPNT.FRM (31)
	
	'SHELL FROM ROSA PRINT PREVIEW FEEEDGV.FRM
	'SHELL FROM ROSA GLOBALINITIALIZE - MODROMF
	
	'SHELL FROM ROSA FEET TO METERS RO SYSTEM DATA ENTRY - GARCHEM.FRM
	'----------------------------------------
	
	'SHELL FROM ROSA SELECT REPORT - SELGRID.FRM
	'SOME OF THESE GLOBALS DELETED 9/2004
	
	Public gvarComPac(3) As Double
	Public gvarFeedGPM(3) As Double
	Public gvarFeedTDS(3) As Double
	Public gintExitPress(3) As Boolean
	Public gvarPout(3) As Double
	Public gvarPStart(3) As Double
	Public gvarPStart3 As Double
	Public gvarRecov(3) As Double
	Public gvarSideGPM(3) As Double
	Public gvarSideRatio(3) As Double
	
	'CONSTANTS
	
	Public Const GC_MAX_ARRAY As Short = 6 'array values 0,1,2,3,4,5,6
	Public Const GC_MAX_FEEDS As Short = 3
	
	Public Const GC_MAX_ELEMENT As Short = 8
	Public Const GC_MAX_CATION As Short = 7
	Public Const GC_MAX_ANION As Short = 5
    ''' <summary>
    ''' 7 + 5 + 1 = 13, the same slot as GC_SILICAINDEX, the last ion.
    ''' </summary>
    Public Const GC_MAX_ION As Decimal = GC_MAX_CATION + GC_MAX_ANION + 1
	
	Public Const GC_MAX_WATER_CLASS As Short = 7
	Public Const GC_NA_IDX As Short = 3
	Public Const GC_MG_IDX As Short = 4
	Public Const GC_CA_IDX As Short = 5
	Public Const GC_SR_IDX As Short = 6
	Public Const GC_BA_IDX As Short = 7
	Public Const GC_BIC_IDX As Short = 8
	Public Const GC_CL_IDX As Short = 10
	Public Const GC_F_IDX As Short = 11
	Public Const GC_SO4_IDX As Short = 12
	Public Const GC_SILICAINDEX As Short = 13 'last one on ion list
	Public Const MC_LANGRCSIZE As Short = 700
	
	Public gblnResizingUD As Boolean 'RCALCEN4 88-89
	
	'FLAG TO SHOW THAT LOADING ROSA FORM AUTODESIGN
	Public gblnAutoDesFlag As Boolean
	
	'BALANCING 89-90
	Public gvarAcidAdd As Double 'moles of acid added
	Public gvarBarPSI As Double 'psi/bar
	Public gvarChlorAddToBalance As Double
	Public gvarChloride As Double
	
	Public gvarPflow2 As Double
	Public gvarPflow3 As Double
	
	Public gvarRecovery As Double 'General Recovery
	
	Public gvarSodium As Double
	
	Public gvarPHfeed As Double
	Public gvarFeedtemp As Double 'RCALCEN4 90
	Public gvarSodiumAddToBalance As Double 'moles of sodium added to balance add please see charge balance sheet.
	Public gvarM3dGPD As Double 'used to convert ro run opt from gal to m3
	Public gvarM3hGPM As Double 'General Gallons Per Minute in m3/hr
	Public gblnResizingLR As Boolean 'RCALCEN4 -- if form resize
	Public gvarSaltReject As Boolean 'salt rejection general
	Public gvarSaltRejFac As Double 'salt rejection general
	Public gintPrintElectric As Boolean
	'FLAG TO SHOW IF PRINTING ELECTRIC COST
	Public gvarPumpEff As Double 'PUMP EFF % CHEM CALC & OPTI
	Public gvarElectricCost As Double 'EXPRESSED IN $kwH GENERAL EXPRESSED IN $kwH
	Public gblnConverge As Boolean
	Public gvarCaCO3PerIon(13) As Object
	'function of the Z current days Carb.mdb table mdb stuct
	
	Public gblnValidIons As Boolean
	'FALSE IS PPM CONC
	Public gintConcUnits As Integer
	
    'MAX MEMBRAINS LESS 1
    Public gintMaxMembrains As Short
    ''' <summary>
    ''' Element rows 0 to 6 (GC_MAX_ELEMENT - 2) by passes 0 to 3. GlobalInit fills passes 1 to 3
    ''' only.
    ''' </summary>
    Public gvarMemIndex(GC_MAX_ELEMENT - 2, 3) As Double
    Public gvarA(GC_MAX_ELEMENT - 2, 3) As Double
    Public gvarB(GC_MAX_ELEMENT - 2, 3) As Double
    Public gvarLeak(GC_MAX_ELEMENT - 2, 3) As Double
    Public gvarElArea(GC_MAX_ELEMENT - 2, 3) As Double
    Public gstrElSizeArr(GC_MAX_ELEMENT - 2, 3) As String
    Public gvarDPCoef(GC_MAX_ELEMENT - 2, 3) As Double
    Public gvarDPExp(GC_MAX_ELEMENT - 2, 3) As Double
    Public gstrMEMTYPEARR(GC_MAX_ELEMENT - 2, 3) As String
    Public gstrMemTypeCode(GC_MAX_ELEMENT - 2, 3) As String
    Public gintNumEle(GC_MAX_ELEMENT - 2, 3) As Integer
    Public gintTubes(GC_MAX_ELEMENT - 2, 3) As Integer
    Public gvarAreaTot(3) As Double
    Public gintElTot(GC_MAX_ELEMENT - 2, 3) As Integer
    Public gvarBoost(GC_MAX_ELEMENT - 2, 3) As Double
    Public gvarCircGPM(GC_MAX_ELEMENT - 2, 3) As Double
    Public gvarCircRat(GC_MAX_ELEMENT - 2, 3) As Double
    Public gintCircFrom(GC_MAX_ELEMENT - 2, 3) As Integer

    Public glngPassNum As Integer

    'ADD RECIRC OPTION 1 ORG 0 AD
    Public gintRecircOption As Integer
    Public gvarBicFeed As Double
    Public gvarCaFeed As Double
    Public gvarTDSSum As Double '7/22/94
    Public gintScaleCalcOk As Boolean
    Public gintScaleUseHCl As Boolean
    Public gintScaleCalcPerformed As Boolean
    Public gintSoftwater As Boolean
    '''''MULTIPLE FEED BEG
    Public gvarMFFeedCon(GC_MAX_ION, GC_MAX_FEEDS) As Double
    '(x,1)->x 2-> mg/l 3-> meq/l 4 -> ppb
    Public gintMFWaType(GC_MAX_FEEDS) As Double
    Public gvarMFFeedTDS(GC_MAX_FEEDS) As Double
    Public gvarMFphfeed(GC_MAX_FEEDS) As Double
    Public gvarMFfeedtemp(GC_MAX_FEEDS) As Double
    Public gvarMFFeedGPM(GC_MAX_FEEDS) As Double
    Public gvarMFFeedPress(GC_MAX_FEEDS) As Double
    Public gvarMFPercentOfTot(GC_MAX_FEEDS) As Double
    Public gvarMFTempPH(GC_MAX_FEEDS) As Object
    '''''MULTIPLE FEED END
    'DELTA P & BAR FACTOR BEG
    Public gvarBFac30(7, 5) As Double
    Public gvarBFac90(7, 5) As Double
    Public gvarBFac70(7, 5) As Double
    '4/95 (THIS IS MGD PER SQ FOOT) MEETS AVG LIMIT OF CALCIUMSULFATE 130% SI
    Public gvarMaxFlux(3, GC_MAX_WATER_CLASS) As Double 'SEAWATER,BRACKISH,CONVENTIONAL (2 in 4.0)
    'MAX FEED ION'S MG/L WORST CASE ASTM D3739-85
    Public gvarMaxFeed(3, GC_MAX_WATER_CLASS) As Double 'SEAWATER,BRACKISH,CONVENTIONAL (three)
    Public gvarMaxRec(GC_MAX_WATER_CLASS) As Double
    Public gstrWaterType(GC_MAX_WATER_CLASS) As String
    Public gintWaType(3) As Integer
    Public gstrConcUnitsName As String
    Public gstrJon(13) As Object
    Public gvarFeedC(GC_MAX_ION, 1) As Double
    Public gvarFeedEKV(GC_MAX_ION, 1) As Double
    Public gvarFeedCon(GC_MAX_ION) As Double
    'AZURE MEMBRANE DESIGN VARIABLES
    Public gvarMaxFd As Integer
    Public gintSysResult As Integer
    Public gvarPermFlow(3) As Double
    Public gblnDataChanged As Boolean 'REPORTS 1/22/01
    Public gstrCurrentFileName As String 'CURRENT FILE NAME
    'FOR FEET2ME FORM
    Public gvarUFeedTemp
    Public gvarUFeedCon
    'FOR FEET2ME FORM
    Public gvarOrgBx(1) As Double
    Public gintNumArray(3) As Integer
    'EH ERROR CODE; Used in TestProg and ZZROSA31
    Public gintIncludeIons As Integer
    Public gintIncludeScaling As Integer

    Public gintBackP(3) As Boolean
    Public gintBooster(3) As Boolean
    Public gintRecirc(3) As Boolean
    Public gintFeedPress(3) As Integer
    Public glngNumberOfPasses As Long
    Public gstrPreparedDate As String
    Public gstrPreparedFor As String
    Public gstrDatum As String
    Public gstrMemType(1) As String
    Public gstrElSize(1) As String
    Public gvarAx(1) As Double
    Public gvarBx(1) As Double
    Public gvarLeke(1) As Double
    Public gvarArea(1) As Double
    Public gvarDPC(1) As Double
    Public gvarDPE(1) As Double
    Public gstrMemCode(1) As String
    Public gvarFluxFactor(1) As Double
    Public gvarFlowFactor(1) As Double
    
    Sub GlobalInit()
        On Error GoTo error_handler
        
        Dim filenum As Short 'FILE NUMBER
        Dim datasetr As Short 'INDEXES
        Dim DataSetc As Short 'INDEXES
        
        filenum = FreeFile
        ' Every read below is sequential and unkeyed. The order and types of the FileGet calls
        ' must match the layout of Rosa.bin exactly, or every later value is read from the wrong
        ' offset.
        FileOpen(filenum, System.Windows.Forms.Application.StartupPath & "\Rosa.bin", OpenMode.Binary, OpenAccess.Default)
        gstrDatum = GetString(filenum)
         
        datasetr = 0
        ' Fills rows 0 to 6 and columns 0 to 4 of each (7, 5) table. Row 7 and column 5 are not
        ' read.
        Do 'VDAT SHELLFOR 3-3-95
            DataSetc = 0
            Do
                FileGet(filenum, gvarBFac30(datasetr, DataSetc))
                DataSetc = DataSetc + 1
            Loop Until DataSetc > 4
            datasetr = datasetr + 1
        Loop Until datasetr > 6
        ' The tables are stored in the order 30, 90, 70, not in numeric order.
        datasetr = 0
        Do
            DataSetc = 0
            Do
                FileGet(filenum, gvarBFac90(datasetr, DataSetc))
                DataSetc = DataSetc + 1
            Loop Until DataSetc > 4
            datasetr = datasetr + 1
        Loop Until datasetr > 6
        datasetr = 0
        Do
            DataSetc = 0
            Do
                FileGet(filenum, gvarBFac70(datasetr, DataSetc))
                DataSetc = DataSetc + 1
            Loop Until DataSetc > 4
            datasetr = datasetr + 1
        Loop Until datasetr > 6
        datasetr = 0
        Do 'CA CO3 PER ION IN 1mg/L
            gstrJon(datasetr) = GetString(filenum)
            ' Read as an Object rather than a fixed-width Double, so its stored form differs from
            ' the Double reads around it.
            FileGetObject(filenum, gvarCaCO3PerIon(datasetr))
            datasetr = datasetr + 1
        Loop Until datasetr > 12
        ' Three values per water class (0 to 6) are read into the first index, so these tables are
        ' filled column by column. Class 7 is not read.
        datasetr = 0
        Do 'MGD PER SQ FOOT
            DataSetc = 0
            Do
                FileGet(filenum, gvarMaxFlux(DataSetc, datasetr))
                DataSetc = DataSetc + 1
            Loop Until DataSetc > 2
            DataSetc = 0
            Do 'MAX FEED ION'S MG/L
                FileGet(filenum, gvarMaxFeed(DataSetc, datasetr))
                DataSetc = DataSetc + 1
            Loop Until DataSetc > 2
            FileGet(filenum, gvarMaxRec(datasetr))
            gstrWaterType(datasetr) = GetString(filenum)
            datasetr = datasetr + 1
        Loop Until datasetr > 6
        ' Number of membrane records that follow in the file.
        FileGet(filenum, gintMaxMembrains)
        ' Forces at least 1 so the ReDim bounds are at least 1 and the entry-1 defaults further
        ' down stay within range.
        If gintMaxMembrains <= 0 Then gintMaxMembrains = 1
        ReDim gstrMemType(gintMaxMembrains)
        ReDim gstrElSize(gintMaxMembrains)
        ReDim gvarAx(gintMaxMembrains)
        ReDim gvarBx(gintMaxMembrains)
        ReDim gvarOrgBx(gintMaxMembrains)
        ReDim gvarLeke(gintMaxMembrains)
        ReDim gvarArea(gintMaxMembrains)
        ReDim gvarDPC(gintMaxMembrains)
        ReDim gvarDPE(gintMaxMembrains)
        ReDim gstrMemCode(gintMaxMembrains)
        ReDim gvarFluxFactor(gintMaxMembrains)
        ReDim gvarFlowFactor(gintMaxMembrains)
        ' Records fill 0 to gintMaxMembrains - 1. The last slot of each ReDim array is not read.
        For datasetr = 0 To gintMaxMembrains - 1
            gstrMemType(datasetr) = GetString(filenum)
            ' A stored type of "BW", ignoring surrounding spaces, is renamed to "TW".
            If Trim(gstrMemType(datasetr)) = "BW" Then gstrMemType(datasetr) = "TW"
            gstrElSize(datasetr) = GetString(filenum)
            FileGet(filenum, gvarAx(datasetr))
            FileGet(filenum, gvarBx(datasetr))
            FileGet(filenum, gvarLeke(datasetr))
            FileGet(filenum, gvarArea(datasetr))
            FileGet(filenum, gvarDPC(datasetr))
            FileGet(filenum, gvarDPE(datasetr))
            gstrMemCode(datasetr) = GetString(filenum)
            FileGet(filenum, gvarFluxFactor(datasetr))
            FileGet(filenum, gvarFlowFactor(datasetr))
        Next datasetr
        
        FileClose(filenum)
        gintSysResult = 0 'SYSTEM = VDAT VALUE NOT TRUE FALSE  2-12-95
        ' The pass column for the gvarFeedEKV and gvarFeedC clears below. Those arrays only have
        ' columns 0 and 1.
        glngPassNum = 1
        gintRecircOption = 1
        ' Set to 7, one past the classes 0 to 6 that are loaded from the file.
        gintWaType(1) = GC_MAX_WATER_CLASS
        gintWaType(2) = 1
        gintWaType(3) = 1
        gblnValidIons = False
        gintConcUnits = 1
        gvarMaxFd = 1
        For datasetr = 0 To GC_MAX_FEEDS
            gintMFWaType(datasetr) = 1
            gvarMFFeedTDS(datasetr) = 0 'TOTAL DISSOLVED SOLUIDS
            gvarMFphfeed(datasetr) = 7.6# 'ph of feed FEED
            gvarMFfeedtemp(datasetr) = 25#
            gvarMFFeedGPM(datasetr) = 0
            gvarMFFeedPress(datasetr) = 0
            gvarMFPercentOfTot(datasetr) = 0
        Next datasetr
        gvarFeedTDS(1) = 2000 'TOTAL DISSOLVED SOLUIDS
        gvarFeedTDS(2) = 0 'TOTAL DISSOLVED SOLUIDS
        gvarFeedTDS(3) = 0 'TOTAL DISSOLVED SOLUIDS
        gvarPHfeed = 7.6# 'ph of feed
        gvarFeedtemp = 25
        gvarSodiumAddToBalance = 0
        gvarChlorAddToBalance = 0
        gvarChloride = 0
        gvarSodium = 0
        gvarAcidAdd = 0
        ' With GC_NA_IDX = 3 and GC_MAX_ION = 13, this clears ions 2 to 11 and feed columns 1 to
        ' 2.
        For datasetr = GC_NA_IDX - 1 To GC_MAX_ION - 2
            gvarFeedEKV(datasetr, glngPassNum) = 0
            gvarFeedC(datasetr, glngPassNum) = 0
            gvarFeedCon(datasetr) = 0
            For DataSetc = 1 To GC_MAX_FEEDS - 1
                gvarMFFeedCon(datasetr, DataSetc) = 0
            Next DataSetc
        Next datasetr
        gblnConverge = True 'CONVERGED = VDAT VALUES NOT CONVERGED
        ' Current system date in VB DateString form, mm-dd-yyyy.
        gstrPreparedDate = DateString
        gstrPreparedFor = ""
        gvarRecovery = 15
        gvarRecov(1) = 15
        gvarRecov(2) = 90
        gvarRecov(3) = 95
        gvarPermFlow(1) = 0.2
        gvarPermFlow(2) = 0
        gvarPermFlow(3) = 0
        ' Feed = permeate / recovery % * 100. For pass 1, 0.2 / 15 * 100 is about 1.333. Passes 2
        ' and 3 come out 0 because their permeate is 0. The recoveries set just above are
        ' non-zero, so there is no division by zero.
        gvarFeedGPM(1) = gvarPermFlow(1) / gvarRecov(1) * 100
        gvarFeedGPM(2) = gvarPermFlow(2) / gvarRecov(2) * 100
        gvarFeedGPM(3) = gvarPermFlow(3) / gvarRecov(3) * 100
        gvarComPac(1) = 0.85
        gvarComPac(2) = 0.9
        gvarComPac(3) = 0.98
        gintFeedPress(1) = 0
        gintFeedPress(2) = 0
        gintFeedPress(3) = 0
        gvarPStart(1) = 0
        gvarPStart(2) = 0
        gvarPStart(3) = 0
        gvarPflow2 = 0
        gvarPflow3 = 0
        gvarPStart3 = 0
        gintExitPress(1) = False
        gintExitPress(2) = False
        gintExitPress(3) = False
        gvarPout(1) = 0
        gvarPout(2) = 0
        gvarPout(3) = 0
        gvarSideGPM(1) = 0
        gvarSideGPM(2) = 0
        gvarSideGPM(3) = 0
        gvarSideRatio(1) = 0
        gvarSideRatio(2) = 0
        gvarSideRatio(3) = 0
        gintBooster(1) = False
        gintBooster(2) = False
        gintBooster(3) = False
        gintBackP(1) = False
        gintBackP(2) = False
        gintBackP(3) = False
        gintRecirc(1) = False
        gintRecirc(2) = False
        gintRecirc(3) = False
        gintNumArray(1) = 1
        gintNumArray(2) = 1
        gintNumArray(3) = 1
        gvarAreaTot(1) = 0
        gvarAreaTot(2) = 0
        gvarAreaTot(3) = 0
        ' Uses the global pass counter as the loop variable, so it is set back to 3 when the loop
        ' ends.
        For glngPassNum = 1 To 3
            For datasetr = 0 To GC_MAX_ELEMENT - 2 'INITIALIZE ARRAY TO ZERO
                gintTubes(datasetr, glngPassNum) = 1
                gintNumEle(datasetr, glngPassNum) = 1
                gvarMemIndex(datasetr, glngPassNum) = 1
                ' Every element slot starts from membrane entry 1, not entry 0.
                gvarA(datasetr, glngPassNum) = gvarAx(1) 'gvarAx is an array
                gvarB(datasetr, glngPassNum) = gvarBx(1)
                gvarLeak(datasetr, glngPassNum) = gvarLeke(1)
                gvarElArea(datasetr, glngPassNum) = gvarArea(1)
                gstrElSizeArr(datasetr, glngPassNum) = gstrElSize(1)
                gvarDPCoef(datasetr, glngPassNum) = gvarDPC(1)
                gvarDPExp(datasetr, glngPassNum) = gvarDPE(1)
                gstrMEMTYPEARR(datasetr, glngPassNum) = gstrMemType(1)
                gstrMemTypeCode(datasetr, glngPassNum) = gstrMemCode(1)
                ' With 1 tube and 1 element per row, each pass gets 7 times gvarArea(1), one for
                ' each of rows 0 to 6.
                gvarAreaTot(glngPassNum) = gvarAreaTot(glngPassNum) + gintTubes(datasetr, glngPassNum) * gintNumEle(datasetr, glngPassNum) * gvarElArea(datasetr, glngPassNum)
                gintElTot(datasetr, glngPassNum) = gintTubes(datasetr, glngPassNum) * gintNumEle(datasetr, glngPassNum)
                gvarBoost(datasetr, glngPassNum) = 0
                gvarCircGPM(datasetr, glngPassNum) = 0
                gvarCircRat(datasetr, glngPassNum) = 0
                gintCircFrom(datasetr, glngPassNum) = 0
            Next datasetr
        Next glngPassNum
        glngPassNum = 3
        gvarBicFeed = 0.001 'MAY 2000 TEST BALANCE IMP - DOSE
        gvarCaFeed = 0.001
        gvarTDSSum = 2000 'MAY 2000 TEST BALANCE IMP - DOSE
        ' Runs only after the feed values above are assigned. Moving it earlier would run it on
        ' the values those lines replace.
        RosaMain.ScaleChangeTemp() 'MAY 2000 TEST BALANCE IMP - DOSE
        gintScaleCalcOk = False 'MAY 2000 TEST BALANCE IMP - DOSE
        gintScaleUseHCl = False
        gintScaleCalcPerformed = False
        gintSoftwater = False
        glngNumberOfPasses = 1
        gintIncludeIons = 1 'MSTSCHEM TEST PROG
        gintIncludeScaling = 1 'MSTSCHEM TEST PROG
        gvarSaltReject = False 'MSTSCHEM TEST PROG 'SALT REJECTION GENERAL
        gvarSaltRejFac = 1 'MSTSCHEM TEST PROG
        gintPrintElectric = False 'FLAG TO SHOW IF PRINTING ELECTRIC COST
        gvarPumpEff = 75 'PUMP EFF % CHEM CALC & OPTI
        gvarElectricCost = 7 'EXPRESSED IN $kwH GENERAL EXPRESSED IN $kwH
        gblnAutoDesFlag = False
        Exit Sub
      
' Any failure while reading logs the error and leaves every default after that point unset.
error_handler: 
        RosaMain.EH.LogError(Err, "modShellFor:GlobalInit")
        FileClose(filenum)
        Exit Sub
    End Sub
    
    ''' <summary>
    ''' Reads a string stored as a Short byte count followed by that many bytes, each XORed with
    ''' &amp;HF0 before becoming a character. A count of 0 gives "". The bytes fill slots 1 to
    ''' Count, so slot 0 of bytTemp is never used.
    ''' </summary>
    Function GetString(ByVal f As Short) As String
        Dim index As Short
        Dim Count As Short
        Dim strtemp As String
        Dim bytTemp() As Byte
        FileGet(f, Count)
        If Count = 0 Then
            strtemp = ""
        Else
            strtemp = Space(Count)
            ReDim bytTemp(Count)
            For index = 1 To Count Step 1
                FileGet(f, bytTemp(index))
                bytTemp(index) = bytTemp(index) Xor CByte(&HF0S)
                Mid(strtemp, index, 1) = Chr(bytTemp(index))
            Next index
        End If
        GetString = strtemp
    End Function
    
    ''' <summary>
    ''' Formats a to the width of the format string f. A result ending in "." has the dot swapped
    ''' for a space, so the length is unchanged. Shorter results are padded with spaces on the left.
    ''' Longer ones keep only their rightmost Len(f) characters. Example: fmt(5, "###0.0") gives
    ''' "5.0", 3 short of 6, so it returns "   5.0".
    ''' </summary>
    Function fmt(ByVal a As Object, ByRef f As String) As String
        ' changed lvar from variant 7/23/94
        Dim lvar As String
        Dim scnt As Short
        ' The result is always cut or padded to Len(f), so columns line up in fixed-width text.
        lvar = Format(a, f)
        'Fix kludgey Format function
        If Right(lvar, 1) = "." Then lvar = Left(lvar, Len(lvar) - 1) & " "
        scnt = Len(f) - Len(lvar)
        If scnt > 0 Then
            lvar = Space(scnt) & lvar
        ElseIf scnt < 0 Then 
            lvar = Right(lvar, Len(lvar) + scnt)
        End If
        fmt = lvar
    End Function
End Module
