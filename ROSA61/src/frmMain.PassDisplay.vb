' Fills the pass and stage configuration controls of the main form from the current case in
' oProject, and keeps the system feed, permeate and recovery totals in step. DisplayPassData
' copies one pass's flows, recovery, pump efficiency, flux, degas and dosing settings into the
' controls. It calls ShwPassRecirculation, which can set pass 1's recirculation option and
' concentrate ratio and then hands an adjusted feed flow to ChangeSystemFeed, which writes it into
' three project streams and recomputes system recovery. The stage combo's Click handler sets a
' flag that SelectedIndexChanged reads before it recolours the stage diagram, sets captions and
' enabled states, and calls CfgFeedPonScreen to choose which pass fields show from the stage 1
' booster pressures.
Option Strict Off
Option Explicit On 
Imports RosaCalcEngine
Imports C1.Win.C1TrueDBGrid
Imports Microsoft.Office.Core
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub DisplayPassData(ByRef oPass As cSystemPass, ByVal sFrom As String)
        On Error GoTo ErrHandler
        'this procedure displays passdata on the configuration tab
        Dim bDegasOption As Short
        Dim decDegas As Single, decPH As Single
        Dim sChemName As String
        Dim bPrvDgDefined As Boolean
        'so we have stage x in pass y screen set up.

        If Not oPass Is Nothing Then
            With oPass
                ' Stored in the form-level flag so later code can read the result of SameBackP for
                ' this pass.
                mblnSameBackPressure = SameBackP(oPass)
                ShwComboText(cboDosingChem, 0, .SideFeed.Dosing_Chem.RName)
                txtFoulingFactor.Text = Format(.fouling_factor, "0.00")
                ' A zero side stream shows sNone. With more than one pass, a positive pass 2 side
                ' stream then overwrites this text with the raw value, without getFormatedNum.
                txtPass2ConcFlow.Text = IIf(.SideStream <> 0, getFormatedNum(.SideStream), sNone)
                If cState.nPasses > 1 Then
                    If oProject(cState.nCurrentCase).RO_System.Passes(2).SideStream > 0 Then
                        txtPass2ConcFlow.Text = oProject(cState.nCurrentCase).RO_System.Passes(2).SideStream
                    End If
                End If
                'need to determine the wd for this stage in pass...
                FillStages(.Stages.Count, "DisplayPassData")
                txtConfigFeedFlow.Text = getFormatedNum(.feed_stream.Flow.Value)
                lblCfgFeedFlowUnit.Text = .feed_stream.Flow.Unit
                txtConfigPermFlow.Text = getFormatedNum(.permeate_stream.Flow.Value)
                lblCfgPermFlowUnit.Text = .permeate_stream.Flow.Unit
                ' Recovery is held as a fraction, so 0.7534 becomes 75.34 after scaling by 100 and
                ' rounding to two places.
                txtConfigRecovery.Text = getFormatedNum(Math.Round(.Recovery * 100, 2))
                lblBlendPermFlowUnit.Text = .feed_stream.Flow.Unit
                lblPass1ConcFlowUnit.Text = .feed_stream.Flow.Unit
                lblPass2ConcFlowUnit.Text = .feed_stream.Flow.Unit

                'need to get here the wd within the stage
                udStagesInPass.Text = .Stages.Count

                ' Efficiency is also a fraction: 0.85 shows as "85.0". A stored zero shows the
                ' default 80 instead, as "80.0".
                Dim decEff As Single = CSng(.Pump.Efficiency * 100)
                Dim decDefault As Single = 80
                txtPumpEff.Text = IIf(Not .Pump.Efficiency = 0, decEff.ToString("#.0"), decDefault.ToString("#.0"))
                ' The pass 1 concentrate flow field is usable only while the pass has stage
                ' recirculation.
                If .StageRecirc Then
                    txtPass1ConcFlow.Enabled = True
                    lblPass1ConcFlowUnit.Enabled = True
                Else
                    txtPass1ConcFlow.Enabled = False
                    lblPass1ConcFlowUnit.Enabled = False
                End If

                ' Both branches reach ShwPassRecirculation, so the system feed is recomputed each
                ' time a pass is displayed; only option 2 enables the pass 2 concentrate controls
                ' there.
                If .RecircOption = 2 Then
                    ShwPassRecirculation(True, oPass.PassNum, "frmMain:DisplayPassData")
                Else
                    ShwPassRecirculation(False, oPass.PassNum, "frmMain:DisplayPassData")
                End If

                ' If either the stored flux or the total area is zero, the stored flux is not
                ' shown and CalcPassFlux is asked to work it out instead.
                If .Ave_Flux.Value = 0 Or .TotalArea.Value = 0 Then
                    CalcPassFlux(oPass, True, "frmMain:DisplayPassData")
                Else
                    txtConfigPermFlux.Text = Format(.Ave_Flux.Value, "0.00")
                    lblPermFluxUnit.Text = .Ave_Flux.Unit
                End If

                'now need to addres the degas transfer issues:
                If oProject(cState.nCurrentCase).RO_System.Passes.Count > 1 Then
                    decDegas = CSng(oProject(cState.nCurrentCase).RO_System.Passes(2).SideFeed.DegasData)
                    bDegasOption = oProject(cState.nCurrentCase).RO_System.Passes(2).SideFeed.DegasOption
                    bPrvDgDefined = True
                End If
                ' Single-pass case. Option 1 keeps a fraction shown as a percentage, so 0.25
                ' becomes "25.00". Option 2 shows the stored value unscaled. Any other option
                ' leaves the controls as they were.
                If bPrvDgDefined = False Then
                    Select Case .SideFeed.DegasOption
                        Case 0
                            txtPctDegas.Text = sNone
                            rbNoDegas.Checked = True
                            txtPctDegas.Enabled = False
                        Case 1
                            rbPctCarbonRem.Checked = True
                            txtPctDegas.Enabled = True
                            txtPctDegas.Text = IIf(.SideFeed.DegasData <> 0, _
                            Format(.SideFeed.DegasData * 100, "0.00"), sNone)
                        Case 2
                            txtPctDegas.Text = IIf(.SideFeed.DegasData <> 0, _
                            .SideFeed.DegasData, sNone)
                            rbCO2Press.Checked = True
                            txtPctDegas.Enabled = True
                    End Select
                End If
                ' Multi-pass while pass 2 is shown: this reads the pass's own side feed, which is
                ' the same pass 2 data captured above.
                If bPrvDgDefined = True And .PassNum = 2 Then
                    Select Case .SideFeed.DegasOption
                        Case 0
                            txtPctDegas.Text = sNone
                            rbNoDegas.Checked = True
                            txtPctDegas.Enabled = False
                        Case 1
                            rbPctCarbonRem.Checked = True
                            txtPctDegas.Enabled = True
                            txtPctDegas.Text = IIf(.SideFeed.DegasData <> 0, _
                            Format(.SideFeed.DegasData * 100, "0.00"), sNone)
                        Case 2
                            txtPctDegas.Text = IIf(.SideFeed.DegasData <> 0, _
                            .SideFeed.DegasData, sNone)
                            rbCO2Press.Checked = True
                            txtPctDegas.Enabled = True
                    End Select
                End If
                ' Multi-pass while pass 1 is shown: pass 2's captured degas values are displayed,
                ' and unlike the other two blocks, txtPctDegas.Enabled is left unchanged.
                If bPrvDgDefined = True And .PassNum = 1 Then
                    Select Case bDegasOption
                        Case 0
                            txtPctDegas.Text = sNone
                            rbNoDegas.Checked = True
                        Case 1
                            rbPctCarbonRem.Checked = True
                            txtPctDegas.Text = IIf(decDegas <> 0, _
                            Format(decDegas * 100, "0.00"), sNone)
                        Case 2
                            txtPctDegas.Text = IIf(decDegas <> 0, _
                            decDegas, sNone)
                            rbCO2Press.Checked = True
                    End Select
                End If
            End With
            ' This only enables the blend flow field; nothing in this routine disables it.
            If chkBlendPerm.Checked And chkBlendPerm.Enabled Then
                txtBlendPermFlow.Enabled = True
            End If
            ' Dosing follows the same precedence as degas: with more than one pass, pass 2's
            ' chemical and pH are shown. The four tests below are mutually exclusive, so exactly
            ' one sets the combo and pH field.
            If oProject(cState.nCurrentCase).RO_System.Passes.Count > 1 Then
                sChemName = oProject(cState.nCurrentCase).RO_System.Passes(2).SideFeed.Dosing_Chem.RName
                decPH = CSng(oProject(cState.nCurrentCase).RO_System.Passes(2).SideFeed.PH)
                bPrvDgDefined = True
            End If
            ' An empty chemical name selects the sNone entry and blanks the pH.
            If Not bPrvDgDefined And oPass.SideFeed.Dosing_Chem.RName = "" Then
                cboDosingChem.SelectedIndex = cboDosingChem.FindStringExact(sNone)
                txtAdjPh.Text = sNone
            End If
            If Not bPrvDgDefined And Not oPass.SideFeed.Dosing_Chem.RName = "" Then
                cboDosingChem.SelectedIndex = cboDosingChem.FindStringExact(oPass.SideFeed.Dosing_Chem.RName)
                txtAdjPh.Text = oPass.SideFeed.PH
            End If
            If bPrvDgDefined And sChemName = "" Then
                cboDosingChem.SelectedIndex = cboDosingChem.FindStringExact(sNone)
                txtAdjPh.Text = sNone
            End If
            If bPrvDgDefined And Not sChemName = "" Then
                cboDosingChem.SelectedIndex = cboDosingChem.FindStringExact(sChemName)
                txtAdjPh.Text = decPH
            End If
        End If
        ' Runs whether or not oPass was given. Element types are refilled only for water type IDs
        ' 7 and 8 when special elements are off; pass 2 then gets the list for type 1 instead of
        ' the feed's own type.
        Dim iWaterType As Short
        iWaterType = oProject(cState.nCurrentCase).RO_System.feed_stream.WaterType_ID
        If cState.bSpecialElements = False Then
            If iWaterType = 7 Or iWaterType = 8 Then
                If cState.nCurrentPass = 2 Then 'pass2
                    FillElementTypes(1, "frmMain:DisplayPassData (seawater special)")
                Else
                    FillElementTypes(iWaterType, "frmMain:DisplayPassData (seawater special)")
                End If
            End If
        End If
        'actually, call the element lib update before the info appears on screen
        UpdateElementsList("frmMain:DisplayPassData")
        ' nCurrentStage is 1-based and the combo is 0-based, so stage 1 selects index 0. Once the
        ' form is loaded, a changed index raises SelectedIndexChanged with the direct-click flag
        ' false, so the diagram is not recoloured.
        cboStageInPass.SelectedIndex = cState.nCurrentStage - 1
        DrawConfiguration("frmMain:DisplayPassData")
        FinalRecircControlsState()

        Exit Sub
