' Handles the main form's events for the scaling and operating temperatures, the element value
' analysis menu items, permeate blending flow, the booster pump option, side-feed degassing, feed
' percentage, fouling factor and the Ca/Mg leak fields. Text boxes commit on Leave, and their
' KeyPress handlers turn Enter into Tab so that Enter also moves focus and fires Leave. Every edit
' writes into the current case of oProject (cState.nCurrentCase), and pass-level settings also use
' cState.nCurrentPass. Shared routines such as ChangeFeedTempData, Scaling, ChangeBlendFlow and
' DrawConfiguration then recompute or redraw. Several handlers return at once while bFormLoaded is
' False, so events raised while the form is still loading change nothing.
Option Strict Off
Option Explicit On 

Imports System.Globalization
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the scaling temperature box and pushes the value into the case's feed temperatures,
    ''' then reruns the scaling calculation. chkTemperature returns an empty string for an
    ''' acceptable value, or a message with bOkTemp telling a hard rejection (False) from a warning
    ''' (True).
    ''' </summary>
    Private Sub UpdateScalingTemp()
        Dim sErr As String, bOkTemp As Boolean
        Dim T As Double

        ' Non-numeric text is ignored and left in the box as typed.
        If Not IsNumeric(txtScalingTemp.Text) Then Return

        T = CDbl(txtScalingTemp.Text)
        sErr = chkTemperature(T, oProject.Temperature_Unit, bOkTemp)
        ' sErr > "" is a string comparison, so it is True for any non-empty message.
        If sErr > "" Then
            If Not bOkTemp Then

                ' Rejected values are only reformatted to one decimal and never stored; focus goes
                ' back to the box so the user must correct it.
                txtScalingTemp.Text = Format(T, "0.0")
                MsgBox(sErr, , "Wrong Temperature")
                txtScalingTemp.Focus()

                Exit Sub
            Else
                ' Warning case: the value is accepted, copied into the operating temperature box,
                ' applied and rescaled, and the warning is shown only after the recalculation.
                txtScalingTemp.Text = T.ToString("0.0")
                txtOpTemp.Text = txtScalingTemp.Text

                Call ChangeFeedTempData(T, False)
                Call Scaling(False, "UpdateScalingTemp")

                MsgBox(sErr, , "Temperature Warning")

            End If
        Else
            ' Clean case: sets both the raw and adjusted feed temperatures and the shared cState
            ' temperature before ChangeFeedTempData. For a multi-feed project with shwMsg False,
            ' that call only touches Fed_Adjusted.
            oProject(cState.nCurrentCase).WaterFed.Temperature.Value = T
            oProject(cState.nCurrentCase).Fed_Adjusted.Temperature.Value = T
            cState.dTemperature = T
            Call UpdateTemperatures("ChangeScalingTemp")
            Call ChangeFeedTempData(T, False)
            Call Scaling(False, "UpdateScalingTemp")
        End If
    End Sub

    ''' <summary>
    ''' The four EVA menu handlers differ only in the two Boolean flags passed to
    ''' ElementValueAnalysis: the first is True for the New items and False for the Open items, and
    ''' the second is True for One and False for Two. The status text is cleared first and set only
    ''' on a True result, and the progress bar is reset either way.
    ''' </summary>
    Private Sub mnuEvaNewOne_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEvaNewOne.Click
        Dim EVA As New clsEVA
        StatusBarPanel3.Text = ""
        If EVA.ElementValueAnalysis(True, True, oProject, StatusBar1, ProgressBar1) Then _
            StatusBarPanel3.Text = "EVA Spreadsheet has been updated!"
        ProgressBar1.Value = 0
    End Sub
    Private Sub mnuEvaNewTwo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEvaNewTwo.Click
        Dim EVA As New clsEVA
        StatusBarPanel3.Text = ""
        If EVA.ElementValueAnalysis(True, False, oProject, StatusBar1, ProgressBar1) Then _
            StatusBarPanel3.Text = "EVA Spreadsheet has been updated!"
        ProgressBar1.Value = 0
    End Sub
    Private Sub mnuEvaOpenOne_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEvaOpenOne.Click
        Dim EVA As New clsEVA
        StatusBarPanel3.Text = ""
        If EVA.ElementValueAnalysis(False, True, oProject, StatusBar1, ProgressBar1) Then _
            StatusBarPanel3.Text = "EVA Spreadsheet has been updated!"
        ProgressBar1.Value = 0
    End Sub
    Private Sub mnuEvaOpenTwo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEvaOpenTwo.Click
        Dim EVA As New clsEVA
        StatusBarPanel3.Text = ""
        If EVA.ElementValueAnalysis(False, False, oProject, StatusBar1, ProgressBar1) Then _
            StatusBarPanel3.Text = "EVA Spreadsheet has been updated!"
        ProgressBar1.Value = 0
    End Sub
   
	''' <summary>
	''' Enter (ASCII 13) is sent on as Tab, so focus leaves the box and the Leave handler commits
	''' the value.
	''' </summary>
	Private Sub txtBlendPermFlow_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBlendPermFlow.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Then SendKeys.Send("{TAB}")
	End Sub
	Private Sub txtBlendPermFlow_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBlendPermFlow.Leave
		Call UpdateBlendingFlow()
	End Sub
	''' <summary>
	''' Checks the requested blend permeate flow against a limit and applies it through
	''' ChangeBlendFlow. Over the limit, it calls ChangeBlendFlow with the stored BlendPermeateFlow,
	''' which gives a zero increment and restores the box. For example, with a stored 10, a request
	''' of 50 and pass 1 permeate of 40, the result is ChangeBlendFlow(Change, 10), so inc = 0.
	''' </summary>
	Private Sub UpdateBlendingFlow()
		On Error GoTo ERH
		Dim iPass As Long
		Dim i As Single
		' Non-numeric text exits with nothing changed.
		If IsNumeric(txtBlendPermFlow.Text) Then _
			i = CSng(txtBlendPermFlow.Text) Else Exit Sub
		If i > 0 Then
			iPass = cState.nPasses
			' With more than one pass the limit is pass 1 permeate flow. With a single pass it is
			' the value in the feed flow box, and non-numeric text there raises an error that goes
			' to ERH.
			If iPass > 1 Then
				If i > oProject(cState.nCurrentCase).RO_System.Passes.Item(1).permeate_stream.Flow.Value Then
					MessageBox.Show("Sorry, you can't blend more than the permeate flow from the previous pass.", "Over Blending", MessageBoxButtons.OK, MessageBoxIcon.Warning)
					ChangeBlendFlow(m_Blend.Change, oProject(cState.nCurrentCase).RO_System.BlendPermeateFlow.Value)
				Else
					ChangeBlendFlow(m_Blend.Change, i)
					cState.bDraw = True
					DrawConfiguration("frmMain:UpdateBlendingFlow")
				End If
			Else
				If i > CSng(txtConfigFeedFlow.Text) Then
					MessageBox.Show("Sorry, you can't blend more than the Feed", "Blending", MessageBoxButtons.OK, MessageBoxIcon.Error)
					ChangeBlendFlow(m_Blend.Change, oProject(cState.nCurrentCase).RO_System.BlendPermeateFlow.Value)
				Else
					ChangeBlendFlow(m_Blend.Change, i)
					cState.bDraw = True
					DrawConfiguration("frmMain:UpdateBlendingFlow")
				End If
			End If
		Else
			' Zero or a negative flow is treated as switching blending off by unchecking the
			' checkbox.
			chkBlendPerm.Checked = False
		End If
		Exit Sub
