' Handles the current case's stage count, pass flux display, feed ion balancing, feed selection
' and scaling setup on the main form, always working on the case, pass, stage and feed picked by
' the cState indexes. Balance buttons pass a fixed code to AdjustChems or AdjustIons, which
' rewrite impurity concentrations in the current feed and then refresh the ion grid and feed tab.
' The two scaling radio buttons set the case's ScalingType, enable or disable the matching input
' controls, and start a scaling run. For the no-chemical option, the inputs are checked by
' ChkScaleNOChem and then CalScaleNoChem calls RunScalingCal. RunScalingCal puts the stream
' temperatures into unit index 1 around cROSAFeed.CalcScaling and converts them back afterwards.
Option Strict Off
Option Explicit On 

Imports RosaCalcEngine.RCalc
Imports System.Data.OleDb
Imports System.Math
Imports System.Security.Cryptography
Imports System.Text
Imports System.Globalization
Imports VB = Microsoft.VisualBasic

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
#End Region
    '7/26/05

    Private Sub UpdateStageInfo(ByVal sFrom As String)
        ' Finds the stage control for the current pass and stage on Panel1 and, only if one
        ' exists, refreshes the elements list. The element name is the control's sElement when the
        ' user set one, otherwise the product name of the first element in the first pressure
        ' vessel of that stage.
        Dim sTemp As String
        Dim sElement As String
        Dim iLoop As Short
        Dim sCtrlName As String
        Dim obj As cSmartStage

        On Error GoTo EH
        'Copy the stage guide dimensions to the user data area
        sCtrlName = "P" & cState.nCurrentPass & "S" & cState.nCurrentStage
        ' If the stage has no vessels or elements, this raises and goes to EH, so the list is not
        ' refreshed.
        sTemp = oProject.Item(cState.nCurrentCase).ro_system.Passes(cState.nCurrentPass).Stages(cState.nCurrentStage).PressureVessels(1).Elements(1).ProdName

        For iLoop = 0 To Panel1.Controls.Count - 1
            If Panel1.Controls(iLoop).Name = sCtrlName Then
                ' Option Strict Off allows this implicit cast; a control of another type with the
                ' same name would raise and be logged by EH.
                obj = Panel1.Controls(iLoop)
                Exit For
            End If
        Next
        ' When no control matched, obj stays Nothing and nothing is updated.
        If Not obj Is Nothing Then
            'check to see if the user changed the dimensions
            If obj.sElement = "" Then
                'the user did not change the dimensional information, use the original dimensions
                sElement = sTemp
            Else
                sElement = obj.sElement
            End If
            UpdateElementsList("UpdateStageInfo")
        End If
        Exit Sub
EH:
        EH.LogError(Err, "frmMain:UpdateStageInfo")

    End Sub

    ''' <summary>
    ''' Rebuilds the stage combo with one entry per stage, e.g. nCount 3 gives "Stage 1", "Stage 2",
    ''' "Stage 3"; a count below 1 leaves it empty.
    ''' </summary>
    Private Sub FillStages(ByVal nCount As Integer, ByVal sFrom As String)
        Dim sText As String
        Dim i As Short
        Dim snStage As String
        On Error GoTo EH

        cboStageInPass.Items.Clear()
        ' Only the zh-CN culture reads the word from the resource manager; every other culture
        ' gets the English literal.
        If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
            snStage = rm.GetString("Stage")
        Else
            snStage = "Stage"
        End If
        For i = 1 To nCount
            sText = snStage & " " & i
            cboStageInPass.Items.Add(sText)
        Next
        Exit Sub
