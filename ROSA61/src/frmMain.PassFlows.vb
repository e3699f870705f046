Option Strict Off
Option Explicit On
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ' This function displays stages in pass
    Private Sub DisplayPVStagesinPass(ByRef oPass As cSystemPass, ByVal intIdx As Short, ByVal nCurrentStage As Integer, ByVal lngPVID As Integer, ByVal sFrom As String)


        On Error GoTo ErrorHandler

        Dim bFound As Boolean

        If oPass Is Nothing Then
            Return
        End If

        ' Display pass data
        If intIdx = 6 Then

            DisplayPassData(oPass, "frmMain:DisplayPVStagesinPass")

        Else

            ' Using nCurrentStage, display data for selected stage in pass
            ' Display checked status of chkUseSameElement & chkSameBackPressure
            ' Display element and membrane data for all
            For i As Short = 1 To oPass.Stages.Count
                ' Stages are matched by ID here.
                If oPass.Stages(i).ID = nCurrentStage Then

                    ' 4/29/05 - set the new stage recirculate ratio back to 0
                    If nCurrentStage > 1 Then
                        ' Selecting any stage after the first clears its recirculation source,
                        ' ratio and flow.
                        oPass.Stages(i).RecircleFrom = 0
                        oPass.Stages(i).RecircleRatio = 0
                        oPass.Stages(i).RecircleStream.Flow.Value = 0
                    End If

                    ' Display stage data (feed pressure, pump efficiency, back pressure)
                    If intIdx = 12 Then

                        ' This call indexes the stage collection by nCurrentStage, not by the loop
                        ' index i.
                        DisplayStageData(oPass.Stages(nCurrentStage), "frmMain:DisplayPVStagesinPass")

                        ' Control Use Same Element & Same Back Pressure check box
                        chkUseSameElement.Checked = mblnUseSameElement
                        chkSameBackPressure.Checked = mblnSameBackPressure

                        bFound = True
                        Exit For

                    Else
                        ' Only the first pressure vessel of a stage is compared with lngPVID.
                        If oPass.Stages(i).PressureVessels(1).ID = lngPVID Then

                            ' Display pressure vessel data to txtNumElements
                            If intIdx = 7 Then
                                DisplayPVData(oPass.Stages(i).PressureVessels.PVs)
                                bFound = True
                                Exit For

                            Else
                                ' Display 1st element in pressure vessel
                                If oPass.Stages(i).PressureVessels(1).Elements.Count > 0 Then
                                    ShwEleProduct(oPass.Stages(i).PressureVessels(1).Elements.Element)
                                End If
                            End If
                        End If  '  oPass.Stages(i).PressureVessels(1).ID == lngPVID
                    End If  '   intIdx = 12
                End If  '    oPass.Stages(i).ID = nCurrentStage

                ' Leaves the loop as soon as one stage has been displayed.
                If bFound Then
                    Exit For
                End If

            Next
        End If  ' intIdx = 6

        Exit Sub