ERH: EH.LogError(Err, "frmMain:UpdateBlendingFlow")
	End Sub
	''' <summary>
	''' Works out the flow increment inc from the stored blend flow. Enable adds the whole NewBlend,
	''' Disable subtracts the old blend, and Change adds the difference; for example, old 10 and new
	''' 25 under Change give inc = 15. Disable only blanks the text box, and in this branch the
	''' stored BlendPermeateFlow is not written.
	''' </summary>
	Private Sub ChangeBlendFlow(ByRef Opt As m_Blend, ByVal NewBlend As Double)
		On Error GoTo ERH
		Dim inc As Double
		Dim nP As Integer, vOldBlend As Double
        Dim TotalFlow As Double

		nP = oProject(cState.nCurrentCase).RO_System.Passes.Count
		vOldBlend = oProject(cState.nCurrentCase).RO_System.BlendPermeateFlow.Value
		Select Case Opt
			Case m_Blend.Enable
				inc = NewBlend
			Case m_Blend.Disable
				inc = -vOldBlend
			Case m_Blend.Change
				inc = NewBlend - vOldBlend
		End Select
		If Opt = m_Blend.Disable Then
			txtBlendPermFlow.Text = " "
		Else
			oProject(cState.nCurrentCase).RO_System.BlendPermeateFlow.Value = NewBlend
			txtBlendPermFlow.Text = getFormatedNum(oProject(cState.nCurrentCase).RO_System.BlendPermeateFlow.Value)
		End If
		lblBlendPermFlowUnit.Text = oProject.sFlowUnit
		' Single pass: inc is added to both the system feed and the system permeate, and recovery
		' is then read back as permeate over feed. For example, if these end at 85 and 110,
		' Recovery = 0.7727 and the label shows 77.27.
		If nP = 1 Then
			TotalFlow = oProject(cState.nCurrentCase).WaterFed.Flow.Value + inc
            ChangeSystemFeed(TotalFlow, "ChangeBlendFlow")

            TotalFlow = oProject(cState.nCurrentCase).RO_System.permeate_stream.Flow.Value + inc
            ChangeSystemPerm(TotalFlow)			'permeate flow changes when blending flow changes
			TotalFlow = (oProject(cState.nCurrentCase).RO_System.permeate_stream.Flow.Value / oProject(cState.nCurrentCase).WaterFed.Flow.Value)
			oProject(cState.nCurrentCase).RO_System.Recovery = TotalFlow
			lblSysRecoveryData.Text = getFormatedNum(TotalFlow * 100)
		Else
			' Multi-pass: the first entries of the order arrays are set as the inline comment
			' lists, then pass 1 permeate is raised by inc through ChangePassFlow in permeate
			' mode.
			OrderFlux(0) = 1 : OrderRec(0) = 2 : OrderFeed(0) = 3 'Permeate,Recovery,Feed
			TotalFlow = oProject(cState.nCurrentCase).RO_System.Passes.Item(1).permeate_stream.Flow.Value + inc
			ChangePassFlow(1, TotalFlow, m_PassOpt.Perm, "ChangeBlendFlow")
		End If

		Exit Sub
