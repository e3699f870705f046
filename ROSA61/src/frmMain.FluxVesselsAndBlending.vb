' Handlers for the configuration panel that turn user edits into changes on the current case, pass
' and stage of oProject. The edits cover permeate flux, pressure vessel and element counts,
' element product, permeate blending, stage and pass recirculation, and feed pressure. The shared
' indices nCurrentCase, nCurrentPass and nCurrentStage pick the target, and bFormLoaded keeps
' text-change events fired while the form fills from touching the model. Each handler changes the
' model first, then reruns CalcPassFlux or sets bDraw before DrawConfiguration. The smart stage
' control found by GetCurrentSmartStage is refreshed last.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.IO
Imports System.Windows.Forms

Imports ROSA61.RosaMain
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
#End Region
    '---------- config passes
    ''' <summary>
    ''' Unit set IDs (oProject.Unit.ID): 1 gpm, 2 gpd, 3 m³/h, 4 m³/d.
    ''' </summary>
    Private Enum eUnits
        ''' <summary>
        ''' These IDs are matched against oProject.Unit.ID in UpdateConfigPermFlux to pick the
        ''' divisor applied to the pass's total area.
        ''' </summary>
        US = 1
        SI = 2
        SI_Liters = 3
        SI_m3 = 4
    End Enum
    ''' <summary>
    ''' UpdateConfigFields code of the flux box: focus goes on to the permeate flow.
    ''' </summary>
    Private Enum eUI_ConfigOptions
        CONST_PERMFLUX = 3
    End Enum
    ''' <summary>
    ''' Turns a typed flux into a permeate flow. It recomputes the pass's total area and scales it
    ''' by a unit-dependent divisor, and the flux times that area gives the new flow. That flow goes
    ''' to ChangePassFlow, which recalculates the flux. Example with unit ID 1: TotalArea 14400 /
    ''' 1440 = 10, and a flux of 15 gives a flow of 150. Non-numeric text does nothing and shows no
    ''' message.
    ''' </summary>
    Private Sub UpdateConfigPermFlux()
        On Error GoTo EH

        Dim sAns As String
        Dim dTotalArea As Double
        Dim dNewFlow As Double
        Dim dNewFluxinGFD As Double

        Dim oSP As cSystemPass

        If IsNumeric(txtConfigPermFlux.Text) Then
            sAns = txtConfigPermFlux.Text
            dNewFluxinGFD = CDbl(sAns)
            oSP = oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass)
            ' The area is recomputed for the current unit set and the pass is assigned back to its
            ' slot before TotalArea is read below. An ID outside 1 to 4 leaves dTotalArea at 0, so
            ' any flux would give a zero flow.
            CalcTotalAreainPass(oSP, oProject.Unit.ID)
            oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass) = oSP
            Select Case oProject.Unit.ID
                Case eUnits.US
                    dTotalArea = oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).TotalArea.Value / 1440
                Case eUnits.SI
                    dTotalArea = oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).TotalArea.Value
                Case eUnits.SI_Liters
                    dTotalArea = oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).TotalArea.Value / 1000
                Case eUnits.SI_m3
                    dTotalArea = oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).TotalArea.Value / 41.666666666666664
            End Select

            ' A zero or negative flux puts the pass's current average flux back into the box, to
            ' two decimals, and leaves the model unchanged.
            If dNewFluxinGFD <= 0 Then
                MsgBox("Permeate flux must be a positive value.")
                txtConfigPermFlux.Text = Format(oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).Ave_Flux.Value, "0.00")
                Exit Sub
            Else
                dNewFlow = dNewFluxinGFD * dTotalArea
            End If

            'ChangePassFlow() also calculates pass flux after changing the passflow.
            ChangePassFlow(nCurrentPass, dNewFlow, m_PassOpt.Perm, "txtConfigPermFluxKeyPress")

            'Calculate flux and lock it.
            UpdateConfigFields( _
                eUI_ConfigOptions.CONST_PERMFLUX)

        End If

        Exit Sub
EH:
        EH.LogError(Err, "frmMain:UpdateConfigPermFlux: " & Err.Description)
    End Sub

    ''' <summary>
    ''' Returns True when a recovery is not accepted and the default False otherwise. Zero or below
    ''' is always rejected. Above 100 is rejected in a system with one pass or fewer, or for the
    ''' last pass. With 3 passes, 120 is accepted for pass 1 and rejected for pass 3. Exactly 100 is
    ''' accepted.
    ''' </summary>
    Private Function ChkInvalidRecoveryValue(ByVal lPass As Int32, ByVal dVal As Double) As Boolean

        If dVal <= 0 Then
            ChkInvalidRecoveryValue = True
        ElseIf dVal > 100 Then
            If oProject(CStr(nCurrentCase)).RO_System.Passes.Count <= 1 Then
                ChkInvalidRecoveryValue = True
            Else
                If lPass = oProject(CStr(nCurrentCase)).RO_System.Passes.Count Then
                    ChkInvalidRecoveryValue = True
                End If
            End If
        End If


    End Function


    ''' <summary>
    ''' Runs on every keystroke. It is skipped before the form is loaded and for non-numeric text.
    ''' Only a positive count is written to the stage and followed by a flux recalculation.
    ''' </summary>
    Private Sub txtNumPV_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtNumPV.TextChanged

        '--------- adjust pressure vessel count


        Dim sAns As Integer
        Dim oS As cSmartStage

        If bFormLoaded = False Then
            Exit Sub
        End If

        If IsNumeric(txtNumPV.Text) = False Then
            Exit Sub
        End If

        sAns = txtNumPV.Text

        If sAns > 0 Then
            'Add Remove Pressure Vessesls
            AddRemovePVs(nCurrentPass, nCurrentStage, sAns)
            CalcPassFlux(oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass), True, "txtNumPV")
        End If

        ' The smart stage drawing is updated only if a control named after the active stage exists
        ' on Panel1.
        oS = GetCurrentSmartStage()
        If oS Is Nothing = False Then
            oS.nPVs = CInt(sAns)
            oS.BuildTooltipInfo()
            oS.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Changes only the stage's Num_PVs. The vessel collection is not rebuilt, so vessel 1 stands
    ''' for every vessel of the stage and must exist. Example: 6 elements in vessel 1 and 4 vessels
    ''' show 24 in the total label.
    ''' </summary>
    Private Sub AddRemovePVs(ByVal PassNum As Integer, ByVal StageNum As Integer, ByVal nPV As Integer)

        With oProject(CStr(nCurrentCase)).RO_System.Passes(PassNum).Stages(StageNum)

            'update Pressurevessels in this stage
            .Num_PVs = nPV

            'updating total of elements in stage
            lblTotalElementsInStage.Text = CStr(.PressureVessels(1).Elements.Count * .Num_PVs)

        End With

    End Sub
    ''' <summary>
    ''' Accepts 1 to 8 elements per vessel. An out-of-range value shows a warning and writes the
    ''' nearest bound into the box. Setting Text raises TextChanged again, so typing 10 ends up
    ''' applying 8.
    ''' </summary>
    Private Sub txtNumElements_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtNumElements.TextChanged

        On Error GoTo EH

        Dim sAns As Integer
        Dim oS As cSmartStage

        If bFormLoaded = False Then
            Exit Sub
        End If

        If IsNumeric(txtNumElements.Text) = False Then
            Exit Sub
        End If

        sAns = txtNumElements.Text

        If sAns > 8 Then
            MessageBox.Show("The maximum number of elements per pressure vessel is 8.", _
                            "Configuration", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)

            txtNumElements.Text = "8"
            Exit Sub

        ElseIf sAns < 1 Then
            MessageBox.Show("The minimum number of elements per pressure vessel is 1.", _
                            "Configuration", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)

            txtNumElements.Text = "1"
            Exit Sub
        End If

        'Add Remove Elements
        AddRemoveElements(nCurrentPass, nCurrentStage, sAns)

        'Update active pass flux
        CalcPassFlux(oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass), True, "txtNumElements")

        'update smart stages
        oS = GetCurrentSmartStage()
        If oS Is Nothing = False Then
            oS.nElements = CInt(sAns)
            oS.BuildTooltipInfo()
            oS.Refresh()
        End If

        Exit Sub
EH:
        EH.LogError(Err, "frmMain:txtNumElements_TextChanged: " & Err.Description)
    End Sub
    ''' <summary>
    ''' Rebuilds vessel 1 of the stage with nE elements, each a copy of the old first element, with
    ''' IDs and collection keys running 1 to nE. Other vessels are not touched; the stage total is
    ''' nE times Num_PVs.
    ''' </summary>
    Private Sub AddRemoveElements(ByVal PassNum As Integer, _
                                  ByVal StageNum As Integer, _
                                  ByVal nE As Integer)

        Dim i As Short
        Dim iLast As Short
        Dim oE As cElement
        Dim oPrEV As New cElement

        On Error GoTo EH

        With oProject(CStr(nCurrentCase)).RO_System.Passes(PassNum).Stages(StageNum)
            'Copy element pre value
            CpElements("AddRemoveElements", .PressureVessels(1).Elements(1), oPrEV, True)

            iLast = .PressureVessels(1).Elements.Count

            'removing all existing elements
            For i = iLast To 1 Step -1
                .PressureVessels(1).Elements.Remove(i)
            Next i

            'adding new elements
            For i = 1 To nE
                oE = New cElement

                'copy the preloadded value of element into it, no need any value for replace parameter
                CpElements("AddRemoveElements", oPrEV, oE, True)

                'update element_id
                oE.ID = i
                .PressureVessels(1).Elements.Add(oE, CStr(i))
            Next i

            'updating total of elements in stage
            lblTotalElementsInStage.Text = CStr(nE * .Num_PVs)
            .PressureVessels(1).Num_Elements = CShort(nE)
        End With

        Exit Sub