EH:
        EH.LogError(Err, "frmMain:FillStages")
    End Sub

    ''' <summary>
    ''' Sets the pass's average flux from its permeate flow and total area, stores value and unit on
    ''' the pass, and shows them on the form with two decimals.
    ''' </summary>
    Private Sub CalcPassFlux(ByRef oP As cSystemPass, ByVal blnCalcTotalArea As Boolean, ByVal sFrom As String)
        Dim strUnit As String
        Dim dblFlux As Double

        On Error GoTo EH

        ' When blnCalcTotalArea is False, the pass's TotalArea must already be current, since the
        ' flux is computed from it.
        If blnCalcTotalArea = True Then RosaMain.CalcTotalAreainPass(oP, oProject.Unit.ID)
        dblFlux = RosaMain.CalFlux(oProject.Unit.ID, oP.permeate_stream.Flow.Value, oP.TotalArea.Value, strUnit)
        ' The unit text stored here and shown in the label is whatever strUnit holds after
        ' CalFlux.
        oP.Ave_Flux.Value = dblFlux
        oP.Ave_Flux.Unit = strUnit
        txtConfigPermFlux.Text = Format(dblFlux, "0.00")
        lblPermFluxUnit.Text = oP.Ave_Flux.Unit

        Exit Sub
EH:
        EH.LogError(Err, "frmMain:CalcPassFlux")

    End Sub

    Private Sub udStagesInPass_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udStagesInPass.ValueChanged
        ' Changes made while loading, opening a file or switching cases are ignored, so setting
        ' the control from code does not add or remove stages.
        If Not bFormLoaded Then Exit Sub

        If bFileOpening Then Exit Sub
        If bCaseChanging Then Exit Sub

        ' The current stage becomes the new stage count, i.e. the last stage of the pass.
        cState.nCurrentStage = Convert.ToInt16(udStagesInPass.Value)

        'AddRemoveStage function will redraw the system
        If cState.nCurrentStage <> oProject(cState.nCurrentCase).ro_system.Passes(cState.nCurrentPass).Stages.Count Then

            ' Stages are only added or removed when the new count differs from the model, and the
            ' draw flag asks for the system to be redrawn.
            cState.bDraw = True

            AddRemoveStage(cState.nCurrentStage)

        End If

    End Sub

    ''' <summary>
    ''' Balances charge by changing one ion of the current feed: code 0 uses Na or Cl, code 1 uses
    ''' Ca or SO4; any other code skips the change but still refreshes the grid.
    ''' </summary>
    Private Sub AdjustChems(ByVal Index As Short)
        Dim dblCat As Double
        Dim DblAn As Double
        Dim dblConcentration As Double
        Dim IonIndex As Short
        On Error GoTo EH

        dblCat = oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).TotalCations
        DblAn = oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).TotalAnions

        Select Case Index

            Case 0, 1
                'Adjust NaCl or CaSO4 to balance ions
                If Index = 0 Then
                    ' With more anions than cations the cation is raised, otherwise the anion;
                    ' with equal totals the anion gets a zero change.
                    If DblAn > dblCat Then
                        IonIndex = oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).fdSoluteIndex("NA")
                    Else
                        IonIndex = oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).fdSoluteIndex("CL")
                    End If
                Else
                    If DblAn > dblCat Then
                        IonIndex = oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).fdSoluteIndex("CA")
                    Else
                        IonIndex = oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).fdSoluteIndex("SO4")
                    End If
                End If
                ' Converts concentration by the ion's WM, adds the charge gap divided by the ion's
                ' charge, and converts back. Example: Na at 23 with WM 23 and charge 1, anions 5
                ' and cations 4: 23/23 = 1, 1 + 1/1 = 2, 2 * 23 = 46. For an anion the negative
                ' charge turns a negative gap into an increase.
                dblConcentration = oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities(IonIndex).Concentration.Value
                dblConcentration = (dblConcentration / oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities(IonIndex).Component.WM.Value)
                dblConcentration = (dblConcentration + ((DblAn - dblCat) / oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities(IonIndex).Component.Charge))
                dblConcentration = dblConcentration * oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities(IonIndex).Component.WM.Value
                oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities(IonIndex).Concentration.Value = dblConcentration
                ' Zero, values above 0.1 and values below 0.001 are shown with two decimals;
                ' values from 0.001 to 0.1 use getFormatedNum.
                If dblConcentration = 0 Or dblConcentration > 0.1 Or dblConcentration < 0.001 Then
                    ' Impurities are indexed from 1 but the table rows from 0, hence the minus
                    ' one; only this one cell is written, not the whole grid.
                    IonT.IonTable.Rows(IonIndex - 1).Item("COL_MAT_CONC") = Format(dblConcentration, "#0.00")
                Else
                    IonT.IonTable.Rows(IonIndex - 1).Item("COL_MAT_CONC") = getFormatedNum(dblConcentration)
                End If
        End Select

        ' The grid is rebound to the ion table so the edited cell shows.
        TDBGridIons.DataSource = IonT.IonTable

        UpdateFeedTabControls(COL_MAT_CONC, "frmMain:AdjustChems")
        Exit Sub
