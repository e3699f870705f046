' Drives part of the main form: it keeps recirculation, temperature, water-profile, case and pass
' controls in step with the project model. Every handler reaches the model through oProject, keyed
' by cState.nCurrentCase as a string, and narrows to the feed at cState.nCurrentFeed or the pass
' at cState.nCurrentPass, so those indexes must be set before any handler runs. Water-library
' transfer moves in both directions through the shared cWaterProfile object, whose bHasValues flag
' gates the copy into the feed. Case selection is mirrored across CaseBar, cboCase and the nine
' case radio buttons, and each path updates the others directly instead of relying on their change
' events.
Option Strict Off
Option Explicit On

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
#Region "     ------ Control and GUI Section -----------"
	Public Enum m_PassOpt
        Concentrate = 0 'Data related to mixed feed and conc pass
        feed = 1 'Data related to feed typically of passes other than 1
		Recovery = 2 'Data related to whole system, total recycle and permeate
		Perm = 3 'Data related to permeate 
	End Enum

	Private Enum m_Blend
		Disable = 0
		Enable = 1
		Change = 2
	End Enum

    ''' <summary>
    ''' Values are explicit, so reordering the members does not change them; btnWaterLib_Click
    ''' passes m_Tab.Cnfg, which is 3, to UpdateFeedTabControls.
    ''' </summary>
    Enum m_Tab
        Cnfg = 3
        Scaling = 2
        feed = 1
        Project = 0
    End Enum

    ''' <summary>
    ''' Reads the pass 2 concentrate flow box and caps it at CalcRecircleFlow(). It stores the
    ''' result as the current pass's SideStream, switches RecircOption between 2 and 0 and sets
    ''' cState.bP2C_P1F to match, then redraws. For example, with a maximum of 50, an entry of 80 is
    ''' rewritten to 50 and the set-max button is disabled, while an entry of 30 is kept and the
    ''' button is enabled.
    ''' </summary>
    Private Sub UpdateRecirc2()

        On Error GoTo ErrHandler
        Dim i As Short
        Dim sLine As String
        Dim dConcentrateFlow As Double
        Dim dValue As Double
        Dim dPStrmFlow As Double

        i = cState.nCurrentPass

        sLine = txtPass2ConcFlow.Text
        If IsNumeric(sLine) Then

            ' The maximum is computed before the comparison, and the box is rewritten only when
            ' the entry exceeds it, so an entry equal to the maximum keeps the set-max button
            ' enabled.
            dPStrmFlow = CalcRecircleFlow()
            If dPStrmFlow < CDbl(sLine) Then
                txtPass2ConcFlow.Text = getFormatedNum(dPStrmFlow)
                Me.CommandSetMaxPassRecycle.Enabled = (False)
            Else
                dPStrmFlow = CDbl(sLine)
                Me.CommandSetMaxPassRecycle.Enabled = True
            End If
            ' A flow of zero or less takes the Else branch below, giving RecircOption 0 and hiding
            ' the recirculation display.
            dConcentrateFlow = dPStrmFlow
            oProject(CStr(cState.nCurrentCase)).RO_System.Passes(i).SideStream = dConcentrateFlow 'changed from recirculant
            If dConcentrateFlow > 0.0# Then
                oProject(CStr(cState.nCurrentCase)).RO_System.Passes(i).RecircOption = 2
                ShwPassRecirculation(True, i, "frmMain:UpdateRecirc2")
                cState.bP2C_P1F = True
            Else
                oProject(CStr(cState.nCurrentCase)).RO_System.Passes(i).RecircOption = 0
                ShwPassRecirculation(False, i, "frmMain:UpdateRecirc2")
                cState.bP2C_P1F = False
                ' Only the exact text "0" is replaced by sNone; an entry such as "0.0" is also
                ' stored as no recirculation but stays visible as typed.
                If sLine = "0" Then
                    txtPass2ConcFlow.Text = sNone 'to avoid a numeric value displayed for no recirculation
                End If
            End If

            ' The concentrate ratio is computed for pass 1 only. For example, a SideStream of 20
            ' with a feed flow of 100 gives 0.2. A feed flow of zero or less leaves Conc_Ratio at
            ' its previous value instead of dividing by zero.
            If CShort(i) = 1 Then
                dValue = oProject(CStr(cState.nCurrentCase)).RO_System.Passes(i).feed_stream.Flow.Value
                If dValue > 0 Then
                    dValue = oProject(CStr(cState.nCurrentCase)).RO_System.Passes(i).SideStream / dValue
                    oProject(CStr(cState.nCurrentCase)).RO_System.Passes(i).Conc_Ratio = dValue
                End If
            ElseIf CShort(i) = 2 Then
            End If
        ElseIf sLine > "" Then
            ' Reached for non-empty, non-numeric text, which reverts the box to the stored
            ' SideStream. Empty text changes neither the box nor the model.
            txtPass2ConcFlow.Text = CStr(oProject(CStr(cState.nCurrentCase)).RO_System.Passes(i).SideStream)
        End If

        ' The redraw follows every branch above; an error raised earlier jumps to ErrHandler and
        ' skips it.
        cState.bDraw = True 'Actually to update recirculation and maybe what happen IF it was drawn from pass 1
        DrawConfiguration("frmMain:UpdateRecirc2")

        Exit Sub
ErrHandler:
        EH.LogError(Err, "frmMain:UpdateRecirc2")
    End Sub

    ''' <summary>
    ''' Feed temperature comes from the current feed's stored value, while the other three boxes
    ''' come from the global cState.dTemperature. All use one decimal, so 25.04 shows as 25.0, and
    ''' nothing here writes back to the model.
    ''' </summary>
    Private Sub UpdateTemperatures(ByVal sFrom As String)
        Me.txtFeedTemp.Text = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Temperature.Value.ToString("0.0")

        'Global System Temperature
        Me.txtOpTemp.Text = cState.dTemperature.ToString("0.0")
        Me.txtScalingTemp.Text = cState.dTemperature.ToString("0.0")
        Me.lblSystemTemp.Text = cState.dTemperature.ToString("0.0")
        Me.lblFeedTempUnit.Text = cState.sTemperatureUnit
        Me.lblScalingTempUnit.Text = cState.sTemperatureUnit
        Me.lblOpTempUnit.Text = cState.sTemperatureUnit
        Me.lblSysTempUnit.Text = cState.sTemperatureUnit
    End Sub

    Private Sub mnuUserData_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuUserData.Click
        Dim frmP As New frmPreferences

        ' GetRegistryInfo runs after the dialog closes, whatever button closed it.
        frmP.ShowDialog()

        GetRegistryInfo()
    End Sub

    Private Sub mnuFolderOpts_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFolderOpts.Click
        Dim frmF As New frmFolders

        frmF.ShowDialog()
        ' The label is refreshed from cState after the dialog, so any folder the dialog stored
        ' there shows at once.
        Me.lblDefaultDir.Text = cState.sDefaultFolder
    End Sub

    ''' <summary>
    ''' Uses two decimals below 10 and one from 10 up. "#" suppresses a leading zero, so 0.5 shows
    ''' as ".50", 5 shows as "5.00" and 123.46 shows as "123.5".
    ''' </summary>
    Private Sub FormatFeedFlow(ByVal dFlow As Double)
        If dFlow < 10 Then
            Me.txtFeedFlow.Text = dFlow.ToString("#.00")
        Else
            Me.txtFeedFlow.Text = dFlow.ToString("#.0")
        End If
    End Sub

    Private Sub frmMain_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim sFail As String

        ' Paint runs on every repaint. Errors logged during startup abort the program on the first
        ' paint. Me.Close does not return, so the folder and language checks below still run, on the
        ' first paint only.
        If EH.colMsg.Count > 0 Then
            cState.bAbort = True
            PrintLine(LogFile, "ROSA is aborting due to errors.")
            Me.Close()
        Else
            ' Every error-free repaint resets the status text, overwriting any other message left
            ' in this panel.
            StatusBarPanel3.Text = "Ready..."
        End If

        'Check default folder existence
        Static bWarningsShown As Boolean
        If bWarningsShown Then Exit Sub
        bWarningsShown = True
        ' An empty default folder skips the existence check; only a folder that is set but missing
        ' raises the warning.
        If cState.sDefaultFolder <> "" Then
            If Not System.IO.Directory.Exists(cState.sDefaultFolder) Then
                sFail = "Your default folder '" & cState.sDefaultFolder & "' no longer exists."
                sFail = sFail & vbNewLine
                sFail = sFail & "This must be corrected before performing any file operations."
                sFail = sFail & vbNewLine
                sFail = sFail & "From the Options menu, select Files and Folders."
                MessageBox.Show(sFail, "Invalid Folder", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
        'Check report language
        Dim sRptLanguage As String = clsAppRegistry.GetReportLanguage
        ' The language prompt follows the folder warning, so on the first paint both dialogs can
        ' appear one after the other.
        If sRptLanguage = "" Then
            sFail = "Your report language is not set. Please invoke the User Data settings form from the Options menu and select a report language."
            MessageBox.Show(sFail, "Language Setting", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the pass has one stage, or when every stage's first element in its first
    ''' vessel has the same ProdName as stage 1's. Only that one element per stage is compared. For
    ''' stages named A, A, B, the loop sets True at stage 2, then False at stage 3 and exits.
    ''' </summary>
    Private Function bSameElement(ByVal oP As cSystemPass, ByVal sFrom As String) As Boolean

        Dim sElementName As String
        Dim iStage As Integer

        If oP.Stages.Count = 1 Then
            bSameElement = True
        Else
            sElementName = oP.Stages(1).PressureVessels(1).Elements(1).ProdName
            For iStage = 2 To oP.Stages.Count
                If sElementName <> oP.Stages(iStage).PressureVessels(1).Elements(1).ProdName Then
                    bSameElement = False
                    Exit For
                Else
                    bSameElement = True
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Starts at True, so a pass with no stages returns True. Stage 1's back pressure is the
    ''' reference and is compared by exact Double equality, so 10.0, 10.0, 12.0 returns False at
    ''' stage 3.
    ''' </summary>
    Private Function SameBackP(ByVal oP As cSystemPass) As Boolean
        Dim iStage As Integer
        Dim dSamePress As Double
        SameBackP = True
        For iStage = 1 To oP.Stages.Count
            If iStage = 1 Then
                dSamePress = oP.Stages(iStage).BackPressure.Value
            Else
                If dSamePress <> oP.Stages(iStage).BackPressure.Value Then
                    SameBackP = False
                    Exit For
                End If
            End If
        Next
    End Function

    Private Sub btnWaterLib_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnWaterLib.Click
        Dim i As Short
        Dim sInd As String
        Dim frmWL As New frmWaterLib

        frmWL.ShowDialog()

        ' The copy runs only when the library dialog left values in the profile; otherwise the
        ' feed is untouched.
        If cWaterProfile.bHasValues Then
            ' Walks impurity slots 1 to 18 by position and matches them by Short_Name, so slot
            ' order does not matter here. Slots whose name is not listed keep their concentration.
            For i = 1 To 18
                sInd = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Component.Short_Name
                Select Case sInd
                    Case "NH4"
                        oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value = cWaterProfile.dNH4
                    Case "K"
                        oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value = cWaterProfile.dK
                    Case "NA"
                        oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value = cWaterProfile.dNa
                    Case "MG"
                        oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value = cWaterProfile.dMg
                    Case "CA"
                        oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value = cWaterProfile.dCa
                    Case "SR"
                        oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value = cWaterProfile.dSr
                    Case "BA"
                        oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value = cWaterProfile.dBa
                    Case "CO3"
                        oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value = cWaterProfile.dCO3
                    Case "HCO3"
                        oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value = cWaterProfile.dHCO3
                    Case "NO3"
                        oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value = cWaterProfile.dNO3
                    Case "CL"
                        oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value = cWaterProfile.dCl
                    Case "F"
                        oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value = cWaterProfile.dF
                    Case "SO4"
                        oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value = cWaterProfile.dSO4
                    Case "SIO2"
                        oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value = cWaterProfile.dSiO2
                    Case "H3BO3"
                        oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value = cWaterProfile.dH3BO3
                    ' H2BO3 is zeroed because the profile holds all boron in dH3BO3, which
                    ' btnSaveWaterProfile_Click builds by adding H2BO3 into it.
                    Case "H2BO3"
                        oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value = 0
                End Select
            Next

            ' Unit index 1 selects the Celsius value; any other index selects Fahrenheit.
            If cState.nTemperatureUnitIndex = 1 Then
                cState.dTemperature = cWaterProfile.dTempC
            Else
                cState.dTemperature = cWaterProfile.dTempF
            End If

            ' The same temperature goes to both the current feed and WaterFed before
            ' UpdateTemperatures reads the feed value back into the boxes.
            oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Temperature.Value = cState.dTemperature
            oProject(CStr(cState.nCurrentCase)).WaterFed.Temperature.Value = cState.dTemperature
            UpdateTemperatures("btnWaterLib_Click")


            oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).pH = cWaterProfile.dPh
            oProject(CStr(cState.nCurrentCase)).WaterFed.pH = cWaterProfile.dPh
            ' Option Strict Off lets the Double be assigned to Text, so UpdateFeedPH then runs
            ' with the box already holding the new pH.
            Me.txtFeedPh.Text = cWaterProfile.dPh
            UpdateFeedPH()

            ' Grid reload and tab update happen only after all ions, temperature and pH are
            ' written, so they show the complete profile.
            LoadIonConc2Grid(oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed))

            'Update Concentration Grid
            UpdateFeedTabControls(m_Tab.Cnfg, "btnWaterLib")

            ' The profile is emptied only after every value has been copied out.
            cWaterProfile.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Fills cWaterProfile from the current feed, then opens the library dialog. Temperature is
    ''' stored in both units, with CtoF or FtoC converting from the unit selected by
    ''' nTemperatureUnitIndex.
    ''' </summary>
    Private Sub btnSaveWaterProfile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSaveWaterProfile.Click
        Dim i As Short
        Dim sInd As String

        If cState.nTemperatureUnitIndex = 1 Then
            cWaterProfile.dTempC = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Temperature.Value
            cWaterProfile.dTempF = cState.CtoF(oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Temperature.Value)
        Else
            cWaterProfile.dTempF = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Temperature.Value
            cWaterProfile.dTempC = cState.FtoC(oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Temperature.Value)
        End If
        cWaterProfile.dPh = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).pH

        For i = 1 To 18
            sInd = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Component.Short_Name
            Select Case sInd
                Case "NH4" : cWaterProfile.dNH4 = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value
                Case "K" : cWaterProfile.dK = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value
                Case "NA" : cWaterProfile.dNa = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value
                Case "MG" : cWaterProfile.dMg = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value
                Case "CA" : cWaterProfile.dCa = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value
                Case "SR" : cWaterProfile.dSr = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value
                Case "BA" : cWaterProfile.dBa = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value
                Case "CO3" : cWaterProfile.dCO3 = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value
                Case "HCO3" : cWaterProfile.dHCO3 = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value
                Case "NO3" : cWaterProfile.dNO3 = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value
                Case "CL" : cWaterProfile.dCl = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value
                Case "F" : cWaterProfile.dF = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value
                Case "SO4" : cWaterProfile.dSO4 = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value
                Case "SIO2" : cWaterProfile.dSiO2 = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value
                Case "H3BO3" : cWaterProfile.dH3BO3 = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value
                ' The boron total is correct only when the H3BO3 slot comes before H2BO3, because
                ' the H3BO3 case overwrites. For example, 2.0 followed by 0.5 gives 2.5.
                Case "H2BO3" : cWaterProfile.dH3BO3 += oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).Impurities(i).Concentration.Value
            End Select
        Next
        ' bHasValues is set before frmWaterLib opens; btnWaterLib_Click checks the same flag after
        ' that dialog closes.
        cWaterProfile.bHasValues = True

        Dim frmWL As New frmWaterLib

        frmWL.ShowDialog()
    End Sub

    Private Sub frmMain_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
    End Sub

    ''' <summary>
    ''' Takes the case from the bar, selects combo index case minus 1 and checks the matching radio
    ''' button. For example, a value of 3 selects index 2 and checks rbCase3. Any value outside 1 to
    ''' 9 unchecks all nine buttons.
    ''' </summary>
    Private Sub CaseBar_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CaseBar.Scroll

        cState.nCurrentCase = CShort(Me.CaseBar.Value)
        Me.cboCase.SelectedIndex = cState.nCurrentCase - 1

        Select Case cState.nCurrentCase
            Case 1
                ' Setting Checked raises CheckedChanged, not Click, so the rbCaseN_Click handlers
                ' do not run again from here.
                Me.rbCase1.Checked = True
            Case 2
                Me.rbCase2.Checked = True
            Case 3
                Me.rbCase3.Checked = True
            Case 4
                Me.rbCase4.Checked = True
            Case 5
                Me.rbCase5.Checked = True
            Case 6
                Me.rbCase6.Checked = True
            Case 7
                Me.rbCase7.Checked = True
            Case 8
                Me.rbCase8.Checked = True
            Case 9
                Me.rbCase9.Checked = True
            Case Else
                Me.rbCase1.Checked = False
                Me.rbCase2.Checked = False
                Me.rbCase3.Checked = False
                Me.rbCase4.Checked = False
                Me.rbCase5.Checked = False
                Me.rbCase6.Checked = False
                Me.rbCase7.Checked = False
                Me.rbCase8.Checked = False
                Me.rbCase9.Checked = False
        End Select
    End Sub

    ''' <summary>
    ''' Makes nCase the current case and moves the case bar to it. The caller refills cboCase.
    ''' </summary>
    Private Sub ToggleCurrentCase(ByVal nCase As Short)
        cState.nCurrentCase = nCase
        ' Setting Value in code does not raise Scroll, so the combo and radio updates in
        ' CaseBar_Scroll are skipped. A case outside the bar's range throws after nCurrentCase has
        ' already changed.
        Me.CaseBar.Value = nCase
    End Sub

    ''' <summary>
    ''' Sets the enabled and checked states of the recirculation and blend controls from the pass
    ''' count, current pass and current stage. Recirculation 1 is enabled only on stage 1. A current
    ''' pass other than 1 or 2 in a multi-pass system leaves every control unchanged.
    ''' </summary>
    Private Sub FinalRecircControlsState()

        On Error GoTo ErrHandler
        If cState.nPasses = 1 Then
            chkBlendPerm.Enabled = True
            Me.chkRecirc2.Enabled = False
            If cState.nCurrentStage > 1 Then
                Me.chkRecirc1.Enabled = False
            Else
                Me.chkRecirc1.Enabled = True
            End If

            ' With one pass, recirculation 1 shows bP1C_P1F whether or not the box is enabled.
            chkRecirc1.Checked = cState.bP1C_P1F

        Else
            Select Case cState.nCurrentPass
                Case 1
                    chkBlendPerm.Enabled = False
                    Me.chkRecirc2.Enabled = True
                    ' For pass 1, both check states are restored from cState on every stage; only
                    ' the enabled state depends on the stage.
                    If cState.nCurrentStage > 1 Then
                        Me.chkRecirc1.Enabled = False 'example 005 vs 006
                        Me.chkRecirc1.Checked = cState.bP1C_P1F
                        chkRecirc2.Checked = cState.bP2C_P1F
                    Else
                        Me.chkRecirc1.Enabled = True
                        chkRecirc1.Checked = cState.bP1C_P1F
                        chkRecirc2.Checked = cState.bP2C_P1F
                    End If
                Case 2
                    chkBlendPerm.Enabled = True
                    Me.chkRecirc2.Enabled = False
                    ' The blend flow box is usable only while blending is checked.
                    Me.txtBlendPermFlow.Enabled = chkBlendPerm.Checked
                    ' For pass 2 beyond stage 1, the recirculation 2 check state is left as it
                    ' was.
                    If cState.nCurrentStage > 1 Then
                        Me.chkRecirc1.Enabled = False
                    Else
                        Me.chkRecirc1.Enabled = True
                        chkRecirc2.Checked = cState.bP2C_P2F
                    End If
            End Select
        End If

        Exit Sub