ERH: EH.LogError(Err, "frmMain:ChangeBlendFlow")
	End Sub
	''' <summary>
	''' Opens frmRosaData modally. With no Handles clause, it runs only when attached with
	''' AddHandler.
	''' </summary>
	Private Sub mnuData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim f As New frmRosaData
		f.ShowDialog()
	End Sub
	''' <summary>
	''' Stores the chosen booster option for the current pass and stage, then sets the feed pressure
	''' box and the pass feed/recovery/permeate fields. Values come from LoadBoosterPumpOptions: "0"
	''' None, "1" Spec, "2" Calc. The stored BoosterPumpOption is the display Text, which under
	''' zh-CN is a resource string rather than None/Spec/Calc.
	''' </summary>
	Private Sub cboBoost_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboBoost.SelectedIndexChanged
		If Not bFormLoaded Then Exit Sub
		If cboBoost.SelectedItem Is Nothing Then Exit Sub
		If Not cboBoost.Enabled Then Exit Sub
		On Error GoTo ERH
		PrintLine(LogFile, "frmMain:cboBoost_SelectedIndexChanged: " & cboBoost.SelectedItem.Text)
		PrintLine(LogFile, " Item: " & cboBoost.SelectedItem.Text & " Value: " & cboBoost.SelectedItem.Value)
		oProject(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).Stages.Item(cState.nCurrentStage).BoosterPumpOption = cboBoost.SelectedItem.Text
		' Calc and None both clear the feed pressure to sNone, run UpdateFeedPressure and disable
		' the pressure box; Spec enables it and focuses it instead.
		If cboBoost.SelectedItem.Value = "2" Then
			txtFeedPress.Text = sNone
			UpdateFeedPressure()
			' Visibility depends on whether pass 1, stage 1 already has a booster pressure above
			' 0, whatever the current pass and stage are. Calc shows permeate only when it does,
			' or all three fields when it does not. Spec and None show nothing when it does, or
			' the feed field only when it does not.
			If oProject(cState.nCurrentCase).RO_System.Passes.Item(1).Stages.Item(1).BoosterPump.Pressure.Value > 0 Then
				ShwPassFeed(False)
				ShwPassRecovery(False)
				ShwPassPerm(True)
			Else
				ShwPassFeed(True)
				ShwPassRecovery(True)
				ShwPassPerm(True)
			End If
			lblFeedPress.Enabled = False
			lblConfigFeedPressUnit.Enabled = False
			txtFeedPress.Enabled = False
		End If
		If (cboBoost.SelectedItem.Value = "1") Then
			txtFeedPress.Enabled = True
			txtFeedPress.Focus()
			lblFeedPress.Enabled = True
			lblFeedPress.Visible = True
			lblConfigFeedPressUnit.Enabled = True
			lblConfigFeedPressUnit.Visible = True
			If oProject(cState.nCurrentCase).RO_System.Passes.Item(1).Stages.Item(1).BoosterPump.Pressure.Value > 0 Then
				ShwPassFeed(False)
				ShwPassRecovery(False)
				ShwPassPerm(False)
			Else
				ShwPassFeed(True)
				ShwPassRecovery(False)
				ShwPassPerm(False)
			End If
		End If
		If cboBoost.SelectedItem.Value = "0" Then
			txtFeedPress.Text = sNone
			UpdateFeedPressure()
			lblFeedPress.Enabled = False
			lblConfigFeedPressUnit.Enabled = False
			txtFeedPress.Enabled = False
			If oProject(cState.nCurrentCase).RO_System.Passes.Item(1).Stages.Item(1).BoosterPump.Pressure.Value > 0 Then
				ShwPassFeed(False)
				ShwPassRecovery(False)
				ShwPassPerm(False)
			Else
				ShwPassFeed(True)
				ShwPassRecovery(False)
				ShwPassPerm(False)
			End If
		End If
		Exit Sub