EH:
        EH.LogError(Err, "frmMain:AdjustChems")
    End Sub

    ''' <summary>
    ''' Scales whole charge groups of the current feed: code 2 multiplies each cation by
    ''' anions/cations, code 3 each anion by cations/anions, code 4 moves both groups to their
    ''' average. Example for code 4 with cations 4 and anions 6: target 5, cations times 5/4, anions
    ''' times 5/6.
    ''' </summary>
    Private Sub AdjustIons(ByVal Index As Short)
        Dim iLoop As Short
        Dim dblCat As Double
        Dim DblAn As Double
        Dim dblConcentration As Double
        On Error GoTo EH

        ' Totals are read once before the loop, so every ion in a group gets the same factor even
        ' as concentrations change.
        dblCat = oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).TotalCations
        DblAn = oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).TotalAnions

        For iLoop = 1 To oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities.Count
            If Index = 2 And oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities(iLoop).Component.Charge > 0 Then
                dblConcentration = oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities(iLoop).Concentration.Value
                ' A zero total for the group being divided by leaves those ions unchanged.
                If dblCat > 0 Then
                    oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities(iLoop).Concentration.Value = ((dblConcentration * DblAn / dblCat))
                End If
            End If
            If Index = 3 And oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities(iLoop).Component.Charge < 0 Then
                dblConcentration = oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities(iLoop).Concentration.Value
                If DblAn > 0 Then
                    oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities(iLoop).Concentration.Value = ((dblConcentration * dblCat / DblAn))
                End If
            End If
            If Index = 4 Then
                dblConcentration = oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities(iLoop).Concentration.Value
                ' Neutral components, with charge 0, are left unchanged by code 4.
                If oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities(iLoop).Component.Charge < 0 Then
                    If DblAn > 0 Then
                        oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities(iLoop).Concentration.Value = dblConcentration * ((dblCat + DblAn) / 2) / DblAn
                    End If
                ElseIf oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities(iLoop).Component.Charge > 0 Then
                    If dblCat > 0 Then
                        oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Impurities(iLoop).Concentration.Value = dblConcentration * ((dblCat + DblAn) / 2) / dblCat
                    End If
                End If
            End If
        Next
        ' Unlike AdjustChems, the whole ion grid is reloaded from the feed, since many rows may
        ' have changed.
        LoadIonConc2Grid(oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed))
        TDBGridIons.DataSource = IonT.IonTable
        UpdateFeedTabControls(COL_MAT_CONC, "frmMain:AdjustIons")
        Exit Sub