EH:
        EH.LogError(Err, "frmMain:AddRemoveElements")
    End Sub

    ''' <summary>
    ''' Sets pass 1's side stream to the flow from CalcRecircleFlow and shows it in the pass 2
    ''' concentrate box. The button stays disabled until chkRecirc2 is checked again.
    ''' </summary>
    Private Sub CommandSetMaxPassRecycle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandSetMaxPassRecycle.Click

        On Error GoTo EH

        Dim dNewValue As Double

        dNewValue = CalcRecircleFlow()

        txtPass2ConcFlow.Text = getFormatedNum(dNewValue)

        oProject(CStr(nCurrentCase)).RO_System.Passes(1).SideStream = dNewValue

        CommandSetMaxPassRecycle.Enabled = False

        ShwPassRecirculation(True, 1, "frmMain:CommandSetMaxPassRecycle_Click")

        'DrawConfiguration
        bDraw = True
        DrawConfiguration("frmMain:CommandSetMaxPassRecycle_Click")

        Exit Sub
EH:
        EH.LogError(Err, "frmMain:CommandSetMaxPassRecycle_Click")
    End Sub
    ''' <summary>
    ''' Selects the combo entry whose text exactly matches the product name of the stage's first
    ''' element; FindStringExact gives -1 when there is no match, which leaves nothing selected. An
    ''' empty name selects the first entry. A change of index raises SelectedIndexChanged, which
    ''' reassigns elements.
    ''' </summary>
    Private Sub UpdateElementsList(ByVal sFrom As String)
        On Error GoTo EH

        Dim sProdName As String

        sProdName = oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).Stages(nCurrentStage).PressureVessels(1).Elements(1).ProdName
        If sProdName <> "" Then
            'match element
            cboElements.SelectedIndex = cboElements.FindStringExact(sProdName)
        Else
            cboElements.SelectedIndex = 0
        End If

        Exit Sub