' Errors are shown to the user as well as logged.
ERH: MsgBox(Err.Description)
		EH.LogError(Err, "frmMain:cboBoost_SelectedIndexChanged")
	End Sub
    ''' <summary>
    ''' Rebinds the booster combo with fixed values "0", "1" and "2". Only the display text depends
    ''' on culture: it comes from resources under zh-CN and from the short English labels otherwise.
    ''' </summary>
    Private Sub LoadBoosterPumpOptions()
        'Initialized booster pump options
        Dim lstBoostItems As New System.Collections.ArrayList
        On Error GoTo ERH
        ' Clears the old binding before the new list is attached.
        cboBoost.DataSource = Nothing

        If CultureInfo.CurrentCulture.Name = "zh-CN" Then
            lstBoostItems.Add(New clsListItem(rm.GetString("None"), "0"))
            lstBoostItems.Add(New clsListItem(rm.GetString("Specify"), "1"))
            lstBoostItems.Add(New clsListItem(rm.GetString("Calculate"), "2"))
        Else
            lstBoostItems.Add(New clsListItem("None", "0"))
            lstBoostItems.Add(New clsListItem("Spec", "1"))
            lstBoostItems.Add(New clsListItem("Calc", "2"))
        End If

        cboBoost.DataSource = lstBoostItems
        cboBoost.DisplayMember = "Text"
        cboBoost.ValueMember = "Value"
        ' The string "2" is converted to the Integer index 2 under Option Strict Off, which
        ' selects Calc. The resulting SelectedIndexChanged does nothing unless bFormLoaded is
        ' already True.
        cboBoost.SelectedIndex = "2"

        Exit Sub
ERH: EH.LogError(Err, "frmMain:LoadBoosterPumpOptions")
    End Sub
	Private Sub mnuHelpFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpFile.Click
		' Opens the compiled help file from the application's startup folder.
		System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath & "\rosa61.chm")

	End Sub
	Private Sub txtOpTemp_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtOpTemp.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Then SendKeys.Send("{TAB}")
	End Sub
	Private Sub txtOpTemp_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOpTemp.Leave
		Call UpdateOpTemp()
	End Sub
    ''' <summary>
    ''' Applies the operating temperature to the feed without rerunning Scaling, unlike
    ''' UpdateScalingTemp. A rejected value is written into the scaling box, then copied back into
    ''' the operating box, and nothing is applied. A warning is shown first and the value is still
    ''' applied.
    ''' </summary>
    Private Sub UpdateOpTemp()
        On Error GoTo ERH
        Dim T As Double, sErr As String, bOkTemp As Boolean

        If IsNumeric(txtOpTemp.Text) Then
            T = CDbl(txtOpTemp.Text)
            sErr = chkTemperature(T, oProject.Temperature_Unit, bOkTemp)
            If sErr > "" Then
                If Not bOkTemp Then
                    txtScalingTemp.Text = T
                    MsgBox(sErr, , "Wrong Temperature")
                    txtOpTemp.Text = txtScalingTemp.Text
                    Exit Sub
                Else
                    MsgBox(sErr, , "Temperature Warning")
                End If
            End If
            Call ChangeFeedTempData(T, False)
        End If
        Exit Sub