EH:
        EH.LogError(Err, "frmMain:AdjustIons")
    End Sub

    ''' <summary>
    ''' Each balance button passes a fixed code: 0 and 1 go to AdjustChems, 2, 3 and 4 go to
    ''' AdjustIons.
    ''' </summary>
    Private Sub btnAdjNaOrCl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdjNaOrCl.Click
        If Not bFormLoaded Then Exit Sub
        PrintLine(LogFile, "User clicked AdjNaOrCl button.")
        Call AdjustChems(0)

    End Sub

    Private Sub btnAdjCaOrSO4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdjCaOrSO4.Click
        If Not bFormLoaded Then Exit Sub
        PrintLine(LogFile, "User clicked AdjCaOrSO4 button.")
        Call AdjustChems(1)

    End Sub

    Private Sub btnAdjCations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdjCations.Click
        If Not bFormLoaded Then Exit Sub
        PrintLine(LogFile, "User clicked AdjCations button.")
        Call AdjustIons(2)

    End Sub

    Private Sub btnAdjAnions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdjAnions.Click
        If Not bFormLoaded Then Exit Sub
        PrintLine(LogFile, "User clicked AdjAnions button.")
        Call AdjustIons(3)

    End Sub

    Private Sub btnAdjBoth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdjBoth.Click
        If Not bFormLoaded Then Exit Sub
        Call AdjustIons(4)

    End Sub

    Private Sub cboFeedNo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFeedNo.SelectedIndexChanged
        If Not bFormLoaded Then Exit Sub

        ' Option Strict Off converts the selected item to a Short; it must match some feed's
        ' FeedNum or nothing changes.
        DisplayFeedPct(cboFeedNo.SelectedItem, "cboFeedNo_SelectedIndexChanged")

    End Sub

    ''' <summary>
    ''' Looks for the feed in the current case whose FeedNum matches, makes it the current feed,
    ''' shows its feeding fraction as a percent (0.25 shows "25.0") and reloads its data; if none
    ''' matches, the current feed stays as it was.
    ''' </summary>
    Private Function DisplayFeedPct(ByVal intFeed As Short, ByVal sFrom As String) As Boolean
        Dim iLoop As Short
        On Error GoTo EH

        With oProject.Item(cState.nCurrentCase).WaterFeeds
            For iLoop = 1 To .Count
                If .Item(iLoop).FeedNum = intFeed Then
                    ' The current feed index changes before the feeding data is displayed.
                    cState.nCurrentFeed = iLoop
                    txtFeedPct.Text = Format(.Item(iLoop).Feeding_Fraction * 100, "#0.0#")

                    'display the feeding data on the current form
                    DisplayFeedingData(oProject.Item(cState.nCurrentCase).EnterIons, "frmMain:DisplayFeedPct")

                    '7/18/05, update water type
                    With oProject.Item(cState.nCurrentCase)
                        ' A blank water type is filled in from the description lookup for the
                        ' feed's ID.
                        If .WaterFeeds(iLoop).Water_Type = "" Then
                            .WaterFeeds(iLoop).Water_Type = goRosa.GetDescName(goWaterType, .WaterFeeds(iLoop).ID)
                        End If
                    End With

                    Exit For
                End If
            Next
        End With
        Exit Function
EH:
        EH.LogError(Err, "frmMain:DisplayFeedPct")
    End Function

    ''' <summary>
    ''' Switches the case to scaling with no dosing chemical: type 0, user adjustment and Ca and Mg
    ''' leakage controls off, dosing chemical name cleared, then a scaling run when the inputs are
    ''' valid.
    ''' </summary>
    Private Sub rbNoChem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNoChem.CheckedChanged
        Dim sErr As String
        Dim lngErrIDX As Short
        On Error GoTo EH

        If Not bFormLoaded Then Exit Sub

        ' CheckedChanged also fires when the button is unchecked; only the checking event does the
        ' work.
        If rbNoChem.Checked = False Then Exit Sub

        '7/12/05 set scaling type
        oProject.Item(cState.nCurrentCase).ScalingType = 0

        cState.bDraw = True
        lngErrIDX = 0
        fraUserAdj.Enabled = False

        lblMgLeak.Enabled = False
        lblMgLeakUnit.Enabled = False

        lblCaLeak.Enabled = False
        lblCaLeakUnit.Enabled = False

        txtCaLeak.Enabled = False
        txtMgLeak.Enabled = False

        oProject.Item(cState.nCurrentCase).Dosing_Chem.RName = ""
        btnCalcScale.Enabled = True
        ' A non-blank message means temperature or recovery is not numeric; the message is shown
        ' and no scaling is calculated.
        sErr = ChkScaleNOChem(lngErrIDX)
        If VB.Trim(sErr) > "" Then
            txtScalePh.Text = ""
            MsgBox(sErr)
            txtScalePh.Focus()
        Else
            CalScaleNoChem()
        End If
        'check to see if we need to show the scaling message
        ShwScaleMsg()

        ' The scaling message state is updated and the configuration redrawn whether or not the
        ' calculation ran.
        DrawConfiguration("frmMain:rbNoChem_CheckedChanged")

        Exit Sub