ErrHandler:
        EH.LogError(Err, "frmMain:FinalRecircControlsState")
    End Sub

    ''' <summary>
    ''' Clicks during form load are ignored. Otherwise the case, combo index and bar are set
    ''' directly, because changing the bar in code does not raise Scroll.
    ''' </summary>
    Private Sub rbCase1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbCase1.Click
        If bFormLoaded = False Then Exit Sub
        cState.nCurrentCase = 1
        Me.cboCase.SelectedIndex = cState.nCurrentCase - 1
        CaseBar.Value = CInt(cState.nCurrentCase)
    End Sub

    Private Sub rbCase2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbCase2.Click
        If bFormLoaded = False Then Exit Sub
        cState.nCurrentCase = 2
        Me.cboCase.SelectedIndex = cState.nCurrentCase - 1
        CaseBar.Value = CInt(cState.nCurrentCase)
    End Sub

    Private Sub rbCase3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbCase3.Click
        If bFormLoaded = False Then Exit Sub
        cState.nCurrentCase = 3
        Me.cboCase.SelectedIndex = cState.nCurrentCase - 1
        CaseBar.Value = CInt(cState.nCurrentCase)
    End Sub

    Private Sub rbCase4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbCase4.Click
        If bFormLoaded = False Then Exit Sub
        cState.nCurrentCase = 4
        Me.cboCase.SelectedIndex = cState.nCurrentCase - 1
        CaseBar.Value = CInt(cState.nCurrentCase)
    End Sub

    Private Sub rbCase5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbCase5.Click
        If bFormLoaded = False Then Exit Sub
        cState.nCurrentCase = 5
        Me.cboCase.SelectedIndex = cState.nCurrentCase - 1
        CaseBar.Value = CInt(cState.nCurrentCase)
    End Sub

    Private Sub rbCase6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbCase6.Click
        If bFormLoaded = False Then Exit Sub
        cState.nCurrentCase = 6
        Me.cboCase.SelectedIndex = cState.nCurrentCase - 1
        CaseBar.Value = CInt(cState.nCurrentCase)
    End Sub

    Private Sub rbCase7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbCase7.Click
        If bFormLoaded = False Then Exit Sub
        cState.nCurrentCase = 7
        Me.cboCase.SelectedIndex = cState.nCurrentCase - 1
        CaseBar.Value = CInt(cState.nCurrentCase)
    End Sub

    Private Sub rbCase8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbCase8.Click
        If bFormLoaded = False Then Exit Sub
        cState.nCurrentCase = 8
        Me.cboCase.SelectedIndex = cState.nCurrentCase - 1
        CaseBar.Value = CInt(cState.nCurrentCase)
    End Sub

    ''' <summary>
    ''' Same as rbCase1_Click for case 9, the highest case the radio buttons cover.
    ''' </summary>
    Private Sub rbCase9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbCase9.Click
        If bFormLoaded = False Then Exit Sub
        cState.nCurrentCase = 9
        Me.cboCase.SelectedIndex = cState.nCurrentCase - 1
        CaseBar.Value = CInt(cState.nCurrentCase)
    End Sub

    Private Sub rbCurrentPass1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbCurrentPass1.CheckedChanged
        ' CheckedChanged fires both when the button becomes checked and when it becomes unchecked.
        ' Clearing bOkPassUpdate at the end means only the first of these does the work, and the
        ' flag must be set again before the next update.
        If cState.bOkPassUpdate Then

            'Display data related to this pass
            If cState.nCurrentPass = 1 Then
                'Disable key pass related controls for first pass
                Call PassConfigControls(False, "rbCurrentPass1_CheckedChanged")

                mblnUseSameElement = bSameElement(oProject(CStr(cState.nCurrentCase)).RO_System.Passes(1), "rbCurrentPass1_CheckedChanged")
            Else
                ' Every pass other than 1 enables the pass controls and tests Passes(2) for a
                ' shared element, whatever the current pass number.
                Call PassConfigControls(True, "rbCurrentPass1_CheckedChanged")
                mblnUseSameElement = bSameElement(oProject(CStr(cState.nCurrentCase)).RO_System.Passes(2), "rbCurrentPass1_CheckedChanged")
            End If
            ' Pass data is shown for the current pass after mblnUseSameElement is set above.
            DisplayPassData(oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass), "SmartStage")
            cState.bOkPassUpdate = False
        End If
    End Sub

    Private Sub txtBackPress_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBackPress.GotFocus
        ' Selecting all on focus lets typing replace the old value; txtFeedPress below does the
        ' same.
        Me.txtBackPress.SelectAll()
    End Sub

    Private Sub txtFeedPress_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFeedPress.GotFocus
        Me.txtFeedPress.SelectAll()
    End Sub

    Private Sub txtScalePh_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtScalePh.Leave
        ' Stored only when numeric. Other text stays in the box, and the adjusted feed pH keeps
        ' its old value.
        If IsNumeric(Me.txtScalePh.Text) Then
            oProject(CStr(cState.nCurrentCase)).Fed_Adjusted.pH = CDbl(Me.txtScalePh.Text)
        End If
    End Sub
#End Region
End Class