EH:
        EH.LogError(Err, "frmMain:UpdateElementsList")
    End Sub

    ''' <summary>
    ''' Only marks the drawing as needing a redraw; the element change itself runs in
    ''' SelectedIndexChanged.
    ''' </summary>
    Private Sub cboElements_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboElements.Click
        bDraw = True
    End Sub
    ''' <summary>
    ''' Assigns the chosen element product, using the pass's fouling factor. With mblnUseSameElement
    ''' it goes to every stage of the pass, otherwise only to the current stage. Flux and scaling
    ''' are then recalculated and the configuration is redrawn.
    ''' </summary>
    Private Sub cboElements_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboElements.SelectedIndexChanged

        On Error GoTo EH

        Dim sMsg As String
        Dim sEle As String
        Dim I As Short
        Dim dFF As Double

        If bFormLoaded = False Or _
           cboElements.SelectedItem Is Nothing Then
            Exit Sub
        End If

        sEle = cboElements.SelectedItem
        sMsg = chkValidElement(sEle)
        ' A non-empty message from chkValidElement is only shown; the assignment still goes ahead.
        If sMsg > "" Then
            MsgBox(sMsg)
        End If

        dFF = oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).fouling_factor

        If (mblnUseSameElement = True) Then
            'assign elements on all stages with the fouling_factor of the pass
            For I = 1 To oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).Stages.Count
                AssignElements(oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).Stages(I), sEle, "cboElements_SelectedIndexChanged", dFF)
            Next I
        Else
            AssignElements(oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).Stages(nCurrentStage), sEle, "cboElements_SelectedIndexChanged", dFF)
        End If

        CalcPassFlux(oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass), True, "cboElements")

        Scaling(False, "cboElements")

        'DrawConfiguration
        DrawConfiguration("frmMain:cboElements")

        Exit Sub
EH:
        EH.LogError(Err, "frmMain:cboElements_SelectedIndexChanged")
    End Sub

    ''' <summary>
    ''' Scans Panel1 in order and returns the first control whose name equals
    ''' cState.sCurrentActiveStage, converted to cSmartStage at run time, or Nothing when no name
    ''' matches.
    ''' </summary>
    Private Function GetCurrentSmartStage() As cSmartStage
        Dim I As Short
        Dim oS As cSmartStage
        GetCurrentSmartStage = Nothing
        For I = 0 To Panel1.Controls.Count - 1
            If Panel1.Controls.Item(I).Name = cState.sCurrentActiveStage Then
                oS = Panel1.Controls.Item(I)
                GetCurrentSmartStage = oS
                Exit For
            End If
        Next I

    End Function

    '---------- blend permeates configuration options

    Private Sub chkBlendPerm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkBlendPerm.Click
        'DrawConfiguration
        bDraw = True
        DrawConfiguration("frmMain:chkBlendPerm_Click")
    End Sub

    ''' <summary>
    ''' Acts only when the pass flag and the check box disagree, so events that repeat the current
    ''' state change nothing. A stored blend flow of 0 gets a default of 10 percent: of pass 1
    ''' permeate when the current pass is above 1, otherwise of the feed flow box (feed 100 gives
    ''' 10). In that case the feed flow's unit is copied onto the blend flow.
    ''' </summary>
    Private Sub chkBlendPerm_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkBlendPerm.CheckedChanged


        On Error GoTo EH
        Dim dFlow As Double

        If chkBlendPerm.Checked Then
            If oProject(CStr(nCurrentCase)).RO_System.bBlendPermeate = False Then
                oProject(CStr(nCurrentCase)).RO_System.bBlendPermeate = True
                If oProject(CStr(nCurrentCase)).RO_System.BlendPermeateFlow.Value = 0 Then
                    If nCurrentPass > 1 Then
                        dFlow = 0.1 * oProject(CStr(nCurrentCase)).RO_System.Passes(1).permeate_stream.Flow.Value  ' default % of first pass perm
                    Else
                        ' Non-numeric feed flow text makes CDbl fail, and the handler jumps to EH.
                        dFlow = 0.1 * CDbl(txtConfigFeedFlow.Text)    ' default % of feed flow
                    End If

                    oProject(CStr(nCurrentCase)).RO_System.BlendPermeateFlow.Unit = oProject(CStr(nCurrentCase)).WaterFed.Flow.Unit
                    oProject(CStr(nCurrentCase)).RO_System.BlendPermeateFlow.Unit_Index = oProject(CStr(nCurrentCase)).WaterFed.Flow.Unit_Index
                Else
                    dFlow = oProject(CStr(nCurrentCase)).RO_System.BlendPermeateFlow.Value
                End If
                ChangeBlendFlow(m_Blend.Enable, dFlow)
            End If
        Else
            If oProject(CStr(nCurrentCase)).RO_System.bBlendPermeate Then
                oProject(CStr(nCurrentCase)).RO_System.bBlendPermeate = False
                ChangeBlendFlow(m_Blend.Disable, 0)
            End If
        End If
        ShwBlendOption((nCurrentPass <> 0))


        Exit Sub
EH:
        EH.LogError(Err, "frmMain:chkBlendPerm_CheckedChanged")
    End Sub
    ''' <summary>
    ''' The flow box and its unit label are enabled only when shw is True and the check box is not
    ''' unchecked.
    ''' </summary>
    Private Sub ShwBlendOption(ByVal shw As Boolean)
        chkBlendPerm.Enabled = shw
        txtBlendPermFlow.Enabled = shw And chkBlendPerm.CheckState
        lblBlendPermFlowUnit.Enabled = shw And chkBlendPerm.CheckState
    End Sub
    '---------- stage recirculation
    Private Sub chkRecirc1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRecirc1.Click
        ' Unchecking clears StageRecirc, disables the recycle flow box and zeroes the current
        ' stage's recirculation fields. For pass 1 or 2 it also zeroes stage 1's recycle flow and
        ' clears that pass's cState flag, then redraws. Checking only sets StageRecirc and shows
        ' stored values; the model takes a flow when the box is left.
        On Error GoTo EH

        Dim oS As cStage

        oS = oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).Stages(nCurrentStage)

        If chkRecirc1.Checked = False Then
            If (oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).StageRecirc = True) Then
                oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).StageRecirc = False
            End If

            lblPass1ConcFlowUnit.Enabled = False
            txtPass1ConcFlow.Enabled = False
            shwStageRecirculation(oS, False)
            If nCurrentPass = 1 Then
                oProject(CStr(nCurrentCase)).RO_System.Passes(1).Stages(1).RecircleStream.Flow.Value = 0

                cState.bP1C_P1F = False
            End If
            If nCurrentPass = 2 Then
                oProject(CStr(nCurrentCase)).RO_System.Passes(2).Stages(1).RecircleStream.Flow.Value = 0

                cState.bP2C_P2F = False
            End If

            'DrawConfig
            bDraw = True
            DrawConfiguration("chkRecirc1_Click")

        Else

            If (oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).StageRecirc = False) Then
                oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).StageRecirc = True
            End If

            lblPass1ConcFlowUnit.Enabled = True
            txtPass1ConcFlow.Enabled = True
            shwStageRecirculation(oS, True)
        End If

        Exit Sub