EH:
        EH.LogError(Err, "frmMain:rbNoChem_CheckedChanged")
    End Sub

    ''' <summary>
    ''' Returns a message for the last failing check, so when both fail the recovery message wins
    ''' and idx is 3; when both are numeric nothing is assigned, and VB.Trim turns that into "" for
    ''' callers.
    ''' </summary>
    Private Function ChkScaleNOChem(Optional ByRef idx As Short = 0) As String

        If Not IsNumeric(txtScalingTemp.Text) Then
            ChkScaleNOChem = "Enter temperature for scaling calculation."
            idx = 1
        End If

        If Not IsNumeric(txtScalingRecovery.Text) Then
            ChkScaleNOChem = "Enter recovery for scaling calculation."
            idx = 3
        End If

    End Function

    Private Sub CalScaleNoChem()
        Dim strErrDesc As String
        Dim lngErrNum As Integer
        Dim lngErrIDX As Short
        Dim fltTemperature As Single
        On Error GoTo EH


        ' Validated again here because this can run after the fields change; on failure it stops
        ' before any model change.
        strErrDesc = ChkScaleNOChem(lngErrIDX)
        If VB.Trim(strErrDesc) > "" Then
            txtCaLeak.Text = ""
            MsgBox(strErrDesc)
            txtCaLeak.Focus()
            Exit Sub
        End If

        fltTemperature = CSng(txtScalingTemp.Text)

        ' Recovery is entered as a percent, e.g. 75 is stored as 0.75.
        oProject.Item(cState.nCurrentCase).ScalingRecovery = CDbl(txtScalingRecovery.Text) / 100
        ' No-chemical scaling uses the original feed, not acid-treated water.
        rbOrigFeed.Checked = True
        oProject.Item(cState.nCurrentCase).ScalingAcidWater = False

        ' Runs with option 0, the feed's own pH, and zero for the LSI or S&DSI target and the Ca
        ' and Mg values.
        RunScalingCal("frmMain:CalScaleNoChem", oProject.Item(cState.nCurrentCase), 0, fltTemperature, oProject.Item(cState.nCurrentCase).WaterFed.pH, 0, 0, 0, oProject.Temperature_Unit, lngErrNum, strErrDesc)
        If lngErrNum = 0 Then
            LoadScalingConc2Grid(oProject.Item(cState.nCurrentCase), "frmMain:CalScaleNoChem")
            TDBGridScaling.Refresh()

        Else
            ' On a calculation error the scaling flag is cleared and the grid is left as it was.
            mblnEnableScaling = False
            ''w/ SI code update
            MsgBox("Error on scaling calculation (Error #:" & lngErrNum & ")" & vbNewLine & strErrDesc)
            Exit Sub
        End If
        Exit Sub
EH:
        EH.LogError(Err, "frmMain:CalScaleNoChem")
    End Sub

    ''' <summary>
    ''' Enables the scaling info text when the concentrate index is positive or the saturated
    ''' chemicals' equivalent concentrations add up to more than 100, e.g. LSI -0.2 with a sum of
    ''' 120 still enables it.
    ''' </summary>
    Private Sub ShwScaleMsg()
        Dim i As Short
        Dim dblScaling As Double
        Dim dblLsi As Double

        On Error GoTo EH

        dblScaling = 0

        'check to see if we need to show the scaling message
        For i = 1 To oProject.Item(cState.nCurrentCase).Fed_Rejected.SaturatedChems.Count
            dblScaling = dblScaling + oProject.Item(cState.nCurrentCase).Fed_Rejected.SaturatedChems(i).Equiv_Conc.Value
        Next i

        ' Both feed and concentrate TDS under 10000 use LSI; otherwise the Stiff and Davis index
        ' is used, as in ShwSDI_LSICaption.
        If oProject.Item(cState.nCurrentCase).WaterFed.TDS.Value < 10000 And oProject.Item(cState.nCurrentCase).Fed_Rejected.TDS.Value < 10000 Then
            dblLsi = oProject.Item(cState.nCurrentCase).Fed_Rejected.Lsi
        Else
            dblLsi = oProject.Item(cState.nCurrentCase).Fed_Rejected.StiffDavis
        End If
        If dblLsi > 0.0# Or dblScaling > 100.0# Then
            txtScaleInfo.Enabled = True
        Else
            txtScaleInfo.Enabled = False
        End If

        Exit Sub
