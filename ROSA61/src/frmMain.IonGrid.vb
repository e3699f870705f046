' Fills and maintains the ion and scaling grids on the main form's feed-water tab.
' LoadIonConc2Grid is the entry point. It picks the water to show, builds a new IonT table, binds
' it to TDBGridIons and refreshes the TDS and cation/anion balance labels. It then hands off to
' LoadCalIonConc2Grid, which clears and refills the table with mg/l, meq/l and ppm CaCO3 values,
' and to LoadTotalIons, which fills the total-concentration column. LoadScalingConc2Grid builds a
' separate ScalingT table comparing feed, adjusted and rejected water. Both loaders set the shared
' mblnEnableScaling flag from carbonate and TDS totals, and grid edits flow back through
' TDBGridIons_AfterColUpdate.
Option Strict Off
Option Explicit On

Imports System.io
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Core
Imports Microsoft.VBE.Interop
Imports VBIDE = Microsoft.VBE.Interop

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Zero-based column positions in IonT's table. The AddRow calls in this file pass their values
	''' in this same order, and TDBGridIons_AfterColUpdate compares e.ColIndex against these
	''' numbers, so reordering them alone would route edits to the wrong branch.
	''' </summary>
	Private Const COL_MAT_ID As Short = 0
	Private Const COL_MAT_NAME As Short = 1
	Private Const COL_CHARGE As Short = 2
	Private Const COL_MAT_CONC As Short = 3
	Private Const COL_MAT_PPM_CACO3 As Short = 4
	Private Const COL_CONC_UNIT As Short = 5
	Private Const COL_MAT_CONC_MEGL As Short = 6
	Private Const COL_CA_FACTOR As Short = 7
	Private Const COL_MAT_WM As Short = 8
	Private Const COL_MAT_EQWM As Short = 9
	Private Const COL_MAT_ION_STRENGTH As Short = 10
	Private Const COL_MAT_BALANCED_CONC As Short = 11
	Private Const COL_TOTAL_CONC As Short = 12
	'Code added for multi-language.

    Private Sub LoadIonConc2Grid(ByRef o As cWater)
        ' Any error jumps to EH, which logs it under this method's name and skips every remaining
        ' step, including the caption, width and scaling-flag updates.
        On Error GoTo EH
        Dim nIons, i, ScalingRows, UnionRows, nCol As Short
        Dim o2use As cWater
        Dim str_mg_per_l, strCaFactor, sWM As String
        Dim sTemp As String
        sTemp = ""
        str_mg_per_l = ""
        Dim sDefaultConc As String = ""

        '-----------------------------------------------------------'
		'Determine the number of rows to be displayed in the grid
		'ScalingRows - half rows in the scaling grid
		'UnionRows - union number of ions in current case and
		'target case.
		'-----------------------------------------------------------'
		For i = 1 To o.Impurities.Count
			' Counts only impurities flagged DataEntry = 1, since those are the only ones that get
			' a grid row.
			If o.Impurities.Item(i).Component.DataEntry = 1 Then nIons = nIons + 1
		Next 
		For i = 1 To oProject.Item(nCurrentCase).WaterFed.Impurities.Count
			' The same count for the current case's blended feed water. The larger of the two
			' sizes the save arrays below.
			If oProject.Item(nCurrentCase).WaterFed.Impurities.Item(i).Component.DataEntry = 1 Then ScalingRows = ScalingRows + 1
		Next 
		' IIf evaluates both branches and returns Object; with Option Strict Off it narrows
		' silently to Short. Example: 9 ions in o and 11 in the feed give UnionRows = 11.
		UnionRows = IIf(ScalingRows < nIons, nIons, ScalingRows)
		'Number of total grid columns
		nCol = 13
		' LoadCalIonConc2Grid writes the ppm CaCO3 and meq/l text into these arrays so the values
		' can be saved with the project file.
		ReDim mstrppMCaCO3(UnionRows)
		ReDim mstrEqConc(UnionRows)

		' A fresh table on every call, with its Locale set to the UI culture so the table's
		' culture-dependent behaviour follows the user's settings.
		IonT = New clsIonTable
        IonT.IonTable.Locale = System.Globalization.CultureInfo.CurrentCulture

		' The passed water is used when it has impurities; otherwise the current case's feed water
		' is used. o2use is also what LoadCalIonConc2Grid receives later, so both passes describe
		' the same water.
		If o.Impurities.Count > 0 Then
			o2use = o
	    Else
            o2use = oProject.Item(nCurrentCase).WaterFed
        End If

        Dim sName As String
		For i = 1 To o2use.Impurities.Count
            If o2use.Impurities.Item(i).Component.DataEntry = 1 Then
                ' H3BO3 is labelled as boron. Other ions use C_Name, or under zh-CN a resource
                ' string keyed by Short_Name.
                If Trim(o2use.Impurities.Item(i).Component.Short_Name) = "H3BO3" Then
                    sName = "Boron(B)"
                Else
                    sName = o2use.Impurities.Item(i).Component.C_Name
                    If (System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN") Then
                        sName = rm.GetString(o2use.Impurities.Item(i).Component.Short_Name)
                    End If
                End If
                Dim nCharge As Single = o2use.Impurities.Item(i).Component.Charge
                Dim nWaterFed_Adjusted As Single = CSng(o2use.Impurities.Item(i).Concentration.Unit)
                Dim nEquivWM As Single
                Dim nMW As Single = CSng(o2use.Impurities.Item(i).Component.WM.Value)
                If o2use.Impurities.Item(i).Component.Charge <> 0 Then
                    ' Equivalent weight is WM divided by the absolute charge. For example, WM
                    ' 40.08 with charge 2 gives 20.04, shown as "20.04". A neutral solute gets -1
                    ' and then "N/A".
                    nEquivWM = CSng(o2use.Impurities.Item(i).Component.WM.Value / System.Math.Abs(o2use.Impurities.Item(i).Component.Charge))
                Else 'o.Impurities.Item(i).Component.Charge = 0
                    nEquivWM = -1
                End If

                If nEquivWM > 0 Then
                    sWM = VB.Format(nEquivWM, "#0.0###")
                Else
                    sWM = "N/A"
                End If

                Dim nIS As Single = o2use.Impurities.Item(i).Ion_Strength_Factor

                ' A zero CaCO3 factor is shown as blank rather than "0.00".
                If o2use.Impurities.Item(i).CACO3_Factor <> 0 Then
                    strCaFactor = VB.Format(o2use.Impurities.Item(i).CACO3_Factor, "#0.00")
                Else
                    strCaFactor = ""
                End If
                Dim nBalanceConc As Single = o2use.Impurities.Item(i).Balance_Conc.Value
                ' These rows carry a zero mg/l value and blank text columns. They are the first
                ' content bound to the grid, and LoadCalIonConc2Grid clears and rebuilds them
                ' below.
                IonT.AddRow(o2use.Impurities.Item(i).Component.ID, sName.Trim, nCharge, 0, sTemp, nWaterFed_Adjusted, str_mg_per_l, strCaFactor, nMW, sWM, nIS, nBalanceConc, sDefaultConc)
            End If
        Next

		'UPGRADE_WARNING: Couldn't resolve default property of object TDBGridIons.DataSource. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		TDBGridIons.DataSource = IonT.IonTable
		' When ions are entered directly, the mixture is recalculated first and the TDS shown is
		' the fraction-weighted sum from FeedsTDSSum. Otherwise the feed water's stored TDS is
		' shown.
		If oProject.Item(nCurrentCase).EnterIons Then
			oProject.Item(nCurrentCase).CalWaterMixture("frmMain:LoadIonConc2Grid")
			ShowFeedTDS("LoadIonConc2Grid", FeedsTDSSum())
		Else
			ShowFeedTDS("LoadIonConc2Grid", oProject.Item(nCurrentCase).WaterFed.TDS.Value)
		End If

        ' Refreshes the cation/anion totals and the balance buttons before the table is rebuilt.
        DisplayConcSum()
        ' Clears IonT's table and refills it with computed mg/l, meq/l and ppm CaCO3 values for
        ' the same water.
        LoadCalIonConc2Grid(o2use, "LoadIonConc2Grid")

        ' The return is the sum over all feed impurities, including ones without a grid row. It
        ' decides the scaling state at the end of this method.
        Dim dblTotalIons As Double = LoadTotalIons()

        ' Captions are set only for en-US and zh-CN. Any other culture keeps whatever captions the
        ' grid already has.
        If (System.Globalization.CultureInfo.CurrentCulture.Name = "en-US") Then
            TDBGridIons.Columns("COL_MAT_NAME").Caption = "Ions"
            TDBGridIons.Columns("COL_MAT_CONC").Caption = "mg/l"
            TDBGridIons.Columns("COL_MAT_PPM_CACO3").Caption = "ppm CaCO3"
            TDBGridIons.Columns("COL_MAT_CONC_MEGL").Caption = "meq/l"
            TDBGridIons.Columns("COL_TOTAL_CONC").Caption = "Total Conc.(mg/l)"
        End If

        If (System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN") Then
            If Not rm Is Nothing Then
                TDBGridIons.Columns("COL_MAT_NAME").Caption = rm.GetString("Ions")
                TDBGridIons.Columns("COL_TOTAL_CONC").Caption = rm.GetString("TotalConc")
            Else
                TDBGridIons.Columns("COL_MAT_NAME").Caption = "Ions"
                TDBGridIons.Columns("COL_TOTAL_CONC").Caption = "Total Conc.(mg/l)"
            End If
            TDBGridIons.Columns("COL_MAT_CONC").Caption = "mg/l"
            TDBGridIons.Columns("COL_MAT_PPM_CACO3").Caption = "ppm CaCO3"
            TDBGridIons.Columns("COL_MAT_CONC_MEGL").Caption = "meq/l"
        End If

        ' Widths scale with the grid. For example, a 400-pixel grid gives the name column 105.44,
        ' converted to 105 under Option Strict Off, and both mg/l and meq/l columns 54.52,
        ' converted to 55.
        TDBGridIons.Splits(0).DisplayColumns("COL_MAT_NAME").Width = TDBGridIons.Width * 0.2636
        TDBGridIons.Splits(0).DisplayColumns("COL_MAT_CONC").Width = TDBGridIons.Width * 0.1363
        TDBGridIons.Splits(0).DisplayColumns("COL_MAT_CONC_MEGL").Width = TDBGridIons.Width * 0.1363
        TDBGridIons.Splits(0).DisplayColumns("COL_MAT_PPM_CACO3").AutoSize()
        TDBGridIons.Splits(0).DisplayColumns("COL_TOTAL_CONC").AutoSize()

        TDBGridIons.Splits(0).DisplayColumns("COL_MAT_CONC").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
        TDBGridIons.Splits(0).DisplayColumns("COL_MAT_CONC_MEGL").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
        TDBGridIons.Splits(0).DisplayColumns("COL_MAT_PPM_CACO3").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far
        TDBGridIons.Splits(0).DisplayColumns("COL_TOTAL_CONC").Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far

        ' Eight columns stay in the bound table but are hidden. Only name, mg/l, ppm CaCO3, meq/l
        ' and total remain visible (5 + 8 = 13 columns).
        TDBGridIons.Splits(0).DisplayColumns("COL_MAT_ID").Visible = False
        TDBGridIons.Splits(0).DisplayColumns("COL_CHARGE").Visible = False
        TDBGridIons.Splits(0).DisplayColumns("COL_MAT_WM").Visible = False
        TDBGridIons.Splits(0).DisplayColumns("COL_MAT_BALANCED_CONC").Visible = False
        TDBGridIons.Splits(0).DisplayColumns("COL_CA_FACTOR").Visible = False
        TDBGridIons.Splits(0).DisplayColumns("COL_CONC_UNIT").Visible = False
        TDBGridIons.Splits(0).DisplayColumns("COL_MAT_EQWM").Visible = False
        TDBGridIons.Splits(0).DisplayColumns("COL_MAT_ION_STRENGTH").Visible = False

        ' With no ions at all, scaling is disabled and the ion-entry controls are switched off
        ' through Ctls4EnterIons. Otherwise ChkScaling decides from carbonate and the TDS text
        ' box.
        If dblTotalIons = 0 Then
            mblnEnableScaling = False
            Ctls4EnterIons(False, "LoadIonConc2Grid")
        Else

            mblnEnableScaling = ChkScaling()
        End If

        Exit Sub
EH:
        EH.LogError(Err, "frmMain:LoadIonConc2Grid")
    End Sub

    ''' <summary>
    ''' Replaces the feed's ion list with an NaCl-only composition for a given TDS. Concentrations
    ''' are reset, minimum values are applied, and then sodium and chloride are set.
    ''' </summary>
    Private Sub LoadIonsFromTDS(ByVal dblT As Double)
        On Error GoTo EH
        Dim dblNa, dblCl As Double
        Dim Na, Cl As Short

        oProject.Item(nCurrentCase).WaterFed.ResetWaterConc()
        Na = oProject.Item(nCurrentCase).WaterFed.fdSoluteIndex("Na")
        Cl = oProject.Item(nCurrentCase).WaterFed.fdSoluteIndex("Cl")
        Call RosaMain.IniMinimumValues(oProject.Item(nCurrentCase))
        ' A TDS of zero or less leaves the water at its reset and minimum values.
        If dblT > 0 Then
            ' The two ratios sum to one (22.99 + 35.453 = 58.443), so sodium plus chloride equals
            ' the TDS. For example, 1000 gives Na about 393.37 and Cl about 606.63.
            dblNa = dblT * 22.99 / 58.443
            dblCl = dblT * 35.453 / 58.443
            oProject.Item(nCurrentCase).WaterFed.Impurities.Item(Na).Concentration.Value = dblNa
            oProject.Item(nCurrentCase).WaterFed.Impurities.Item(Cl).Concentration.Value = dblCl
        End If
        Exit Sub
EH:
        EH.LogError(Err, "frmMain:LoadIonsFromTDS")
    End Sub

    ''' <summary>
    ''' Rebuilds the scaling table as rows of one property with feed, adjusted and rejected values
    ''' side by side. Values absent from the adjusted or rejected water show "n.a.".
    ''' </summary>
    Private Sub LoadScalingConc2Grid(ByRef o As cROSAProjItem, ByVal sFrom As String)
        'Note: calibration source water does not contain HCO3, CO3 and CO2.
        'Instead, the software treats them as "added NaHCO3, Na2CO3 and CO2 to
        'reach equilibration values".

        On Error GoTo EH

        ' Clearing first stops rows from piling up across repeated loads.
        ScalingT.ScalingTable.Clear()

        ' Every row passes "0" as its fifth value.
        ScalingT.AddRow("pH", VB.Format(o.WaterFed.pH, "0.0#"), VB.Format(o.Fed_Adjusted.pH, "0.0#"), VB.Format(o.Fed_Rejected.pH, "0.0#"), CStr(0))

        ScalingT.AddRow("LSI", VB.Format(o.WaterFed.Lsi, "0.000"), VB.Format(o.Fed_Adjusted.Lsi, "0.000"), VB.Format(o.Fed_Rejected.Lsi, "0.000"), CStr(0))

        Dim c As String
        Dim sSDIU As String

        c = "Stiff & Davis Index"
        If (System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN") Then
            c = rm.GetString("SDI") & "(" & sSDIU & ")"
        End If
        ScalingT.AddRow(c, VB.Format(o.WaterFed.StiffDavis, "0.000"), VB.Format(o.Fed_Adjusted.StiffDavis, "0.000"), VB.Format(o.Fed_Rejected.StiffDavis, "0.000"), CStr(0))

        Dim strScaling_TDS_U As String
        strScaling_TDS_U = oProject.Item(nCurrentCase).WaterFed.TDS.Unit

        c = "TDS (" & strScaling_TDS_U & ")"
        If (System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN") Then
            c = rm.GetString("TDS") & " (" & strScaling_TDS_U & ")"
        End If
        ScalingT.AddRow(c, RosaMain.getFormatedNum(o.WaterFed.TDS.Value), RosaMain.getFormatedNum(o.Fed_Adjusted.TDS.Value), RosaMain.getFormatedNum(o.Fed_Rejected.TDS.Value), CStr(0))

        c = "Ionic Strength (molal)"
        If (System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN") Then
            c = rm.GetString("IonicStrength")
        End If
        ScalingT.AddRow(c, VB.Format(o.WaterFed.IonStrength, "0.000"), VB.Format(o.Fed_Adjusted.IonStrength, "0.000"), VB.Format(o.Fed_Rejected.IonStrength, "0.000"), CStr(0))

        Dim idx_HCO3_Feed, idx_Adj, idx_Rej As Short
        Dim TotalCarbonate As Double
        Dim strFeed_HCO3, strAdj_HCO3, strRej_HCO3, strTemp As String

        'HCO3
        idx_HCO3_Feed = o.WaterFed.fdSoluteIndex("HCO3")
        strFeed_HCO3 = VB.Format(o.WaterFed.Impurities.Item(idx_HCO3_Feed).Concentration.Value, "0.000")

        ' Only the feed's HCO3 and CO3 feed TotalCarbonate. Adjusted and rejected values do not
        ' affect the scaling flag set at the end.
        TotalCarbonate = TotalCarbonate + o.WaterFed.Impurities.Item(idx_HCO3_Feed).Concentration.Value

        idx_Adj = o.Fed_Adjusted.fdSoluteIndex("HCO3")
        ' fdSoluteIndex returning 0 or less is treated as "solute not present", and the cell shows
        ' "n.a.".
        If idx_Adj > 0 Then
            strAdj_HCO3 = VB.Format(o.Fed_Adjusted.Impurities.Item(idx_Adj).Concentration.Value, "0.000")
        Else
            strAdj_HCO3 = "n.a."
        End If

        idx_Rej = o.Fed_Rejected.fdSoluteIndex("HCO3")
        If idx_Rej > 0 Then
            strRej_HCO3 = VB.Format(o.Fed_Rejected.Impurities.Item(idx_Rej).Concentration.Value, "0.000")
        Else
            strRej_HCO3 = "n.a."
        End If

        ScalingT.AddRow("HCO3 (mg/l)", strFeed_HCO3, strAdj_HCO3, strRej_HCO3, CStr(0))

        'CO2
        strFeed_HCO3 = VB.Format(o.WaterFed.Equi_CO2 * 44, "0.000")
        ' Equi_CO2 is multiplied by 44 to give the mg/l in the row label. The feed value is always
        ' formatted, but adjusted or rejected values of zero or less show "n.a.".
        If o.Fed_Adjusted.Equi_CO2 > 0 Then
            strAdj_HCO3 = VB.Format(o.Fed_Adjusted.Equi_CO2 * 44, "0.000")
        Else
            strAdj_HCO3 = "n.a."
        End If

        If o.Fed_Rejected.Equi_CO2 > 0 Then
            strRej_HCO3 = VB.Format(o.Fed_Rejected.Equi_CO2 * 44, "0.000")
        Else
            strRej_HCO3 = "n.a."
        End If

        strTemp = "CO2 (mg/l)"
        ScalingT.AddRow(strTemp, strFeed_HCO3, strAdj_HCO3, strRej_HCO3, CStr(0))

        'CO3
        'UPGRADE_WARNING: Couldn't resolve default property of object Find method. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        idx_HCO3_Feed = o.WaterFed.fdSoluteIndex("CO3")
        ' CO3 rows read Balance_Conc, not Concentration as the HCO3 rows do.
        strFeed_HCO3 = VB.Format(o.WaterFed.Impurities.Item(idx_HCO3_Feed).Balance_Conc.Value, "0.000")

        TotalCarbonate = TotalCarbonate + o.WaterFed.Impurities.Item(idx_HCO3_Feed).Balance_Conc.Value

        idx_Adj = o.Fed_Adjusted.fdSoluteIndex("CO3")
        If idx_Adj > 0 Then
            strAdj_HCO3 = VB.Format(o.Fed_Adjusted.Impurities.Item(idx_Adj).Balance_Conc.Value, "0.000")
        Else
            strAdj_HCO3 = "n.a."
        End If

        idx_Rej = o.Fed_Rejected.fdSoluteIndex("CO3")
        If idx_Rej > 0 Then
            strRej_HCO3 = VB.Format(o.Fed_Rejected.Impurities.Item(idx_Rej).Balance_Conc.Value, "0.000")
        Else
            strRej_HCO3 = "n.a."
        End If

        strTemp = "CO3 (mg/l)"
        ScalingT.AddRow(strTemp, strFeed_HCO3, strAdj_HCO3, strRej_HCO3, CStr(0))

        Dim idxChem As Short
        Dim strSLChemName As String
        Dim strTemp_FBC, strTemp_F, strTemp_FC As String

        'Saturated chemicals
        For idxChem = 1 To o.WaterFed.SaturatedChems.Count
            ' The loop runs over the feed's saturated chemicals. Adjusted or rejected water with
            ' fewer entries gets "n.a." for the surplus positions, matched by index rather than by
            ' name.
            strSLChemName = oProject.Item(nCurrentCase).WaterFed.SaturatedChems.Item(idxChem).Component.C_Name

            If (System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN") Then
                ' Under zh-CN only the English word "Saturation" inside the chemical name is
                ' swapped for its resource string.
                strTemp = strSLChemName.Replace("Saturation", rm.GetString("Saturation"))
                strSLChemName = strTemp
            End If

            'Feed
            strTemp_FBC = RosaMain.getFormatedNum(o.WaterFed.SaturatedChems.Item(idxChem).Equiv_Conc.Value)
            'Adjusted
            If idxChem <= o.Fed_Adjusted.SaturatedChems.Count Then
                strTemp_F = RosaMain.getFormatedNum(o.Fed_Adjusted.SaturatedChems.Item(idxChem).Equiv_Conc.Value)
            Else
                strTemp_F = "n.a."
            End If

            'Rejected
            If idxChem <= o.Fed_Rejected.SaturatedChems.Count Then
                strTemp_FC = RosaMain.getFormatedNum(o.Fed_Rejected.SaturatedChems.Item(idxChem).Equiv_Conc.Value)
            Else
                strTemp_FC = "n.a."
            End If
            ScalingT.AddRow(strSLChemName, strTemp_FBC, strTemp_F, strTemp_FC, CStr(0))
        Next

        ' Scaling needs carbonate in the feed here and also ChkScaling's own checks across all
        ' feed streams and the TDS box.
        If TotalCarbonate > 0 Then
            mblnEnableScaling = ChkScaling()
        Else
            mblnEnableScaling = False
        End If

        ' Caption refresh runs only when the whole table built without error.
        ShwSDI_LSICaption(o)
        Exit Sub
EH:
        EH.LogError(Err, "frmMain:LoadScalingConc2Grid")
    End Sub

    Private Sub CalcMixTemp(ByRef o As cROSAProjItem)
        On Error GoTo EH

        Dim i As Short
        Dim sum As Double

        ' With no feed streams, temperatures are left untouched.
        If o.WaterFeeds.Count > 0 Then
            
            For i = 1 To o.WaterFeeds.Count
                ' A fraction-weighted sum. For example, feeds at 20 and 30 degrees with fractions
                ' 0.6 and 0.4 give 12 + 12 = 24.
                sum = sum + (o.WaterFeeds.Item(i).Temperature.Value * o.WaterFeeds.Item(i).Feeding_Fraction)
            Next

            ' The mixed value goes to the shared dTemperature and to the feed water. It is copied
            ' to the adjusted water only after UpdateTemperatures has run.
            dTemperature = sum

            o.WaterFed.Temperature.Value = sum
            UpdateTemperatures("CalcMixTemp")

            o.Fed_Adjusted.Temperature.Value = o.WaterFed.Temperature.Value
        End If

        Exit Sub
EH:
        EH.LogError(Err, "frmMain:CalcMixTemp")
    End Sub

    ''' <summary>
    ''' Walks the current case's feed streams and accumulates TDS times feeding fraction into the
    ''' return value. On error the value accumulated so far is returned after logging.
    ''' </summary>
    Private Function FeedsTDSSum() As Double
        On Error GoTo EH
        Dim i As Short
        For i = 1 To oProject.Item(nCurrentCase).WaterFeeds.Count
            ' A zero feeding fraction is replaced by 1 and written back into the feed stream
            ' itself, not only used for this sum.
            If oProject.Item(nCurrentCase).WaterFeeds.Item(i).Feeding_Fraction = 0 Then oProject.Item(nCurrentCase).WaterFeeds.Item(i).Feeding_Fraction = 1
            oProject.Item(nCurrentCase).WaterFeeds.Item(i).TDS.Value = 0
            FeedsTDSSum = FeedsTDSSum + oProject.Item(nCurrentCase).WaterFeeds.Item(i).TDS.Value * oProject.Item(nCurrentCase).WaterFeeds.Item(i).Feeding_Fraction
        Next
        Exit Function
EH:
        EH.LogError(Err, "frmMain:FeedsTDSSum")
    End Function


    ''' <summary>
    ''' Locks or unlocks the three editable concentration columns together, so mg/l, ppm CaCO3 and
    ''' meq/l entry always share one state.
    ''' </summary>
    Private Sub LockIonColumns(ByVal blnLocked As Boolean, ByVal color As System.Drawing.Color)
        TDBGridIons.Splits(0).DisplayColumns("COL_MAT_PPM_CACO3").Locked = blnLocked
        TDBGridIons.Splits(0).DisplayColumns("COL_MAT_CONC").Locked = blnLocked
        TDBGridIons.Splits(0).DisplayColumns("COL_MAT_CONC_MEGL").Locked = blnLocked
    End Sub

    ''' <summary>
    ''' Returns True only when the feed streams hold some HCO3 or CO3 and the feed TDS text box
    ''' holds a positive number.
    ''' </summary>
    Private Function ChkScaling() As Boolean
        On Error GoTo EH

        Dim dblCarbonate As Double
        Dim i, j As Short

        For i = 1 To oProject.Item(nCurrentCase).WaterFeeds.Count
            j = oProject.Item(nCurrentCase).WaterFeeds.Item(i).fdSoluteIndex("HCO3")
            ' Carbonate is totalled across every feed stream, not only the current one.
            dblCarbonate = dblCarbonate + oProject.Item(nCurrentCase).WaterFeeds.Item(i).Impurities.Item(j).Concentration.Value
            j = oProject.Item(nCurrentCase).WaterFeeds.Item(i).fdSoluteIndex("CO3")
            dblCarbonate = dblCarbonate + oProject.Item(nCurrentCase).WaterFeeds.Item(i).Impurities.Item(j).Concentration.Value
        Next

        ' VB's And evaluates both sides, so the CDbl conversion sits in a nested If, where it runs
        ' only once IsNumeric has accepted the text.
        If dblCarbonate > 0 And IsNumeric(txtFeedTDS.Text) Then
            If CDbl(txtFeedTDS.Text) > 0 Then
                ChkScaling = True
            Else
                ChkScaling = False
            End If
        Else
            ChkScaling = False
        End If

        Exit Function
EH:
        EH.LogError(Err, "frmMain:ChkScaling")
    End Function

    ''' <summary>
    ''' Shows cation, anion and balance totals for the current feed stream and sets the balance
    ''' buttons' captions and enabled state.
    ''' </summary>
    Private Sub DisplayConcSum()
        On Error GoTo EH
        Dim dblCat, dblAnion As Double
        
        ' A zero feed index is replaced by 1 and stays 1 afterwards, since nCurrentFeed is shared.
        If nCurrentFeed = 0 Then nCurrentFeed = 1
        dblCat = oProject.Item(nCurrentCase).WaterFeeds.Item(nCurrentFeed).TotalCations
        dblAnion = oProject.Item(nCurrentCase).WaterFeeds.Item(nCurrentFeed).TotalAnions
        lblCationsVal.Text = VB.Format(dblCat, "0.00")
        lblAnionsVal.Text = VB.Format(dblAnion, "0.00")
        lblBalanceVal.Text = VB.Format(dblCat - dblAnion, "0.00")

        ' Rounding to four decimals treats tiny imbalances as balanced. For example, 5.00004 minus
        ' 5.0 rounds to 0 and disables all five buttons.
        If System.Math.Round(dblCat - dblAnion, 4) = 0 Then
            btnAdjNaOrCl.Enabled = False
            btnAdjCaOrSO4.Enabled = False
            btnAdjCations.Enabled = False
            btnAdjAnions.Enabled = False
            btnAdjBoth.Enabled = False
        Else
            If (System.Globalization.CultureInfo.CurrentCulture.Name = "en-US") Then
                ' Excess cations call for adding anions. For example, 5.2 against 4.8 meq/l shows
                ' a balance of 0.40 and the captions "Add Chloride" and "Add Sulfate".
                If dblCat > dblAnion Then
                    btnAdjNaOrCl.Text = "Add Chloride"
                    btnAdjCaOrSO4.Text = "Add Sulfate"
                Else
                    btnAdjNaOrCl.Text = "Add Sodium"
                    btnAdjCaOrSO4.Text = "Add Calcium"
                End If
            End If

            If (System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN") Then
                If dblCat > dblAnion Then
                    btnAdjNaOrCl.Text = rm.GetString("AddChloride")
                    btnAdjCaOrSO4.Text = rm.GetString("AddSulfate")
                Else
                    btnAdjNaOrCl.Text = rm.GetString("AddSodium")
                    btnAdjCaOrSO4.Text = rm.GetString("AddCalcium")
                End If
            End If
            btnAdjNaOrCl.Enabled = True
            btnAdjCaOrSO4.Enabled = True
            ' Proportional adjustment needs both totals above 0.001. Otherwise only the single-ion
            ' buttons stay enabled.
            If dblCat > 0.001 And dblAnion > 0.001 Then
                btnAdjCations.Enabled = True
                btnAdjAnions.Enabled = True
                btnAdjBoth.Enabled = True
            Else
                btnAdjCations.Enabled = False
                btnAdjAnions.Enabled = False
                btnAdjBoth.Enabled = False
            End If
        End If
        
        Exit Sub
EH:
        EH.LogError(Err, "frmMain:DisplayConcSum")
    End Sub

    ''' <summary>
    ''' Recomputes each data-entry ion's mg/l, meq/l and ppm CaCO3 from the water's concentrations
    ''' and rebuilds IonT's table row by row.
    ''' </summary>
    Private Sub LoadCalIonConc2Grid(ByRef o As cWater, ByVal sFrom As String)
        'First argument, o, is used to set equivalent concentration based on 
        'their molecular weight and balance concentration if any. 
        On Error GoTo EH

        Dim nIC_meq, nIC_ppm, nIC_ppmCaCO3, nIonStrength, nBalConc, nCharge, nMW, nAdjusted As Single
        Dim strCaFactor, sWM, strppMCaCO3_temp, sIonName As String
        Dim sGram, sEqu As String
        Dim i, j As Short

        ' Removes every existing row, including those added by LoadIonConc2Grid.
        IonT.IonTable.Clear()
        For i = 1 To o.Impurities.Count
            If o.Impurities.Item(i).Component.DataEntry = 1 Then
                nIC_ppm = o.Impurities.Item(i).Concentration.Value
                If o.Impurities.Item(i).Component.Short_Name = "H3BO3" Then

                    j = o.fdSoluteIndex("H2BO3")
                    ' When H2BO3 is present, both concentrations are scaled by the same factor and
                    ' summed into the boron row. Without H2BO3, the H3BO3 value is used unscaled.
                    If j > 0 Then
                        'B and H2BO3 are added together after unit calibration.
                        nIC_ppm = nIC_ppm * 0.17483422286915737 + o.Impurities.Item(j).Concentration.Value * 0.17483422286915737
                    End If
                End If


                If o.Impurities.Item(i).Component.Charge <> 0 Then
                    ' meq/l is mg/l divided by WM, times the absolute charge, and ppm CaCO3 equals
                    ' that meq/l times 50. For example, 100 mg/l with WM 40.08 and charge 2 gives
                    ' 4.990 meq/l and 249.501 ppm CaCO3.
                    nIC_meq = nIC_ppm / CDbl(o.Impurities.Item(i).Component.WM.Value) * Abs(o.Impurities.Item(i).Component.Charge)
                    nIC_ppmCaCO3 = nIC_ppm * (50 * Abs(o.Impurities.Item(i).Component.Charge) / CDbl(o.Impurities.Item(i).Component.WM.Value))

                    ' Only when meq/l is exactly 1 are ppm CaCO3 rounded to a whole number and
                    ' mg/l to one decimal before formatting.
                    If nIC_meq <> 1 Then
                        sGram = nIC_ppm.ToString("0.000")
                        strppMCaCO3_temp = nIC_ppmCaCO3.ToString("0.000")
                        sEqu = nIC_meq.ToString("0.000")
                    Else
                        nIC_ppmCaCO3 = System.Math.Round(nIC_ppmCaCO3, 0)
                        nIC_ppm = System.Math.Round(nIC_ppm, 1)
                        sGram = nIC_ppm.ToString("0.000")
                        strppMCaCO3_temp = nIC_ppmCaCO3.ToString("0.000")
                        sEqu = nIC_meq.ToString("0.000")
                    End If
                Else
                    ' A neutral solute has no equivalent, so both the ppm CaCO3 and meq/l texts
                    ' are "n.a.".
                    sGram = nIC_ppm.ToString("0.000")
                    strppMCaCO3_temp = "n.a."
                    sEqu = "n.a."
                End If

                '-----------------------------------------------------------'
                'To save value for saving and loading project file
                '-----------------------------------------------------------'
                mstrppMCaCO3(i) = strppMCaCO3_temp
                ' Indexed by impurity position i, not by grid row, so skipped non-entry impurities
                ' leave gaps.
                mstrEqConc(i) = sEqu

                sIonName = Trim(o.Impurities.Item(i).Component.C_Name)
                ' The H3BO3 name is relabelled as boron. Under zh-CN the resource string keyed by
                ' Short_Name replaces the name entirely.
                If sIonName = "Boron (H3BO3)" Then
                    sIonName = "Boron (B)"
                End If

                If (System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN") Then
                    sIonName = rm.GetString(o.Impurities.Item(i).Component.Short_Name)
                End If
                ' The mg/l column gets sGram parsed back to Single, which is the displayed
                ' three-decimal value. The same text in the total-concentration slot is
                ' overwritten by LoadTotalIons.
                IonT.AddRow(o.Impurities.Item(i).Component.ID, sIonName, nCharge, CSng(sGram), strppMCaCO3_temp, nAdjusted, sEqu, strCaFactor, nMW, sWM, nIonStrength, nBalConc, sGram)
            End If
        Next
        Exit Sub
EH:
        EH.LogError(Err, "frmMain:LoadCalIonConc2Grid")
    End Sub

    ''' <summary>
    ''' Writes each data-entry ion's feed concentration into the total-concentration column and
    ''' returns the sum over all feed impurities.
    ''' </summary>
    Private Function LoadTotalIons() As Double

        ' Errors do not stop the loop; each failing statement is skipped and the next one runs.
        On Error Resume Next

        Dim i As Short
        Dim dblTotal1, dblConc As Double
        Dim sPrint As String
        Dim nRow As Short

        For i = 1 To oProject.Item(nCurrentCase).WaterFed.Impurities.Count
            ' The running total includes impurities that have no grid row.
            dblTotal1 = dblTotal1 + oProject.Item(nCurrentCase).WaterFed.Impurities.Item(i).Concentration.Value
            dblConc = oProject.Item(nCurrentCase).WaterFed.Impurities.Item(i).Concentration.Value
            ' Boron's total cell always reads "n.a.", though its concentration still counts in the
            ' sum.
            If oProject.Item(nCurrentCase).WaterFed.Impurities.Item(i).Component.Short_Name = "H3BO3" Then
                sPrint = "n.a."
            Else
                ' Zero, values above 0.1 and values below 0.001 use two decimals. Those from 0.001
                ' to 0.1 go through getFormatedNum. For example, 0.05 uses getFormatedNum and 0.5
                ' shows "0.50".
                If dblConc = 0 Or dblConc > 0.1 Or dblConc < 0.001 Then
                    sPrint = VB.Format(dblConc, "#0.00")
                Else
                    sPrint = RosaMain.getFormatedNum(dblConc)
                End If
            End If

            ' The grid lists only DataEntry = 1 impurities, so nRow counts those rows in order.
            ' Under On Error Resume Next, a failed row write
            ' is skipped silently.
            If oProject.Item(nCurrentCase).WaterFed.Impurities.Item(i).Component.DataEntry = 1 Then
                IonT.IonTable.Rows(nRow).Item("COL_TOTAL_CONC") = sPrint
                nRow = nRow + 1
            End If
        Next

        ' The sum returned here lets LoadIonConc2Grid decide whether scaling stays enabled.
        LoadTotalIons = dblTotal1
        Exit Function
EH:
        EH.LogError(Err, "frmMain:LoadTotalIons")

    End Function

    Private Sub TDBGridIons_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles TDBGridIons.AfterColUpdate
        'UPGRADE_WARNING: Couldn't resolve default property of object sender. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If bFormLoaded = False Then Exit Sub

        Dim i As Short
        ' Remembers the edited row so the cursor can be put back after the feed controls are
        ' updated.
        i = TDBGridIons.Row

        ' Edits to mg/l, ppm CaCO3 or meq/l are passed on with their column index. The unit column
        ' and every other column end the handler without touching the row.
        Select Case e.ColIndex
            Case COL_MAT_CONC
                UpdateFeedTabControls(e.ColIndex, "frmMain:TDBGridIons_AfterColUpdate")
            Case COL_MAT_PPM_CACO3
                UpdateFeedTabControls(e.ColIndex, "frmMain:TDBGridIons_AfterColUpdate")
            Case COL_CONC_UNIT
                Exit Sub
            Case COL_MAT_CONC_MEGL
                UpdateFeedTabControls(e.ColIndex, "frmMain:TDBGridIons_AfterColUpdate")
            Case Else
                Exit Sub
        End Select
        ' Puts the grid cursor back on the row that was current when the edit finished.
        TDBGridIons.Row = i

    End Sub

End Class