EH:
        EH.LogError(Err, "frmMain:chkRecirc1_Click")
    End Sub

    Private Sub chkRecirc1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRecirc1.CheckedChanged


    End Sub

    ''' <summary>
    ''' Hiding zeroes both the three text boxes and the stage's flow, ratio and source stage.
    ''' Showing fills the boxes from the stage and shows "0" for any value that is zero or below.
    ''' </summary>
    Private Sub shwStageRecirculation(ByRef oS As cStage, ByVal shw As Boolean)
        If shw = False Then
            txtPass1ConcFlow.Text = "0"
            txtRecircRatio.Text = "0"
            txtRecircFrom.Text = "0"

            oS.RecircleStream.Flow.Value = 0
            oS.RecircleRatio = 0
            oS.RecircleFrom = 0
        Else
            txtPass1ConcFlow.Text = CStr(IIf(oS.RecircleStream.Flow.Value > 0, getFormatedNum(oS.RecircleStream.Flow.Value), "0"))
            txtRecircRatio.Text = CStr(IIf(oS.RecircleRatio > 0, getFormatedNum(oS.RecircleRatio), "0"))
            txtRecircFrom.Text = CStr(IIf(oS.RecircleFrom > 0, oS.RecircleFrom, "0"))
        End If

    End Sub

    ''' <summary>
    ''' Leaving the box commits its value through UpdateRecirc1.
    ''' </summary>
    Private Sub txtPass1ConcFlow_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPass1ConcFlow.Leave
        UpdateRecirc1()
    End Sub

    Private Sub txtPass1ConcFlow_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtPass1ConcFlow.KeyPress
        Dim eKeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter becomes a Tab, which moves focus, raises Leave and so commits the value.
        If eKeyAscii = 13 Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' The indices are copied at the start so the whole update targets one stage. Negative input
    ''' puts focus back and stores nothing. Zero clears the flow, source stage, ratio and the pass
    ''' flag, and non-numeric input clears only the flow. A positive flow is stored and its pass
    ''' flag set, and the source stage and ratio get defaults.
    ''' </summary>
    Private Sub UpdateRecirc1()
        '--------- Concentrate Flow feed vs conc. recycled flow

        Dim sAns As String
        Dim dTmp As Double
        Dim nPass As Short
        Dim nStage As Short
        Dim nCase As Short

        nPass = nCurrentPass
        nStage = nCurrentStage
        nCase = nCurrentCase

        On Error GoTo EH

        sAns = txtPass1ConcFlow.Text
        If IsNumeric(sAns) Then
            dTmp = oProject(CStr(nCase)).RO_System.Passes(nPass).feed_stream.Flow.Value + oProject(CStr(nCase)).RO_System.Passes(nPass).SideStream _
                - oProject(CStr(nCase)).RO_System.Passes(nPass).permeate_stream.Flow.Value
            If CDbl(sAns) <= 0 Then
                If sAns < 0 Then
                    txtPass1ConcFlow.Focus()
                Else
                    oProject(CStr(nCase)).RO_System.Passes(nPass).Stages(nStage).RecircleStream.Flow.Value = 0
                    txtPass1ConcFlow.Text = sNone
                    oProject(CStr(nCase)).RO_System.Passes(nPass).Stages(nStage).RecircleFrom = 0
                    oProject(CStr(nCase)).RO_System.Passes(nPass).Stages(nStage).RecircleRatio = 0
                    If nPass = 1 Then
                        cState.bP1C_P1F = False
                    End If
                    If nPass = 2 Then
                        cState.bP2C_P2F = False
                    End If
                End If
            Else
                oProject(CStr(nCase)).RO_System.Passes(nPass).Stages(nStage).RecircleStream.Flow.Value = CDbl(sAns)
                If nPass = 1 Then
                    cState.bP1C_P1F = True
                End If
                If nPass = 2 Then
                    cState.bP2C_P2F = True
                End If

                ' The source stage defaults to the last stage when the box is not numeric or names
                ' an earlier stage. With 3 stages, "2" becomes 3. A value at or above the stage
                ' count is left as typed and not written to the stage here.
                If IsNumeric(txtRecircFrom.Text) = False Then
                    'Stream Recirc default using last stage
                    txtRecircFrom.Text = oProject(CStr(nCase)).RO_System.Passes(nPass).Stages.Count
                    oProject(CStr(nCase)).RO_System.Passes(nPass).Stages(nStage).RecircleFrom = CInt(txtRecircFrom.Text)
                ElseIf txtRecircFrom.Text < oProject(CStr(nCase)).RO_System.Passes(nPass).Stages.Count Then
                    txtRecircFrom.Text = oProject(CStr(nCase)).RO_System.Passes(nPass).Stages.Count
                    oProject(CStr(nCase)).RO_System.Passes(nPass).Stages(nStage).RecircleFrom = CInt(txtRecircFrom.Text)
                End If

                ' A default ratio is stored only when RecycleRatio gives a positive value;
                ' otherwise the box stays as it is.
                If IsNumeric(txtRecircRatio.Text) = False Then
                    'Stream Recirc default using the recycle ratio from the pass recovery
                    Dim dRR As Single
                    dRR = RecycleRatio()
                    If dRR > 0 Then
                        txtRecircRatio.Text = getFormatedNum(dRR)
                        oProject(CStr(nCase)).RO_System.Passes(nPass).Stages(nStage).RecircleRatio = dRR
                    End If

                End If

            End If

        Else

            oProject(CStr(nCase)).RO_System.Passes(nPass).Stages(nStage).RecircleStream.Flow.Value = 0
            txtPass1ConcFlow.Text = sNone

        End If

        'redraw configuration
        bDraw = True
        DrawConfiguration("frmMain:Recirc1")

        Exit Sub
EH:
        EH.LogError(Err, "frmMain:UpdateRecirc1")
    End Sub

    ''' <summary>
    ''' Returns 1 / (1 - recovery) for a recovery above 0 and below 0.99, else 0. A recovery of 0.75
    ''' gives 4. The upper bound keeps the divisor from nearing zero.
    ''' </summary>
    Private Function RecycleRatio() As Double
        '--------- calculate the Recycle Ratio from the pass recovery when it is below 0.99
        Dim dRo As Double
        Dim dRR As Double


        dRo = oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).Recovery
        If dRo > 0 AndAlso oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).Recovery < 0.99 Then
            dRR = 1 / (1 - dRo)
        End If
        RecycleRatio = dRR

    End Function

    ''' <summary>
    ''' Unchecking zeroes pass 1's side stream and recirculation option, shows 0 in the box and
    ''' hands on to UpdateRecirc2. Checking only enables the box and the max-recycle button and sets
    ''' bP2C_P1F; no flow is stored until one of them is used.
    ''' </summary>
    Private Sub chkRecirc2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRecirc2.Click

        On Error GoTo EH

        If chkRecirc2.Checked = False Then
            txtPass2ConcFlow.Enabled = False
            CommandSetMaxPassRecycle.Enabled = False
            oProject(CStr(nCurrentCase)).RO_System.Passes(1).SideStream = 0
            oProject(CStr(nCurrentCase)).RO_System.Passes(1).RecircOption = 0
            txtPass2ConcFlow.Text = CStr(0)
            UpdateRecirc2()
        Else
            txtPass2ConcFlow.Enabled = True
            CommandSetMaxPassRecycle.Enabled = True
            bP2C_P1F = True
        End If

        Exit Sub