EH:
        EH.LogError(Err, "frmMain:ShwScaleMsg")
    End Sub

    ''' <summary>
    ''' Wraps the scaling run in a unit change: T and the feed temperature go from TUnitIdx to unit
    ''' index 1, all three streams are marked as unit 1, CalcScaling runs, then every stream
    ''' temperature is converted back and its unit index restored.
    ''' </summary>
    Private Sub RunScalingCal(ByVal sFrom As String, ByRef oProjItem As cROSAProjItem, ByVal CalOption As cROSAFeed.TypeScaling, ByVal T As Single, ByVal PH As Double, ByVal RejLSI_SD As Double, ByVal DblCa As Double, ByVal dblMg As Double, ByVal TUnitIdx As Short, ByRef lngErrNum As Integer, ByRef strErrDesc As String, Optional ByVal MaxLoop As Short = 20, Optional ByRef LSAllowrance As Double = 0.02)
        On Error GoTo EH
        Dim oFeed As New cROSAFeed
        Dim fltTemperature As Single

        '7/12/05 set the DI temperature
        fltTemperature = goRosa.ConvertUnit(1, cROSAMain.QtyType.TemperatureUnit, T, TUnitIdx, "RunScalingCal")

        '7/12/05 set the feed and product temperature to the DI temperature
        oProjItem.WaterFed.Temperature.Value = goRosa.ConvertUnit(1, cROSAMain.QtyType.TemperatureUnit, oProjItem.WaterFed.Temperature.Value, TUnitIdx, "RunScalingCal")
        ' Only the feed's value is converted beforehand; the adjusted and concentrate temperatures
        ' are just marked as unit 1 here.
        oProjItem.WaterFed.Temperature.Unit_Index = 1
        oProjItem.Fed_Adjusted.Temperature.Unit_Index = 1
        oProjItem.Fed_Rejected.Temperature.Unit_Index = 1
        ' An error raised here goes to EH, so the restore steps below do not run.
        oFeed.CalcScaling("frmMain:RunScalingCal", oProjItem, CalOption, fltTemperature, PH, RejLSI_SD, DblCa, dblMg, mstrBalCatIon, mstrBalAnion, lngErrNum, strErrDesc, MaxLoop, LSAllowrance, TUnitIdx)

        'restore the current temperature after the scaling calculation
        oProjItem.WaterFed.Temperature.Value = goRosa.ConvertUnit(TUnitIdx, cROSAMain.QtyType.TemperatureUnit, oProjItem.WaterFed.Temperature.Value, 1, "RunScalingCal")
        ' Adjusted and concentrate values are treated as being in unit 1 at this point and
        ' converted back to TUnitIdx.
        oProjItem.Fed_Adjusted.Temperature.Value = goRosa.ConvertUnit(TUnitIdx, cROSAMain.QtyType.TemperatureUnit, oProjItem.Fed_Adjusted.Temperature.Value, 1, "RunScalingCal")
        oProjItem.Fed_Rejected.Temperature.Value = goRosa.ConvertUnit(TUnitIdx, cROSAMain.QtyType.TemperatureUnit, oProjItem.Fed_Rejected.Temperature.Value, 1, "RunScalingCal")

        '7/12/05 put the original unit index
        oProjItem.WaterFed.Temperature.Unit_Index = TUnitIdx
        oProjItem.Fed_Adjusted.Temperature.Unit_Index = TUnitIdx
        oProjItem.Fed_Rejected.Temperature.Unit_Index = TUnitIdx
        Exit Sub
EH:
        EH.LogError(Err, "frmMain:RunScalingCal")
    End Sub

    ''' <summary>
    ''' Switches the case to scaling with a user pH adjustment: type 1, dosing chemical, pH and
    ''' concentrate controls on, leakage controls and the no-chemical calc button off, adjusted feed
    ''' forced, and an automatic calculation when a pH is already set.
    ''' </summary>
    Private Sub rbUserAdjPh_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUserAdjPh.CheckedChanged

        If Not bFormLoaded Then Exit Sub

        If rbUserAdjPh.Checked = False Then Exit Sub
        ' Error handling starts only after the guard checks, which cannot raise.
        On Error GoTo EH

        '7/12/05 set scaling type
        oProject.Item(cState.nCurrentCase).ScalingType = 1

        'flow kogging
        PrintLine(LogFile, "User clicked AdjPh button.")

        'end flow logging
        cState.bDraw = True

        fraUserAdj.Enabled = True
        lblScalingDosingChem.Enabled = True
        lblScalingConc.Enabled = True
        lblScalingPh.Enabled = True

        ' A blank dosing chemical name takes the current combo text, so an existing choice is
        ' kept.
        If oProject.Item(cState.nCurrentCase).Dosing_Chem.RName = "" Then
            oProject.Item(cState.nCurrentCase).Dosing_Chem.RName = cboScalingDosingChem.Text
        End If

        cboScalingDosingChem.Enabled = True
        txtScalePh.Enabled = True
        txtScaleConc.Enabled = True


        btnCalScalePh.Enabled = True
        btnCalScaleConc.Enabled = True

        lblMgLeak.Enabled = False
        lblCaLeak.Enabled = False
        lblCaLeakUnit.Enabled = False
        lblMgLeakUnit.Enabled = False
        btnCalcScale.Enabled = False

        'Mg and Ca leakage
        txtMgLeak.Enabled = False
        txtCaLeak.Enabled = False
        ' Setting Checked from code raises rbAdjFeed's own CheckedChanged handler when its value
        ' changes.
        If Not (rbAdjFeed.Checked) Then rbAdjFeed.Checked = True
        oProject.Item(cState.nCurrentCase).ScalingAcidWater = True
        ShwSDI_LSICaption(oProject.Item(cState.nCurrentCase))
        'if a ph value exist, then automatically calculate the scaling condition
        If oProject.Item(cState.nCurrentCase).WaterFed.pH > 0 Then btnCalcScale_Click(New Object, New System.EventArgs)

        Exit Sub