ERH:
        EH.LogError(Err, "frmMain:OpTempChanged")
    End Sub
    ''' <summary>
    ''' Applies a feed temperature according to the feed count. With one feed it sets that feed,
    ''' WaterFed and cState, then runs UpdateTemperatures. With several feeds, shwMsg True only
    ''' warns, while False sets only Fed_Adjusted and cState and leaves each individual feed's
    ''' temperature as it is. Every caller here passes False.
    ''' </summary>
    Private Sub ChangeFeedTempData(ByVal T As Double, ByVal shwMsg As Boolean)
        Dim sMsg As String
        If oProject(cState.nCurrentCase).WaterFeeds.Count = 1 Then
            oProject(cState.nCurrentCase).WaterFeeds.Item(1).Temperature.Value = T
            oProject(cState.nCurrentCase).WaterFed.Temperature.Value = T
            cState.dTemperature = T
            Call UpdateTemperatures("ChangeFeedTempData")
        Else
            If shwMsg Then
                sMsg = "Because you have used multiple feeds in this project "
                sMsg = sMsg & "the temperature of individual feed cannot be changed."
                MessageBox.Show(sMsg, "Temperature Change", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                oProject(cState.nCurrentCase).Fed_Adjusted.Temperature.Value = T
                cState.dTemperature = T
            End If
        End If
    End Sub

	Private Sub txtDesignNotes_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDesignNotes.TextChanged
        ' Runs on every keystroke, so the case note is kept in step with the box without waiting
        ' for Leave.
        oProject(cState.nCurrentCase).Note = txtDesignNotes.Text

	End Sub
	Private Sub txtFeedPct_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFeedPct.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Then SendKeys.Send("{TAB}")
	End Sub
	Private Sub txtFeedPct_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFeedPct.Leave
		Call UpdateFeedPct()
	End Sub
    ''' <summary>
    ''' With several feeds, a value up to 100 is passed to RecalcFeedPct for the current feed, and a
    ''' larger one only warns. With exactly one feed, its fraction is forced to 1 (100%).
    ''' </summary>
    Private Sub UpdateFeedPct()
        On Error GoTo ERH
        Dim s As String

        s = txtFeedPct.Text
        If IsNumeric(s) Then
            If oProject(cState.nCurrentCase).WaterFeeds.Count > 1 Then
                If CDbl(s) <= 100 Then
                    Call RecalcFeedPct(CDbl(s), cState.nCurrentFeed)
                Else
                    MessageBox.Show("Feed percentage must be less than 100.", "Feed Water", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                If oProject(cState.nCurrentCase).WaterFeeds.Count = 1 Then
                    oProject(cState.nCurrentCase).WaterFeeds.Item(1).Feeding_Fraction = 1
                End If
            End If
        End If
        ' The box is always rewritten from the stored fraction, which discards any rejected or
        ' non-numeric entry; for example, 0.255 shows as "25.5" under "#.0#".
        txtFeedPct.Text = Format(oProject(cState.nCurrentCase).WaterFeeds.Item(cState.nCurrentFeed).Feeding_Fraction * 100, "#.0#")
        Call DisplayFeedingData(oProject(cState.nCurrentCase).EnterIons, "frmMain:UpdateFeedPct")
        Exit Sub
ERH: EH.LogError(Err, "frmMain:UpdateFeedPct")
    End Sub

	''' <summary>
	''' One ToolTip instance is shared by the degassing options, and its text on txtPctDegas is
	''' replaced each time an option is chosen.
	''' </summary>
	Private toolTipDegas As ToolTip = New ToolTip()
	Private Sub rbPctCarbonRem_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbPctCarbonRem.CheckedChanged
        On Error GoTo ERH

        If Not bFormLoaded Then Exit Sub

        ' Percent removal moves the value box beside this radio button and sets DegasOption 1. Any
        ' existing DegasData is kept.
        If rbPctCarbonRem.Checked Then
            txtPctDegas.Enabled = True
            txtPctDegas.Top = rbPctCarbonRem.Top
            toolTipDegas.SetToolTip(txtPctDegas, "Based on percent removal of total molar carbonate content (CO2 + HCO3 + CO3)")
            oProject(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).SideFeed.DegasOption = 1 '0 = none, 1 = Perc removal, 2 = partial pressure, 3 = mass 
        End If
        Exit Sub

ERH: EH.LogError(Err, "frmMain:rbPctCarbonRem_CheckedChanged")
    End Sub
	Private Sub rbNoDegas_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbNoDegas.CheckedChanged
		If Not bFormLoaded Then Exit Sub
		' No degassing disables the value box, zeroes both the option and its data, and redraws
		' the configuration.
		If rbNoDegas.Checked Then
			txtPctDegas.Enabled = False
			oProject(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).SideFeed.DegasOption = 0 '0 = none, 1 = Perc removal, 2 = partial pressure, 3 = mass 
			oProject(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).SideFeed.DegasData = 0
			cState.bDraw = True
			DrawConfiguration("rbNoDegas_CheckedChanged")
		End If

	End Sub
	Private Sub rbCO2Press_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbCO2Press.CheckedChanged
		If Not bFormLoaded Then Exit Sub
		If rbCO2Press.Checked Then
            txtPctDegas.Enabled = True
            txtPctDegas.Top = rbCO2Press.Top

			' Switching to partial pressure from another option clears the box and DegasData, so a
			' value entered under the previous option is not carried over as a pressure.
			If oProject(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).SideFeed.DegasOption <> 2 Then
				txtPctDegas.Text = sNone
				oProject(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).SideFeed.DegasData = 0
            End If
            toolTipDegas.SetToolTip(txtPctDegas, "The partial pressure of CO2 in air is about 0.00037 atm.")
			oProject(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).SideFeed.DegasOption = 2 '0 = none, 1 = Perc removal, 2 = partial pressure, 3 = mass 
		End If
	End Sub
	Private Sub txtFoulingFactor_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFoulingFactor.Leave
		Call UpdateFoulingFactor()
	End Sub
	Private Sub txtFoulingFactor_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFoulingFactor.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Then SendKeys.Send("{TAB}")
	End Sub
	''' <summary>
	''' Accepts a fouling factor only when 0 &lt; x &lt;= 2; for example, 0.85 is applied and shown
	''' as "0.85". Zero, 2.5 or non-numeric text all restore the pass's stored factor in the box.
	''' </summary>
	Private Sub UpdateFoulingFactor()
        If IsNumeric(txtFoulingFactor.Text) Then
            Dim x As Double = CDbl(txtFoulingFactor.Text)
            If x > 0 And x <= 2 Then
                AssignFoulingFactor(oProject(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass), x)
                txtFoulingFactor.Text = Format(x, "0.00")
            Else
                txtFoulingFactor.Text = oProject(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).fouling_factor
            End If
        Else
            txtFoulingFactor.Text = oProject(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).fouling_factor
        End If
	End Sub

    ''' <summary>
    ''' Writes the factor to the pass and to every element's membrane in each stage. Only the first
    ''' pressure vessel's element collection in each stage is walked.
    ''' </summary>
    Private Sub AssignFoulingFactor(ByVal o As cSystemPass, ByVal f As Double)
        On Error GoTo ERH
        Dim stg As Integer, iEle As Integer
        o.fouling_factor = f
        For stg = 1 To o.Stages.Count
            For iEle = 1 To o.Stages.Item(stg).PressureVessels.Item(1).Elements.Count
                o.Stages.Item(stg).PressureVessels.Item(1).Elements.Item(iEle).Membrane.fouling_factor = f
            Next
        Next
        Exit Sub
ERH:        EH.LogError(Err, "frmMain:ChangeCaOrMgLeakValue")
    End Sub

	''' <summary>
	''' The Ca and Mg leak boxes share both the Enter-to-Tab behaviour and the commit routine
	''' UpdateCaOrMgLeakValue.
	''' </summary>
	Private Sub txtCaLeak_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCaLeak.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Then SendKeys.Send("{TAB}")
	End Sub
	Private Sub txtCaLeak_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaLeak.Leave
		Call UpdateCaOrMgLeakValue()
	End Sub
	Private Sub txtMgLeak_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMgLeak.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Then SendKeys.Send("{TAB}")
	End Sub
	Private Sub txtMgLeak_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMgLeak.Leave
		Call UpdateCaOrMgLeakValue()
	End Sub

End Class