EH:
        EH.LogError(Err, "frmMain:chkRecirc2_Click")
    End Sub

    ''' <summary>
    ''' Leaving the box commits the pressure through UpdateFeedPressure.
    ''' </summary>
    Private Sub txtFeedPress_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFeedPress.Leave
        UpdateFeedPressure()
    End Sub

    Private Sub txtFeedPress_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFeedPress.KeyPress
        Dim eKeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter becomes a Tab, so the Leave handler applies the value.
        If eKeyAscii = 13 Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
        End If
    End Sub
    ''' <summary>
    ''' Empty text, sNone or "0" means no feed pressure: the box shows sNone, FeedPressureInput gets
    ''' 0 and the current stage's booster pump power is zeroed. Other numeric text goes to
    ''' FeedPressureInput as typed. Non-numeric text leaves the model unchanged, and the
    ''' configuration is redrawn in every case.
    ''' </summary>
    Private Sub UpdateFeedPressure()

        Dim dAns As Double
        Dim sAns As String

        sAns = txtFeedPress.Text
        If sAns = "" Or sAns = sNone Or sAns = "0" Then
            txtFeedPress.Text = sNone
            FeedPressureInput(0)
            oProject(CStr(nCurrentCase)).RO_System.Passes(nCurrentPass).Stages(nCurrentStage).BoosterPump.PumpPower.Value = 0
        ElseIf IsNumeric(sAns) Then
            dAns = CDbl(sAns)
            FeedPressureInput(dAns)

        End If

        'redraw configuration
        bDraw = True
        DrawConfiguration("frmMain:UpdateFeedPressure")

    End Sub
End Class