EH:
        EH.LogError(Err, "frmMain:rbUserAdjPh_CheckedChanged")
    End Sub

    ''' <summary>
    ''' Labels and fills the concentrate index box: LSI when both feed and concentrate TDS are under
    ''' 10000, otherwise Stiff and Davis, shown with three decimals (0.4567 shows "0.457").
    ''' </summary>
    Private Sub ShwSDI_LSICaption(ByRef o As cROSAProjItem)

        If o.WaterFed.TDS.Value < 10000 And o.Fed_Rejected.TDS.Value < 10000 Then
            'use LSI
            If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
                lblScalingConc.Text = rm.GetString("ConcLSI")
            Else
                lblScalingConc.Text = "Concentrate LSI:"
            End If
            txtScaleConc.Text = Format(o.Fed_Rejected.Lsi, "0.000")
            Exit Sub
        End If
        'use S & DSI
        If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
            lblScalingConc.Text = rm.GetString("ConcDSI")
        Else
            ' The doubled ampersand is needed because WinForms labels read a single & as a
            ' mnemonic marker, so one & is shown.
            lblScalingConc.Text = "Concentrate S&&DSI:"
        End If
        txtScaleConc.Text = Format(o.Fed_Rejected.StiffDavis, "0.000")
    End Sub

End Class