ErrHandler:
        EH.LogError(Err, "frmMain:DisplayPassData")

    End Sub

    ''' <summary>
    ''' When shw is True and pass 1 is current, this forces RecircOption to 2 and sets Conc_Ratio to
    ''' side stream over feed, for example 10 over 100 gives 0.1. A zero feed leaves the ratio
    ''' unchanged. With shw False, the controls are left as they are.
    ''' </summary>
    Private Sub ShwPassRecirculation(ByVal shw As Boolean, ByVal nCurrentPass As Short, ByVal sFrom As String)
        On Error GoTo ErrHandler
        Dim fd As Double, fd2 As Double, fd3 As Double
        If shw = True Then
            Me.lblPass2ConcFlowUnit.Enabled = True
            Me.txtPass2ConcFlow.Enabled = True
            If cState.nCurrentPass = 1 Then
                oProject(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).RecircOption = 2
                Me.txtPass2ConcFlow.Text = getFormatedNum(oProject(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).SideStream)
                If oProject(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).feed_stream.Flow.Value > 0 Then
                    fd3 = oProject(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).SideStream / oProject(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).feed_stream.Flow.Value
                    oProject(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).Conc_Ratio = fd3
                End If
            End If
        End If
        ' The system feed is the pass 1 feed, plus blend flow (single pass only), minus the pass 1
        ' recirculated side stream. For example 110 + 5 - 10 = 105.
        If oProject(cState.nCurrentCase).RO_System.Passes(1).RecircOption = 2 Then
            fd = oProject(cState.nCurrentCase).RO_System.Passes(1).SideStream
        Else
            fd = 0
        End If
        If oProject(cState.nCurrentCase).RO_System.bBlendPermeate And oProject(cState.nCurrentCase).RO_System.Passes.Count = 1 Then
            fd2 = oProject(cState.nCurrentCase).RO_System.BlendPermeateFlow.Value
        Else
            fd2 = 0
        End If
        ChangeSystemFeed(oProject(cState.nCurrentCase).RO_System.Passes(1).feed_stream.Flow.Value + fd2 - fd, "frmMain:ShwPassRecirculation")
        Exit Sub
ErrHandler:
        EH.LogError(Err, "frmMain:ShwPassRecirculation")
    End Sub

    ''' <summary>
    ''' The same value goes into the RO system feed, WaterFed and Fed_Adjusted, so all three stay
    ''' equal. The unit label always comes from pass 1's feed stream.
    ''' </summary>
    Private Sub ChangeSystemFeed(ByVal fd As Double, ByVal sFrom As String)
        On Error GoTo ErrHandler
        'this function changes the system feed
        Dim fd2 As Double, sUnit As String
        oProject(cState.nCurrentCase).RO_System.feed_stream.Flow.Value = fd
        oProject(cState.nCurrentCase).WaterFed.Flow.Value = fd
        oProject(cState.nCurrentCase).Fed_Adjusted.Flow.Value = fd
        FormatFeedFlow(fd)
        sUnit = oProject(cState.nCurrentCase).RO_System.Passes(1).feed_stream.Flow.Unit
        Me.lblSysFeedFlowData.Text = getFormatedNum(fd) & " " & sUnit
        ' A zero feed gives a recovery of 0, as in ChangeSystemPerm.
        If fd > 0 Then fd2 = oProject(cState.nCurrentCase).RO_System.permeate_stream.Flow.Value / fd
        oProject(cState.nCurrentCase).RO_System.Recovery = fd2
        Me.lblSysRecoveryData.Text = getFormatedNum(fd2 * 100) & "%"
        ' fd2 is reused here to hold the permeate flow for its label.
        fd2 = oProject(cState.nCurrentCase).RO_System.permeate_stream.Flow.Value
        Me.lblSysPermFlowData.Text = getFormatedNum(fd2) & " " & sUnit
        Exit Sub
ErrHandler:
        EH.LogError(Err, "frmMain:ChangeSystemFeed")
    End Sub

    ''' <summary>
    ''' Only a user click sets this flag; index changes made in code leave it false, so the diagram
    ''' recolouring in SelectedIndexChanged is skipped for them.
    ''' </summary>
    Private Sub cboStageInPass_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStageInPass.Click
        bDirectClickOnStageCombo = True
    End Sub

    Private Sub cboStageInPass_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStageInPass.SelectedIndexChanged
        On Error GoTo ErrHandler
        If bFormLoaded = False Then Exit Sub
        Dim nCurStage As Short, nCurPass As Integer, q As Integer
        Dim sArg As String, I As Short
        Dim oPass As cSystemPass, nMS As Short

        ' Every Panel1 control whose name starts with P1 or P2 is greyed first, then the one named
        ' from pass and stage is highlighted, for example "P2S3" for pass 2 stage 3. The flag is
        ' cleared so the next programmatic change skips this.
        If bDirectClickOnStageCombo = True Then
            nCurStage = cboStageInPass.SelectedIndex + 1
            sArg = "P" & cState.nCurrentPass & "S" & nCurStage
            'now loop through the controls in the panel control and change which stage looks selected:
            For I = 0 To Panel1.Controls.Count - 1
                If Panel1.Controls(I).Name.StartsWith("P1") Or _
                    Panel1.Controls(I).Name.StartsWith("P2") Then
                    Panel1.Controls(I).BackColor = cState.rgbInActiveColor
                End If
            Next
            For I = 0 To Panel1.Controls.Count - 1
                If Panel1.Controls(I).Name = sArg Then
                    Panel1.Controls(I).BackColor = cState.rgbActiveColor
                End If
            Next
            bDirectClickOnStageCombo = False
        End If
        I = cboStageInPass.SelectedIndex
        ' An index of -1 (no selection) keeps the previous current stage.
        If I > -1 Then cState.nCurrentStage = I + 1

        oPass = oProject(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass)

        nCurPass = oPass.ID
        'first modify the groupbox caption:
        If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
            Dim sPass As String = "#" & cState.nCurrentPass & rm.GetString("StagePassConfigA")
            sPass = sPass & "#" & cState.nCurrentStage & rm.GetString("StagePassConfigB")

            grpStageConfig.Text = sPass
            grpPassConfig.Text = rm.GetString("PassConfig#") & "#" & cState.nCurrentPass
            If cState.nCurrentStage = 1 Then
                CfgFeedPonScreen(cState.nCurrentPass)
                lblFeedPress.Text = rm.GetString("Feed Pressure")
            Else
                lblFeedPress.Text = rm.GetString("Boost")
            End If
        End If

        If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
            grpStageConfig.Text = "Configuration for Stage " & cState.nCurrentStage & " in Pass " & cState.nCurrentPass
            grpPassConfig.Text = "Configuration for Pass " & cState.nCurrentPass
            If cState.nCurrentStage = 1 Then
                CfgFeedPonScreen(cState.nCurrentPass)
                lblFeedPress.Text = "Feed Pressure:"
            Else
                lblFeedPress.Text = "Boost:"
            End If
        End If

        ' Stage 1 of pass 2 takes its pressure from the boost combo, so the pressure field is
        ' usable only when that combo reads "Spec". Every other stage accepts a typed pressure.
        If cState.nCurrentStage = 1 And cState.nCurrentPass = 1 Then
            txtFeedPress.Enabled = True
            lblFeedPress.Enabled = True
            lblConfigFeedPressUnit.Enabled = True
            cboBoost.Enabled = False
        ElseIf cState.nCurrentStage = 1 And cState.nCurrentPass = 2 Then
            cboBoost.Enabled = True
            If cboBoost.Text = "Spec" Then
                txtFeedPress.Enabled = True
                lblFeedPress.Enabled = True
                lblConfigFeedPressUnit.Enabled = True
            Else
                txtFeedPress.Enabled = False
                lblFeedPress.Enabled = False
                lblConfigFeedPressUnit.Enabled = False
            End If
        Else
            txtFeedPress.Enabled = True
            lblFeedPress.Enabled = True
            lblConfigFeedPressUnit.Enabled = True
            cboBoost.Enabled = False
        End If
        ' With two passes, the checks below can override the feed pressure field set above. Stage
        ' 1 of pass 2 disables it even when cboBoost reads "Spec", and its recirculation box is
        ' ticked only when stage 1's recirculated stream flow is above zero.
        If cState.nPasses = 2 Then
            If cState.nCurrentStage = 1 And cState.nCurrentPass = 1 Then
                chkBlendPerm.Enabled = False
                txtBlendPermFlow.Enabled = False
                chkRecirc1.Enabled = True
                If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
                    chkRecirc1.Text = rm.GetString("P1ConcP1Feed")
                Else
                    chkRecirc1.Text = "Pass 1 Conc to Pass 1 Feed"
                End If

                chkRecirc2.Enabled = True
                txtPass2ConcFlow.Enabled = True
                txtFeedPress.Enabled = True
            End If
            If cState.nCurrentStage > 1 And cState.nCurrentPass = 1 Then
                chkBlendPerm.Enabled = False
                txtBlendPermFlow.Enabled = False
                chkRecirc1.Enabled = False
                chkRecirc2.Enabled = True
                txtPass2ConcFlow.Enabled = True
                txtFeedPress.Enabled = True
            End If
            If cState.nCurrentStage = 1 And cState.nCurrentPass = 2 Then
                chkBlendPerm.Enabled = True
                chkRecirc1.Enabled = True
                If oProject(cState.nCurrentCase).RO_System.Passes(2).Stages(1).RecircleStream.Flow.Value > 0 Then
                    chkRecirc1.Checked = True
                Else
                    chkRecirc1.Checked = False
                End If
                If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
                    chkRecirc1.Text = rm.GetString("P2ConcP2Feed")
                Else
                    chkRecirc1.Text = "Pass 2 Conc to Pass 2 Feed"
                End If
                chkRecirc2.Enabled = False
                txtPass2ConcFlow.Enabled = False
                txtFeedPress.Enabled = False
            End If
            If cState.nCurrentStage > 1 And cState.nCurrentPass = 2 Then
                chkBlendPerm.Enabled = True
                chkRecirc1.Enabled = False
                chkRecirc2.Enabled = False
                txtPass2ConcFlow.Enabled = False
                txtFeedPress.Enabled = True
            End If
        Else
            If cState.nCurrentStage = 1 Then
                chkBlendPerm.Enabled = True
                chkRecirc1.Enabled = True

                If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
                    chkRecirc1.Text = rm.GetString("P1ConcP1Feed")
                Else
                    chkRecirc1.Text = "Pass 1 Conc to Pass 1 Feed"
                End If

                chkRecirc2.Enabled = False
                txtPass2ConcFlow.Enabled = False
                txtFeedPress.Enabled = True

            End If
            If cState.nCurrentStage > 1 Then
                chkBlendPerm.Enabled = True
                chkRecirc1.Enabled = False
                chkRecirc2.Enabled = False
                txtPass2ConcFlow.Enabled = False
                txtFeedPress.Enabled = True
            End If

        End If
        ' The value 12 is passed unchanged to DisplayPVStagesinPass.
        nMS = 12 ' Us units

        DisplayPVStagesinPass(oPass, nMS, cState.nCurrentStage, q, "cboStageInPass_SelectedIndexChanged")
        Dim iNumPV As Short
        ' A stage with zero pressure vessels shows 1. The element count comes from the first
        ' pressure vessel only, and zero likewise shows 1.
        iNumPV = oProject(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).Stages(cState.nCurrentStage).Num_PVs
        If iNumPV = 0 Then iNumPV = 1
        txtNumPV.Text = iNumPV
        iNumPV = oProject(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).Stages(cState.nCurrentStage).PressureVessels(1).Elements.Count
        If iNumPV = 0 Then iNumPV = 1
        txtNumElements.Text = iNumPV
        UpdateStageInfo("cboStageInPass_SelectedIndexChanged")
        Exit Sub
ErrHandler:
        EH.LogError(Err, "frmMain:cboStageInPass_SelectedIndexChanged")
    End Sub

    ''' <summary>
    ''' bbp is the current pass's stage 1 booster pressure and dSum is the total over all passes.
    ''' With no boosters, feed, permeate and recovery all show. With one pass and a booster, only
    ''' feed shows. In a two-pass case with a 50 booster on pass 2 only, pass 2 has dSum = bbp, so
    ''' only feed shows; pass 1 has bbp 0, so feed, permeate and recovery show.
    ''' </summary>
    Private Sub CfgFeedPonScreen(ByVal iCurPass As Short)
        On Error GoTo ErrHandler
        Dim dSum As Double = 0
        Dim iPass As Short, bbp As Double

        bbp = oProject(cState.nCurrentCase).RO_System.Passes(iCurPass).Stages(1).BoosterPump.Pressure.Value

        For iPass = 1 To oProject(cState.nCurrentCase).RO_System.Passes.Count
            dSum = dSum + oProject(cState.nCurrentCase).RO_System.Passes(iPass).Stages(1).BoosterPump.Pressure.Value
        Next

        If dSum > 0 Then
            'there are some pumps beside the feed pump
            'ro system may not be heterogenous
            If oProject(cState.nCurrentCase).RO_System.Passes.Count > 1 Then
                If bbp > 0 Then
                    If dSum = bbp Then
                        ShwPassFeed(True)
                        ShwPassPerm(False)
                        ShwPassRecovery(False)
                    Else
                        ' Reached when more than one pass carries a booster; only pass 1 keeps its
                        ' feed field.
                        If iCurPass = 1 Then

                            ShwPassFeed(True) 'feed pressure should show
                        Else
                            ShwPassFeed(False)
                        End If
                        ShwPassPerm(False)
                        ShwPassRecovery(False)
                    End If
                Else
                    'non heterogenous system
                    ShwPassPerm(True)
                    If iCurPass = 1 Then
                        ShwPassFeed(True) 'feed pressure should show
                        ShwPassRecovery(True)
                    Else
                        ShwPassFeed(False)
                        ShwPassRecovery(False)
                    End If
                End If
            Else
                ShwPassFeed(True) 'feed pressure should show
                ShwPassPerm(False)
                ShwPassRecovery(False)
            End If
        Else
            ShwPassFeed(True) 'feed pressure should show
            ShwPassPerm(True)
            ShwPassRecovery(True)

        End If
        Exit Sub
ErrHandler:
        EH.LogError(Err, "frmMain:CfgFeedPonScreen")
    End Sub
End Class