ErrorHandler:
        Call EH.LogError(Err, "frmMain:DisplayPVStagesinPass")
    End Sub

    ''' <summary>
    ''' The calculated-feed label is visible exactly when the feed inputs are hidden.
    ''' </summary>
    Private Sub ShwPassFeed(ByVal shw As Boolean)

        ' Show Configure Feed
        Me.txtConfigFeedFlow.Visible = shw
        Me.lblCfgFeedFlow.Visible = shw
        Me.lblCfgFeedFlowUnit.Visible = shw

        ' If configure feed is not shown then
        ' show calculated label
        If shw = False Then
            Me.lblCalcFeed.Visible = True
        Else
            Me.lblCalcFeed.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' The calculated-permeate label replaces both the flow and the flux inputs when they are
    ''' hidden.
    ''' </summary>
    Private Sub ShwPassPerm(ByVal shw As Boolean)

        ' Show Configure PermFlow
        Me.txtConfigPermFlow.Visible = shw
        Me.lblCfgPermFlow.Visible = shw
        Me.lblCfgPermFlowUnit.Visible = shw
        Me.txtConfigPermFlux.Visible = shw
        Me.lblCfgPermFlux.Visible = shw
        Me.lblPermFluxUnit.Visible = shw

        ' If configure perm is not shown then
        ' show calculated label
        If shw = False Then
            Me.lblCalcPerm.Visible = True
        Else
            Me.lblCalcPerm.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' The calculated-recovery label is visible exactly when the recovery input is hidden.
    ''' </summary>
    Private Sub ShwPassRecovery(ByVal shw As Boolean)

        ' Show Configure Recovery
        Me.txtConfigRecovery.Visible = shw
        Me.lblCfgRecUnit.Visible = shw
        Me.lblCfgRecovery.Visible = shw

        ' If configure recovery is not shown then
        ' show calculated label
        If shw = False Then
            Me.lblCalcRecovery.Visible = True
        Else
            Me.lblCalcRecovery.Visible = False
        End If

    End Sub

    Private Sub DisplayStageData(ByRef oStage As cStage, ByVal sfrom As String)

        On Error GoTo ErrorHandler

        Dim dblOrigEfficiency As Single
        Dim dblMinEfficiency As Single

        If oStage Is Nothing Then
            Exit Sub
        End If

        ' The total elements count assumes every vessel holds as many elements as vessel 1. For
        ' example, 6 elements times 4 vessels gives 24.
        With oStage

            ' Display number of elements in stage (# elements each PV * # PVs)
            Me.lblTotalElementsInStage.Text = CStr(oStage.PressureVessels(1).Elements.Count * oStage.Num_PVs)

            ' Display pressure unit
            Me.lblConfigFeedPressUnit.Text = oProject.sPressUnit
            Me.lblBackPressUnit.Text = oProject.sPressUnit

            ' Display feed and back pressure
            Me.txtFeedPress.Text = IIf(.BoosterPump.Pressure.Value <> 0.0, _
                                        getFormatedNum(.BoosterPump.Pressure.Value), sNone)
            'Convert efficiency ratio to percent for screen display
            dblOrigEfficiency = CSng(.BoosterPump.Efficiency * 100)
            ' 80 is shown when an adjustable pump has no stored efficiency. A stored ratio of 0.85
            ' is shown as 85.0.
            dblMinEfficiency = 80

            If .ID = 1 Then
                ' Always allow change of pump efficiency for 1st stage
                Me.lblPumpEff.Enabled = True
                Me.lblPumpPct.Enabled = True
                Me.txtPumpEff.Enabled = True

                Me.txtPumpEff.Text = IIf(.BoosterPump.Efficiency <> 0.0, _
                                      dblOrigEfficiency.ToString("#.0"), dblMinEfficiency.ToString("#.0"))

            ' Stages after the first are editable only when they have a booster pressure above
            ' zero.
            ElseIf .BoosterPump.Pressure.Value > 0 Then
                ' Don't allow changes in pump efficiency if stages 2, 3, 4,...have no booster pumps
                Me.lblPumpEff.Enabled = True
                Me.lblPumpPct.Enabled = True
                Me.txtPumpEff.Enabled = True

                Me.txtPumpEff.Text = IIf(.BoosterPump.Efficiency <> 0.0, _
                                        dblOrigEfficiency.ToString("#.0"), dblMinEfficiency.ToString("#.0"))
            Else
                ' Without a booster pump the efficiency box is disabled and left blank unless an
                ' efficiency is stored.
                Me.lblPumpEff.Enabled = False
                Me.lblPumpPct.Enabled = False
                Me.txtPumpEff.Enabled = False

                Me.txtPumpEff.Text = IIf(.BoosterPump.Efficiency <> 0.0, _
                                        dblOrigEfficiency.ToString("#.0"), CStr(""))
            End If

            Me.txtBackPress.Text = IIf(.BackPressure.Value <> 0.0, _
                                        getFormatedNum(.BackPressure.Value), sNone)

            ' Recycle amount and flow
            Me.txtPass1ConcFlow.Text = IIf(.RecircleStream.Flow.Value > 0, _
                            getFormatedNum(.RecircleStream.Flow.Value), sNone)

        End With

        ' Show/Enable Recirculate Controls
        FinalRecircControlsState()
        ' The combo is zero-based and stages are one-based, so stage 1 is index 0.
        Me.cboStageInPass.SelectedIndex = cState.nCurrentStage - 1

        Exit Sub

ErrorHandler:
        Call EH.LogError(Err, "frmMain:DisplayStageData")

    End Sub

    Private Sub DisplayPVData(ByRef oPV As cPV)


        If oPV Is Nothing Then
            Exit Sub
        End If

        With oPV

            ' Display number of Elements in pressure vessel
            Me.txtNumElements.Text = CStr(.Elements.Count)

            ' Display elements list for 1st stage in pass and 1st PV
            If .Elements.Count > 0 Then
                UpdateElementsList("DisplayPVData")
            Else
                UpdateElementsList("DisplayPVData")
            End If

        End With


    End Sub

    Private Sub ShwEleProduct(ByRef o As cElement)
        ' Using selected membrane, show avail elements

        If o Is Nothing Then
            Exit Sub
        End If
        Me.cboElements.Text = o.ProdName

    End Sub

    ''' <summary>
    ''' Applies a pass-level change, then cascades it to the other pass, the recirculation ratio,
    ''' system feed and permeate, overall recovery, scaling recovery and every pass's pump set
    ''' point.
    ''' </summary>
    Private Function ChangePassFlow(ByVal lngPassNum As Integer, _
                            ByVal dblF As Double, _
                            ByVal iOpt As m_PassOpt, ByVal sFrom As String) As Boolean


        ' 1. If recovery is being modified
        '       a. recalculate pass perm flow
        '       b. calc pass feed flow
        'This function makes the appropriate adjustments to the other parameters
        'in the pass from which the flow (feed, perm, concentrate) are being
        'changed.
        'Next, recalculate the flow for those passes located before it.  The
        'perm flow for each pass will equal the feed flow of the pass after it.
        'Then, recalculate each recovery in the system.
        'Finally, based on whether or not there is a concentrate recycle, calc
        'system Feed
        On Error GoTo ErrHandler

        Dim dblRec As Double
        Dim blnPresent As Boolean
        Dim dblConcentrateFlow As Double
        Dim dblBlendPerm As Double
        Dim intIdx As Short
        Dim nNumPasses As Integer

        ChangePassFlow = True
        blnPresent = True
        nNumPasses = oProject.Cases(cState.nCurrentCase).RO_System.Passes.Count

        ' Modify flow of pass with most recent change
        ModifyPassFlow(iOpt, oProject.Cases(cState.nCurrentCase).RO_System.Passes(lngPassNum), dblF, "ChangePassFlowA", True)

        ' Flows between passes are tied together only for exactly two passes. A blended permeate
        ' portion bypasses pass 2.
        If nNumPasses = 2 Then
            If oProject.Cases(cState.nCurrentCase).RO_System.bBlendPermeate = True Then
                dblBlendPerm = oProject.Cases(cState.nCurrentCase).RO_System.BlendPermeateFlow.Value
            Else
                dblBlendPerm = 0
            End If
            ' A change in pass 1 sets the feed of pass 2. For example, pass 1 permeate 100 with
            ' blend 10 gives pass 2 feed 90. A change in pass 2 sets the permeate of pass 1 to
            ' pass 2 feed plus blend.
            If lngPassNum = 1 Then
                ' Modify flow of pass 2 as a result of pass 1 change
                ModifyPassFlow(m_PassOpt.feed, oProject.Cases(cState.nCurrentCase).RO_System.Passes(2), _
                    oProject.Cases(cState.nCurrentCase).RO_System.Passes(lngPassNum).permeate_stream.Flow.Value - dblBlendPerm, "ChangePassFlowB", False)
            Else
                ' Modify flow of pass 1 as a result of pass 2 change
                ModifyPassFlow(m_PassOpt.Perm, oProject.Cases(cState.nCurrentCase).RO_System.Passes(1), _
                    oProject.Cases(cState.nCurrentCase).RO_System.Passes(lngPassNum).feed_stream.Flow.Value + dblBlendPerm, "ChangePassFlowC", False)
            End If
        End If

        ' The text boxes are refreshed only when the edited pass is the one on screen.
        If lngPassNum = cState.nCurrentPass Then
            Me.txtConfigPermFlow.Text = getFormatedNum(oProject.Cases(cState.nCurrentCase).RO_System.Passes(lngPassNum).permeate_stream.Flow.Value)
            Me.txtConfigFeedFlow.Text = getFormatedNum(oProject.Cases(cState.nCurrentCase).RO_System.Passes(lngPassNum).feed_stream.Flow.Value)
            Me.txtConfigRecovery.Text = getFormatedNum(oProject.Cases(cState.nCurrentCase).RO_System.Passes(lngPassNum).Recovery * 100)
        End If

        ' This only warns. The flows that produce recovery above 100% are kept.
        If oProject.Cases(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).Recovery * 100 > 100 Then
            MessageBox.Show("Recovery > 100%", "ChangePassFlow", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        If blnPresent = True Then

            ' Stage recirculation ratios are always taken from the last pass, whichever pass was
            ' changed.
            For intIdx = 1 To oProject.Cases(cState.nCurrentCase).RO_System.Passes(nNumPasses).Stages.Count

                ' 10/23/02 JMod - Redefined condition to satisfy 2 conditions
                ' 3/3/05 JMod - changed this to use for all passes
                If oProject.Cases(cState.nCurrentCase).RO_System.Passes(nNumPasses).Stages(intIdx).RecircleStream.Flow.Value > 0 And _
                  oProject.Cases(cState.nCurrentCase).RO_System.Passes(lngPassNum).Recovery < 1 Then

                    ' The ratio is 1 / (1 - recovery), so recovery 0.75 gives 4. The recovery < 1
                    ' test keeps the divisor above zero.
                    oProject.Cases(cState.nCurrentCase).RO_System.Passes(nNumPasses).Stages(intIdx).RecircleRatio = _
                        1 / (1 - oProject.Cases(cState.nCurrentCase).RO_System.Passes(lngPassNum).Recovery)

                    If intIdx = cState.nCurrentStage Then
                        ' 10/20/04 - Do not replace with actual feed flow for recirculate stream.
                    End If
                End If
            Next intIdx

            ' Recalculated values will be dependent on the work pass
            If oProject.Cases(cState.nCurrentCase).RO_System.Passes(1).RecircOption = 2 Then
                ' Recirculate flow may be dependent on feed and therefore is expensive and not accurate to calculate
                dblConcentrateFlow = CalcRecircleFlow()
                ' The side stream is only lowered to the computed recirculation, never raised.
                If dblConcentrateFlow < oProject.Cases(cState.nCurrentCase).RO_System.Passes(1).SideStream Then
                    oProject.Cases(cState.nCurrentCase).RO_System.Passes(1).SideStream = dblConcentrateFlow
                    ' Show recirculate flow
                    Me.txtPass2ConcFlow.Text = getFormatedNum(dblConcentrateFlow)
                End If
            Else
                ' Without recirculation option 2, no concentrate is subtracted from the system
                ' feed.
                dblConcentrateFlow = 0
            End If

            ' Blend permeate is added to the system feed only for a single pass. System feed is
            ' pass 1 feed plus blend minus recirculated concentrate. For example, 100 + 0 - 10
            ' gives 90.
            If oProject.Cases(cState.nCurrentCase).RO_System.bBlendPermeate = True And nNumPasses = 1 Then
                dblBlendPerm = oProject.Cases(cState.nCurrentCase).RO_System.BlendPermeateFlow.Value
            Else
                dblBlendPerm = 0
            End If

            'Subtract the amount of concentrate that is being recycled to mix with the
            'feed stream from the feed stream of pass 1.
            ChangeSystemFeed(oProject.Cases(cState.nCurrentCase).RO_System.Passes(1).feed_stream.Flow.Value + dblBlendPerm _
               - dblConcentrateFlow, "ChangePassFlow")

            ' Blend permeate is added to the system permeate for any number of passes. The system
            ' permeate is the last pass permeate plus that blend.
            If oProject.Cases(cState.nCurrentCase).RO_System.bBlendPermeate Then
                dblBlendPerm = oProject.Cases(cState.nCurrentCase).RO_System.BlendPermeateFlow.Value
            Else
                dblBlendPerm = 0
            End If
            ' The permeate flow of the last pass should equal the permeate flow
            ' of the system
            ChangeSystemPerm(oProject.Cases(cState.nCurrentCase).RO_System.Passes(nNumPasses).permeate_stream.Flow.Value + dblBlendPerm)

            ' Calculate the overall recovery
            If oProject.Cases(cState.nCurrentCase).RO_System.feed_stream.Flow.Value > 0 Then
                ' A system feed of zero leaves the overall recovery at 0.
                dblRec = oProject.Cases(cState.nCurrentCase).RO_System.permeate_stream.Flow.Value / oProject.Cases(cState.nCurrentCase).RO_System.feed_stream.Flow.Value
            End If

            ' Assign new overall recovery factor to the system object
            oProject.Cases(cState.nCurrentCase).RO_System.Recovery = dblRec
            Me.lblSysRecoveryData.Text = getFormatedNum(dblRec * 100)


            ' Dealing with recirculation of concentrate.  If 2-pass system w/ concentrate
            ' recycle, and change made in pass 1, this change must be kept for the second
            ' pass for scaling.
            If cState.nCurrentPass = 1 Then
                ' Scaling recovery follows pass 1 only when pass 1 is the displayed pass.
                oProject.Cases(cState.nCurrentCase).ScalingRecovery = oProject.Cases(cState.nCurrentCase).RO_System.Passes(lngPassNum).Recovery
            End If

            ' For each pass calculate the pump setpoint only
            For intIdx = 1 To oProject.Cases(cState.nCurrentCase).RO_System.Passes.Count
                ' Set points are recalculated only after every flow has been settled, since they
                ' depend on the final pass flows.
                oProject.Cases(cState.nCurrentCase).RO_System.Passes(intIdx).CalcPumpSetPoint()
            Next intIdx

        End If

        DisplayPassData(oProject.Cases(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass), "frmMain:ChangePassFlow")

        'Change the displayed flows in the configuration
        DrawConfiguration("frmMain:ChangePassFlow")

        Exit Function

ErrHandler:
        Call EH.LogError(Err, "frmMain:ChangePassFlow")

    End Function

    ''' <summary>
    ''' Applies one user-entered value to a pass. iOpt says which value dblEntry is: feed flow,
    ''' permeate flow, or recovery as a fraction. The other two are rederived from it.
    ''' </summary>
    Private Sub ModifyPassFlow(ByVal iOpt As m_PassOpt, ByRef oP As cSystemPass, _
                ByVal dblEntry As Double, ByVal sFrom As String, ByVal blnCurPass As Boolean)


        'This function recalculates the flow of the pvs contained
        'within the pass when one of feed flow, perm flow, or recovery
        'is changed by the user.
        On Error GoTo ErrorHandler

        Dim sOpt As String
        Dim nPassNum As Short

        Select Case iOpt
            Case m_PassOpt.feed
                sOpt = "FEED"
            Case m_PassOpt.Recovery
                sOpt = "RECOVERY"
            Case m_PassOpt.Perm
                sOpt = "PERM"
        End Select

        nPassNum = oP.PassNum
        If oP Is Nothing Then
            Exit Sub
        End If

        With oP
            ' After any branch, concentrate is reset to feed minus permeate so the three flows
            ' balance. Feed 100 and permeate 75 give concentrate 25.
            Select Case iOpt
                Case m_PassOpt.Perm

                    ' The modified parameter must refine the unknown parameters
                    ' If the recovery was not previously changed, then
                    ' change the feed, else, change the recovery.
                    .permeate_stream.Flow.Value = dblEntry

                    ' Which of feed and recovery gets recalculated depends on the order values for
                    ' this pass, kept at index nPassNum - 1.
                    If OrderFeed(nPassNum - 1) > OrderRec(nPassNum - 1) Then

                        ' Whether CalcFeedFlag was previously set to 1, 2, or 4,
                        ' recovery should be constant.  Therefore, change feed
                        If .Recovery > 0 Then
                            ' Recovery is kept and feed follows from it. With permeate 75 and
                            ' recovery 0.75, feed becomes 100. A zero recovery leaves the feed
                            ' unchanged.
                            .feed_stream.Flow.Value = .permeate_stream.Flow.Value / .Recovery
                        End If
                    Else
                        ' Feed is constant so recovery must be changed
                        If .feed_stream.Flow.Value > 0 Then
                            ' Feed is kept. With permeate 75 and feed 100, recovery becomes 0.75.
                            ' A zero feed leaves the recovery unchanged.
                            .Recovery = .permeate_stream.Flow.Value / .feed_stream.Flow.Value
                        End If

                    End If  ' OrderFeed(n-1) > OrderRec(n-1)
                Case m_PassOpt.Recovery
                    'Change the permeate flow (recovery * feed) or change the feed
                    '(perm/recovery)
                    .Recovery = dblEntry

                    'If calculation flags dictate permeate flow be constant, then
                    If OrderFeed(nPassNum - 1) > OrderFlux(nPassNum - 1) Then
                        'Get the feed flow
                        If .Recovery > 0 Then
                            ' Permeate is kept and feed follows from it. With permeate 60 and
                            ' recovery 0.5, feed becomes 120.
                            .feed_stream.Flow.Value = _
                                    .permeate_stream.Flow.Value / .Recovery
                        End If

                    Else
                        ' Feed is constant so permeate flow must be changed
                        .permeate_stream.Flow.Value = _
                            .feed_stream.Flow.Value * .Recovery
                    End If  ' OrderFeed(n-1) > OrderFlux(n-1)
                Case m_PassOpt.feed

                    .feed_stream.Flow.Value = dblEntry

                    ' If the permeate flux and recovery are constant, then changing
                    ' the feed will change the permeate stream
                    If OrderFlux(nPassNum - 1) > OrderRec(nPassNum - 1) Then
                        ' Recovery is kept, so permeate scales with the new feed. With feed 200
                        ' and recovery 0.75, permeate becomes 150.
                        .permeate_stream.Flow.Value = _
                            .feed_stream.Flow.Value * .Recovery

                        ' Changing the feed stream when recovery is constant & flux
                        ' is not will now automatically change the recovery.  In this
                        ' case, we want to keep the slider constant, so recovery is
                        ' changed and the permeate flow is held constant.
                    ElseIf (.permeate_stream.Flow.Value > 0) And (.permeate_stream.Flow.Value < .feed_stream.Flow.Value) Then

                        ' Permeate is kept and recovery is recalculated, but only while 0 <
                        ' permeate < feed, so recovery stays below 1.
                        .Recovery = .permeate_stream.Flow.Value / .feed_stream.Flow.Value
                    Else

                        ' When permeate is zero or not below the new feed, recovery is forced to
                        ' 0.5 and logged. With feed 80 and permeate 100, recovery becomes 0.5 and
                        ' permeate 40.
                        .Recovery = 0.5
                        PrintLine(LogFile, " Pass " & nPassNum & " recovery set to " & .Recovery & "(forced)")
                        .permeate_stream.Flow.Value = _
                            .feed_stream.Flow.Value * .Recovery
                    End If

            End Select

            ' Change concentrate flow to be consistent with feed and perm
            .Concentrate_Stream.Flow.Value = .feed_stream.Flow.Value - .permeate_stream.Flow.Value

            'Recalculate the permeate flux of the current pass
            If blnCurPass = True Then

                ' Only the pass the user edited gets its flux recalculated. Passes adjusted as a
                ' side effect keep their old flux.
                CalcPassFlux(oP, False, "frmMain.ModifyPassFlow")
            End If

        End With

        Exit Sub

ErrorHandler:
        Call EH.LogError(Err, "frmMain:ModifyPassFlow")
    End Sub

    ''' <summary>
    ''' Returns the total concentrate recirculated from the later passes. Returns 0 for a single
    ''' pass or when the error handler runs.
    ''' </summary>
    Private Function CalcRecircleFlow() As Double

        ' This function calculates the pass side stream (or concentrate flow)
        ' amount.   For a multi-pass system, each pass acts as an RO reactor.
        ' Thus, the streams in pass 1 can be affected the recycle decision(s)
        ' in the subsequent passes.
        '
        ' Input parameters: none
        '
        ' Outputs: returns concentrate flow amount

        On Error GoTo ErrorHandler

        ' fConc and fPerm are both Double.
        Dim fConc, fPerm As Double, intNumPass As Short, iPass As Short

        ' Assign return value 0 when function errors
        CalcRecircleFlow = 0

        ' There can be at most 3 passes in the system. This calculation
        ' depends on the number of passes with a concentrate recycle.
        ' The system feed comes from either pass 1 or 2, depending on
        ' if there are 2 or 3 passes in the system.

        intNumPass = oProject.Cases(cState.nCurrentCase).RO_System.Passes.Count

        ' Only passes 2 onward contribute. Pass 1 concentrate is never counted here.
        fConc = 0
        For iPass = 2 To intNumPass
            'The recycle amount is equal to the feed flow minus permeate flow
            'in each pass.  Any difference between these is recirculation.
            fConc = oProject.Cases(cState.nCurrentCase).RO_System.Passes(iPass).feed_stream.Flow.Value - _
                    oProject.Cases(cState.nCurrentCase).RO_System.Passes(iPass).permeate_stream.Flow.Value

            ' There could be an instance where fConc might be less than
            ' zero.  This will occur in ModifyPassFlow function called
            ' from ChangePassFlow when RO_System.Passes(1) is changed and we can't
            ' find a solution.  After ModifyPassFlow is called within
            ' ChangePassFlow, we call this function to get the system feed based
            ' on non-negative concentrate values.  When recovery is really high
            ' (near 1.0), the error of pass 1 ModifyPassFlow is pretty large
            ' giving a negative fConc value.  To avoid this, I accept positive
            ' fConc values only. This avoids the situation when the system feed
            ' isn't what it should be.
            If fConc >= 0 Then
                ' Negative differences are dropped. Pass 2 with feed 90 and permeate 80 adds 10.
                ' Feed 80 with permeate 90 adds 0.
                fPerm = fPerm + fConc
            End If

        Next

        'fPerm is the amount of recycle
        CalcRecircleFlow = fPerm

        Exit Function

ErrorHandler:
        Call EH.LogError(Err, "frmMain:CalcRecircleFlow")

    End Function

    ''' <summary>
    ''' Sets the system permeate and recomputes the overall recovery as permeate / system feed. A
    ''' feed of zero gives recovery 0.
    ''' </summary>
    Private Sub ChangeSystemPerm(ByVal fd As Double)
        Dim dblRec As Double

        On Error GoTo ErrorHandler

        ' Change the permeate flow of the system (tech feed) object
        oProject.Cases(cState.nCurrentCase).RO_System.permeate_stream.Flow.Value = fd
        Me.lblSysPermFlowData.Text = getFormatedNum(fd)

        ' Calculate the overall recovery
        If oProject.Cases(cState.nCurrentCase).RO_System.feed_stream.Flow.Value > 0 Then
            dblRec = fd / oProject.Cases(cState.nCurrentCase).RO_System.feed_stream.Flow.Value
        End If

        ' Assign new overall recovery factor to the system object
        oProject.Cases(cState.nCurrentCase).RO_System.Recovery = dblRec
        Me.lblSysRecoveryData.Text = getFormatedNum(dblRec * 100)

        ' The warning fires when permeate exceeds system feed. The values are kept.
        If dblRec * 100 > 100 Then
            MessageBox.Show("Recovery > 100", "ChangeSystemPerm", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        Exit Sub
ErrorHandler:
        Call EH.LogError(Err, "frmMain:ChangeSystemPerm")

    End Sub

    Private Sub txtConfigFeedFlow_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtConfigFeedFlow.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)

        ' Enter becomes Tab, so focus leaves the box and the Leave handler applies the value.
        If KeyAscii = 13 Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
        End If

    End Sub

    Private Sub txtConfigFeedFlow_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtConfigFeedFlow.Leave

        UpdateConfigFeedFlow()

    End Sub

    Private Sub UpdateConfigFeedFlow()

        '*******************************************
        ' locate to SaveRecordSetting if necessary
        '******************************************

        Dim dblEntry As Double

        On Error GoTo ErrorHandler

        ' Description: This method adds logic to account for errors that would result
        '              if a user inserted an invalid feed flow value
        ' Inputs: none
        ' Outputs: none
        ' Global Vars: none

        If IsNumeric(Me.txtConfigFeedFlow.Text) Then

            dblEntry = CDbl(Me.txtConfigFeedFlow.Text)

            ' Zero or negative feed is rejected and the pass's current feed is restored.
            If dblEntry <= 0 Then
                MsgBox("Feed flow must be a positive value.")

                Me.txtConfigFeedFlow.Text = getFormatedNum(oProject.Cases(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).feed_stream.Flow.Value)

            Else

                ' If the feed is changed here, then the system is forced
                ' to calculate the feed to the 1st pass. This phenomenon
                ' results because the firm feed is not used in the calculation.
                ' This is different from the same situation in the Time
                ' dependent window whereby the feed option is set to variable if
                ' it was originally set-to-flux or set-to recovery.
                Call ChangePassFlow(cState.nCurrentPass, dblEntry, m_PassOpt.feed, "UpdateConfigFeedFlow")

            End If

            ' After a feed entry, focus moves to the recovery box.
            Call UpdateConfigFields(2)

        End If

        Exit Sub

ErrorHandler:
        Call EH.LogError(Err, "frmMain:UpdateConfigFeedFlow")
    End Sub

    Private Sub txtConfigPermFlow_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtConfigPermFlow.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
        End If

    End Sub

    Private Sub txtConfigPermFlow_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtConfigPermFlow.Leave

        UpdateConfigPermFlow()

    End Sub

    Private Sub UpdateConfigPermFlow()
        '*************************************************
        ' locate to SaveRecordSetting if necessary
        '*************************************************

        Dim dblEntry As Double

        On Error GoTo ErrorHandler

        If IsNumeric(Me.txtConfigPermFlow.Text) Then

            dblEntry = CDbl(Me.txtConfigPermFlow.Text)

            ' Zero or negative permeate is rejected and the pass's current permeate is restored.
            If dblEntry <= 0 Then
                MsgBox("Permeate flow must be a positive value.")

                Me.txtConfigPermFlow.Text = getFormatedNum(oProject.Cases(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).permeate_stream.Flow.Value)

            Else

                ' Change the permeate flow of the pass n & others
                Call ChangePassFlow(cState.nCurrentPass, dblEntry, m_PassOpt.Perm, "UpdateConfigPermFlow")

            End If

            Call UpdateConfigFields(0)

            ' Return a formatted perm flow value
        Else

            ' Non-numeric text is replaced with the stored permeate flow.
            Me.txtConfigPermFlow.Text = getFormatedNum(oProject.Cases(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).permeate_stream.Flow.Value)

        End If

        Exit Sub
ErrorHandler:
        Call EH.LogError(Err, "frmMain:UpdateConfigPermFlow")
    End Sub

    ''' <summary>
    ''' Moves focus after an entry. 0 goes to feed, 1 to the recirculation check box, 2 to recovery
    ''' and 3 to permeate. Any other value leaves focus alone.
    ''' </summary>
    Private Sub UpdateConfigFields(ByVal nFrom As Short)

        Select Case nFrom
            Case 0
                Me.txtConfigFeedFlow.Focus()
                Exit Sub
            Case 1
                Me.chkRecirc1.Focus()
                Exit Sub
            Case 2
                Me.txtConfigRecovery.Focus()
                Exit Sub
            Case 3
                Me.txtConfigPermFlow.Focus()
        End Select

    End Sub

    Private Sub txtConfigRecovery_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtConfigRecovery.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
        End If

    End Sub

    Private Sub txtConfigRecovery_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtConfigRecovery.Leave

        UpdateConfigRecovery()

    End Sub

    Private Sub UpdateConfigRecovery()

        '************************************************
        ' locate to SaveRecordSetting if necessary
        '***************************************************

        Dim dblEntry As Double

        On Error GoTo ErrorHandler

        If IsNumeric(Me.txtConfigRecovery.Text) Then

            Dim dblEnteredVal As Double
            dblEnteredVal = CDbl(Me.txtConfigRecovery.Text)

            ' Add condtional check to detect an invalid recovery value entered by the user
            If ChkInvalidRecoveryValue(cState.nCurrentPass, dblEnteredVal) Then

                MsgBox("Recovery percentage must be between 0 and 100")

                ' reset recovery value to original value
                Me.txtConfigRecovery.Text = getFormatedNum(oProject.Cases(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).Recovery * 100)

            Else

                ' The screen shows percent and the model stores a fraction, so 75 becomes 0.75.
                dblEntry = CDbl(Me.txtConfigRecovery.Text) / 100

                ' Change the permeate flow of the pass n & others
                Call ChangePassFlow(cState.nCurrentPass, dblEntry, m_PassOpt.Recovery, "UpdateConfigRecovery")

                Call UpdateConfigFields(1)

            End If

        End If

        Exit Sub

ErrorHandler:
        Call EH.LogError(Err, "frmMain:UpdateConfigRecovery")
    End Sub

    Private Sub txtConfigPermFlux_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtConfigPermFlux.KeyPress

        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
        End If

    End Sub
    Private Sub txtConfigPermFlux_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtConfigPermFlux.Leave

        UpdateConfigPermFlux()

    End Sub
End Class
