' Handles the main form's menu commands, special-element loading, the scaling display and the
' per-pass side-feed inputs (dosing chemical, adjusted pH, pump efficiency, percent degas). Nearly
' every routine reads and writes the current case through oProject.item(cState.nCurrentCase) and
' the shared cState. Most routines that change the drawing set cState.bDraw before calling
' DrawConfiguration. Text boxes commit their value on Leave, and their KeyPress handlers turn
' Enter into Tab so that pressing Enter moves focus and fires that Leave. Reset must rebuild
' oProject through NewProject before any control is refreshed from it.
Option Strict Off
Option Explicit On 
Imports C1.Win.C1TrueDBGrid
Imports RosaCalcEngine.RosaEngine
Imports RosaCalcEngine.cFeed.TypeScaling
Imports RosaCalcEngine.RO.cRO
Imports RosaCalcEngine.RO.cResult_RO

Imports System.Data.OleDb
Imports System.Drawing.Graphics
Imports System.IO
Imports System.Windows.Forms.Application
Imports ROSA61.RosaMain


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " frmMain Code "

#Region " Update Text Data "

#End Region

#Region " ROSA Variables, Methods and Functions "


    ''' <summary>
    ''' Checks the Ca and Mg leak boxes, falling back to the default leak when a box isn't numeric,
    ''' and writes each value back with two decimals (typing "1.5" shows "1.50"). It then reruns the
    ''' softening scaling calculation for the current case and refreshes the concentration grid.
    ''' Errors are logged under the label "frmMain:ChangeCaOrMgLeakValue".
    ''' </summary>
    Private Sub UpdateCaOrMgLeakValue()

        On Error GoTo LocalErrHandler

        'calls the routine to display the new calc'd concentration value
        Dim dMgLeak As Double
        Dim dCalLeak As Double
        Dim nLocErr As Long
        Dim sMsg As String
        Dim fTemp As Single

        'Get the leakage values
        If IsNumeric(txtCaLeak.Text) Then
            dCalLeak = CDbl(txtCaLeak.Text)
        Else
            dCalLeak = DEFAULT_SCALE_CA_LEAK
        End If

        ' Writing the parsed value back replaces non-numeric input with the default, so the box
        ' always shows the number actually used.
        txtCaLeak.Text = dCalLeak.ToString("0.00")

        If IsNumeric(txtMgLeak.Text) Then
            dMgLeak = CDbl(txtMgLeak.Text)
        Else
            dMgLeak = DEFAULT_SCALE_MG_LEAK
        End If

        txtMgLeak.Text = dMgLeak.ToString("0.00")

        '********Calculate scaling mg/l Ca leak concentration for either acid or original water sources. ********
        oProject.item(cState.nCurrentCase).ScalingAcidWater = True

        ' fTemp keeps its initial value of 0 when the operating temperature box isn't numeric, and
        ' that 0 is what gets passed to the calculation.
        If IsNumeric(txtOpTemp.Text) = True Then
            fTemp = CSng(txtOpTemp.Text)
        End If

        ' The softening type is passed explicitly, along with the current feed pH and the two leak
        ' values. The temperature is interpreted in the project's temperature unit.
        Call RunScalingCal("frmMain:ChangeCaOrMgLeakValue", _
                           oProject.item(cState.nCurrentCase), _
                           cROSAFeed.TypeScaling.Softening, _
                           fTemp, _
                           oProject.item(cState.nCurrentCase).WaterFed.pH, _
                           0.0, _
                           dCalLeak, _
                           dMgLeak, _
                           oProject.Temperature_Unit, _
                           nLocErr, _
                           sMsg, _
                           20, _
                           0.02)

        ' The grid is reloaded only after the calculation, so it shows the concentrations the
        ' calculation just produced.
        Call LoadScalingConc2Grid(oProject.item(cState.nCurrentCase), "ChangeCaOrMgLeakValue")

        Exit Sub

LocalErrHandler:
        EH.LogError(Err, "frmMain:ChangeCaOrMgLeakValue")
    End Sub

    ''' <summary>
    ''' Asks for confirmation before resetting to a default project. For zh-CN the caption and text
    ''' come from the resource manager rm, and English literals are used otherwise. Only an OK
    ''' answer logs the action and resets; Cancel leaves everything untouched.
    ''' </summary>
    Private Sub mnuNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuNew.Click
        Dim Response As DialogResult

        'encapsulates msg text.
        Dim sMsg As String
        Dim sTempSF As String

        If Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
            sTempSF = rm.GetString("ROSAProjectMgr")
            sMsg = rm.GetString("NewProject")
        Else
            sTempSF = "ROSA Project Manager"
            sMsg = "This action will create a new default project. Continue?"
        End If

        Response = MessageBox.Show(sMsg, sTempSF, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

        If Response = System.Windows.Forms.DialogResult.OK Then
            PrintLine(RosaMain.LogFile, "User clicked New Project.")

            Call Reset()


        End If
    End Sub

    ''' <summary>
    ''' Returns every view and data container to defaults. The order matters: cState counters and
    ''' flags are set first, then oProject is discarded and rebuilt by NewProject, and only then are
    ''' lists and controls refilled from it. Any error jumps to the handler and skips every
    ''' remaining step, so a failure part-way leaves a partly reset form.
    ''' </summary>
    Private Sub Reset()
        'sub to allow user reset of all views and data containers to their default constructs
        'but not to go into the borrowed realm of UI class structure initialisation.
        On Error GoTo LocalErrHandler

        ' nCurrentPass takes the same constant as the pass count nPasses.
        cState.nCurrentStage = 1 ' set to new default param based level
        cState.nPasses = DEFAULT_NUM_PASSES
        cState.nStagesInCurrentPass = DEFAULT_NUM_STAGES
        cState.nCurrentCase = DEFAULT_CURRENT_CASE_NUM
        cState.nCurrentPass = DEFAULT_NUM_PASSES
        cState.bSpecialElements = False
        cState.bSpecialElementsFromFile = False
        cState.bP1C_P1F = False
        cState.bP2C_P1F = False
        cState.bP2C_P2F = False

        oProject = Nothing
        Call NewProject("frmMain:Reset")


        Call UpdateWaterTypeList()

        'default element types to MCI, pass 1
        Call FillElementTypes(1, "frmMain:Reset")
        ' The element list is rebuilt after the element types are filled for pass 1, so it
        ' reflects those types.
        Call UpdateElementsList("Reset")

        txtProjectInfo.Text = ""
        txtDesignNotes.Text = ""

        'Scaling stuff
        mblnEnableScaling = False

        chkEnterSolutes.Checked = False

        chkBlendPerm.Checked = False

        chkRecirc1.Checked = False
        chkRecirc2.Checked = False

        lblMsg.Text = ""

        ' The default case starts without individual solutes, which also keeps Scaling from
        ' running until solutes are entered again.
        oProject.item(DEFAULT_CURRENT_CASE_NUM).EnterIons = False

        'reset case spinner values to initial states.
        udFeedStreams.Value = System.Decimal.One
        ' With only one feed stream by default, the spinner is locked.
        udFeedStreams.Enabled = False

        'set case to 1 and destroy subsequent case objects
        If cboCase.Items.Count > 1 Then
            ' The combo is cleared and repopulated only when extra cases exist. Setting
            ' SelectedIndex raises SelectedIndexChanged, so the final selection of index 0
            ' notifies listeners that case "1" is current.
            cboCase.SelectedIndex = -1
            cboCase.Items.Clear()
            cboCase.Items.Add("1")
            cboCase.SelectedIndex = 0
        End If

        Call UpdateTemperatures("Reset")

        'go to text view by default.
        Me.TabControl1.SelectedTab = TabPage1

        btnAddCase.Enabled = True
        btnDeleteCase.Enabled = False
        mnuConvUtil.Enabled = False
        mnuSave.Enabled = True
        StatusBarPanel3.Text = RosaMain.FcnStr(Globalization.CultureInfo.CurrentCulture.Name, "Ready...")

        ' The count is fixed when the loop starts, and removing the first item each time shifts
        ' the rest down, so every message is removed. For example, three messages mean three
        ' removals of item 1, leaving none.
        For i As Integer = 1 To EH.colMsg.Count
            EH.colMsg.Remove(1)
        Next

        'reset case status bar
        CaseBar.Visible = False
        ' All nine case radio buttons and the second case label are hidden along with the bar,
        ' matching the single remaining case.
        rbCase1.Visible = False
        rbCase2.Visible = False
        rbCase3.Visible = False
        rbCase4.Visible = False
        rbCase5.Visible = False
        rbCase6.Visible = False
        rbCase7.Visible = False
        rbCase8.Visible = False
        rbCase9.Visible = False
        lblCase2.Visible = False

        Exit Sub

LocalErrHandler:
        EH.LogError(Err, "frmMain:Reset")

    End Sub

    ''' <summary>
    ''' Same confirmation as New Project, but with the English text set first and replaced only for
    ''' zh-CN. On OK it resets without writing to the log.
    ''' </summary>
    Private Sub mnuClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuClose.Click
        Dim Response As DialogResult
        Dim sMsg As String
        Dim sTempSF As String

        sTempSF = "ROSA Project Manager"
        sMsg = "This action will close your current project. Continue?"

        If Globalization.CultureInfo.CurrentCulture.Name.ToString = "zh-CN" Then
            sTempSF = rm.GetString("ROSAProjectMgr")
            sMsg = rm.GetString("CloseProject")
        End If

        Response = MessageBox.Show(sMsg, sTempSF, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

        If Response = System.Windows.Forms.DialogResult.OK Then

            Call Reset()

        End If
    End Sub

    ''' <summary>
    ''' The bFormLoaded guard keeps radio changes made while the form loads from writing into the
    ''' project. Only the button that becomes checked writes, because both buttons' events fire on
    ''' one switch.
    ''' </summary>
    Private Sub rbOrigFeed_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbOrigFeed.CheckedChanged
        If bFormLoaded = False Then Exit Sub
        If rbOrigFeed.Checked = True Then
            oProject.item(cState.nCurrentCase).ScalingAcidWater = False
        End If

    End Sub

    ''' <summary>
    ''' Counterpart of rbOrigFeed: checking this button marks the case as scaling on acid-adjusted
    ''' water. Scaling sets these buttons from ScalingAcidWater, which writes the same value back
    ''' through these handlers.
    ''' </summary>
    Private Sub rbAdjFeed_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbAdjFeed.CheckedChanged
        If bFormLoaded = False Then Exit Sub

        If rbAdjFeed.Checked = True Then
            oProject.item(cState.nCurrentCase).ScalingAcidWater = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the conversion utility modally; nothing is read back from it.
    ''' </summary>
    Private Sub mnuConvUtil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuConvUtil.Click
        Dim frm As New frmConvUtil()
        frm.ShowDialog()

    End Sub

    ''' <summary>
    ''' After the special-elements dialog, the first status panel is rebuilt from three flags in a
    ''' fixed order. For example, bSpecialElements and bUseNewValues set with hysteresis off gives
    ''' "[SE][C]", and no flags set clears the panel.
    ''' </summary>
    Private Sub mnuSpecialElements_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSpecialElements.Click
        Dim sMsg As String = ""

        Call ProcessSpecialElements()

        If cState.bSpecialElements Then
            sMsg = "[SE]"
        End If

        If cState.bHysteresisMode Then
            sMsg = sMsg & "[H]"
        End If

        If cState.bUseNewValues Then
            sMsg = sMsg & "[C]"
        End If

        StatusBar1.Panels(0).Text = sMsg

    End Sub

    ''' <summary>
    ''' Runs the special-elements dialog and then switches the element list to match
    ''' cState.bSpecialElements. If the database file is missing from the startup folder, it shows
    ''' an error and returns before the dialog, so no flag changes and nothing is redrawn.
    ''' </summary>
    Private Sub ProcessSpecialElements()
        On Error GoTo LocalErrHandler

        Dim frm As frmRosaData
        Dim sRosaMainDB As String
        Dim sMsg As String

        PrintLine(RosaMain.LogFile, "frmMain:ProcessSpecialElements")


        sMsg = "Sorry. The database for this feature is missing. Please contact the ROSA project manager."

        '*******Check if supporting database r61.mdb file exists. ********
        sRosaMainDB = System.Windows.Forms.Application.StartupPath & "\" & ROSA_MAIN_DB

        ' The existence check comes before the dialog because the dialog relies on this database.
        If System.IO.File.Exists(sRosaMainDB) = False Then
            MessageBox.Show(Text:=sMsg, _
            caption:="Special Elements", _
            Buttons:=MessageBoxButtons.OK, _
            icon:=MessageBoxIcon.Error)

            Exit Sub
        End If

        frm = New frmRosaData()
        frm.ShowDialog()

        ' cState.bSpecialElements is read after the dialog closes, so whatever value the dialog
        ' left there picks the branch.
        If cState.bSpecialElements Then

            LoadSpecialElements()

        Else

            ' Without special elements, the standard element types for pass 1 are restored and the
            ' case, water and save controls are re-enabled.
            FillElementTypes(1, "mnuSpecialElements")
            Call UpdateElementsList("ProcessSpecialElements")
            btnAddCase.Enabled = True 'always on.

            cboWater.Enabled = True
            mnuConvUtil.Enabled = False
            mnuSave.Enabled = True

        End If


        ' The redraw runs on both branches, so the diagram always reflects the element set now
        ' chosen.
        cState.bDraw = True
        Call DrawConfiguration("frmMain:ProcessSpecialElements")

        Exit Sub

LocalErrHandler:
        EH.LogError(Err, "frmMain:ProcessSpecialElements")

    End Sub

    ''' <summary>
    ''' Replaces the element combo's contents with the first column of every row in
    ''' tExperimentalElements, then refreshes the element list. An empty table leaves the combo
    ''' empty.
    ''' </summary>
    Private Sub LoadSpecialElements()
        Dim dbCon As OleDbConnection
        Dim cmd As OleDbCommand
        Dim dbread As OleDbDataReader

        On Error GoTo LocalErrHandler

        PrintLine(RosaMain.LogFile, "frmMain:LoadSpecialElements")
        'latest version always refreshes dropdown list.
        cboElements.Items.Clear()

        Dim strSEQuery As String

        strSEQuery = "SELECT Element FROM tExperimentalElements"

        ' GetConnection is expected to hand back a usable connection in dbCon, since the command
        ' is executed here without an Open call.
        clsAppDB.GetConnection(dbCon)

        cmd = New OleDbCommand(strSEQuery, dbCon) 'supply with query and connection object
        dbread = cmd.ExecuteReader()

        Do While dbread.Read = True 'load data from database
            cboElements.Items.Add(dbread(0))
        Loop

        ' The reader is closed before the connection because the connection can't be reused while
        ' a reader is open on it.
        dbread.Close()
        cmd.Dispose()
        dbCon.Close()

        Call UpdateElementsList("LoadSpecialElements")

        Exit Sub

LocalErrHandler:
        ' The handler releases whatever was opened before the failure; the checks cover a reader
        ' or connection that was never created.
        If Not dbread Is Nothing AndAlso Not dbread.IsClosed Then dbread.Close()
        If Not dbCon Is Nothing Then dbCon.Close()
        EH.LogError(Err, "frmMain:LoadSpecialElements")

    End Sub

    ''' <summary>
    ''' Runs only when scaling is enabled and the case has individual solutes entered; otherwise it
    ''' can show a prompt and returns. When it runs, it balances each feed, mixes them, balances the
    ''' mixture, stops if there is no bicarbonate, then sets up the frame for the case's scaling
    ''' type and refreshes the captions and grid.
    ''' </summary>
    Private Sub Scaling(ByVal bShowMessage As Boolean, ByVal sFrom As String)
        'calculate the scaling calculations and then display 
        'them on screen based on the given feed chemistries 
        On Error GoTo LocalErrHandler

        Dim dHCO3 As Double
        Dim nCase As Short
        Dim nHCO3 As Short
        Dim sMsg As String
        Dim i As Short, j As Short

        Dim oCase As cROSAProjItem

        oCase = oProject.item(cState.nCurrentCase)

        If mblnEnableScaling = False Or oProject.item(cState.nCurrentCase).EnterIons = False Then
            ' The prompt exists only for en-US and zh-CN, so users of other cultures get no
            ' message. They are still moved to the feed tab when bShowMessage is set.
            If bShowMessage = True Then
                If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
                    sMsg = "A complete feed water analysis is required for scaling calculation." + vbNewLine
                    sMsg = sMsg + "'Specify Individual Solutes' must be selected in the 'Feed Data' tab."
                    MessageBox.Show(Text:=sMsg, _
                    caption:="Feed Water Analysis Required", _
                    Buttons:=MessageBoxButtons.OK, _
                    icon:=MessageBoxIcon.Exclamation)
                End If

                If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
                    MessageBox.Show(rm.GetString("ScalingMsgText"), rm.GetString("ScalingMsgTitle"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

                TabControl1.SelectedTab = TabPage2

            End If

            Exit Sub

        End If

        '******Update concentrate and product values.******
        For i = 1 To oProject.item(cState.nCurrentCase).WaterFeeds.Count
            ' Each feed stream is balanced on ionic concentration, using the cation and anion
            ' named in mstrBalCatIon and mstrBalAnion, before mixing. The mixed feed is then
            ' balanced again on the line after CalWaterMixture.
            oCase.WaterFeeds.Item(i).CalBalancedConc(cWater.CalBase.IonicConc, mstrBalCatIon, mstrBalAnion)
        Next

        oCase.CalWaterMixture("frmMain:Scaling")

        oCase.WaterFed.CalBalancedConc(cWater.CalBase.IonicConc, mstrBalCatIon, mstrBalAnion)

        '******Check for zero bicarbonate.******
        nHCO3 = oCase.WaterFed.fdSoluteIndex("HCO3")
        ' A bicarbonate concentration of zero or less stops the routine, so the scaling text,
        ' recovery and grid keep their previous contents.
        dHCO3 = oCase.WaterFed.Impurities(nHCO3).Concentration.Value
        If dHCO3 <= 0 Then
            TabControl1.SelectedIndex = 1
            MessageBox.Show("No Bicarbonate. Scaling calculation can not be completed.")
            Exit Sub
        End If


        '******Display general messages in foreground.******
        sMsg = "Antiscalants are required. "
        sMsg = sMsg + "Consult your antiscalant manufacturer for dosing "
        sMsg = sMsg + "and maximum allowable system recovery."

        If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
            sMsg = rm.GetString("AntiScalantMsg")
        End If

        'set temp scaling info value sMsg into intended text feild.
        txtScaleInfo.Text = sMsg

        ' ScalingRecovery is held as a fraction and shown as a percent to one decimal; 0.7563
        ' becomes 75.6.
        txtScalingRecovery.Text = FcnNum(Math.Round(oCase.ScalingRecovery * 100, 1), Globalization.CultureInfo.CurrentCulture.Name)

        UpdateTemperatures("NewScaling")

        '******Sets up scaling frame depending on scaling type.******
        Select Case oCase.ScalingType
            Case cROSAFeed.TypeScaling.No_Chemical 'Scaling with no chemical.
                txtScalePh.Text = FcnNum(oCase.WaterFed.pH, Globalization.CultureInfo.CurrentCulture.Name)

                ' If the matching radio isn't checked yet, checking it raises its CheckedChanged
                ' event and the set-up below is skipped on this call.
                If rbNoChem.Checked <> True Then
                    rbNoChem.Checked = True

                Else
                    fraUserAdj.Enabled = False
                    lblMgLeak.Enabled = False
                    lblMgLeakUnit.Enabled = False
                    lblCaLeak.Enabled = False
                    lblCaLeakUnit.Enabled = False
                    txtMgLeak.Enabled = False
                    txtCaLeak.Enabled = False
                    btnCalcScale.Enabled = True

                    sMsg = ChkScaleNOChem()
                    ' A non-blank message from the check means the inputs fail it: the info box is
                    ' cleared and focused, and the no-chemical calculation is skipped.
                    If Trim(sMsg) > "" Then
                        txtScaleInfo.Text = ""
                        txtScaleInfo.Focus()
                    Else
                        CalScaleNoChem()
                    End If

                    'Calculate LSI and SDSI for acid and original water. 
                    ShwScaleMsg()
                End If

            Case cROSAFeed.TypeScaling.Adj_pH 'Scaling with acid injection.
                ' For acid injection the pH shown is that of the adjusted feed, not the raw feed.
                txtScalePh.Text = FcnNum(oCase.Fed_Adjusted.pH, Globalization.CultureInfo.CurrentCulture.Name)
                If rbUserAdjPh.Checked <> True Then
                    rbUserAdjPh.Checked = True

                Else
                    fraUserAdj.Enabled = True
                    lblScalingDosingChem.Enabled = True
                    lblScalingPh.Enabled = True
                    lblScalingConc.Enabled = True
                    cboScalingDosingChem.Enabled = True
                    txtScalePh.Enabled = True
                    txtScaleConc.Enabled = True
                    btnCalScalePh.Enabled = True
                    btnCalScaleConc.Enabled = True
                    lblMgLeak.Enabled = False
                    lblCaLeak.Enabled = False
                    lblMgLeakUnit.Enabled = False
                    lblCaLeakUnit.Enabled = False
                    btnCalcScale.Enabled = False
                    txtMgLeak.Enabled = False
                    txtCaLeak.Enabled = False
                    rbUserAdjPh.Checked = True
                    oProject.item(cState.nCurrentCase).ScalingAcidWater = True

                    Call ShwSDI_LSICaption(oProject.item(cState.nCurrentCase))

                    ' The pH calculation runs only when the feed has a positive pH.
                    If oProject.item(cState.nCurrentCase).WaterFed.pH > 0 Then CalcScalePh("frmMain:Scaling")

                End If

            Case cROSAFeed.TypeScaling.Softening 'Scaling with softening by cation exchange.
                ' For softening the raw feed pH is shown, and only the leak inputs and the
                ' calculate button are enabled.
                txtScalePh.Text = FcnNum(oCase.WaterFed.pH, Globalization.CultureInfo.CurrentCulture.Name)

                If rbIonExch.Checked <> True Then
                    rbIonExch.Checked = True

                Else
                    fraUserAdj.Enabled = False
                    lblMgLeak.Enabled = True
                    lblMgLeakUnit.Enabled = True
                    lblCaLeak.Enabled = True
                    lblCaLeakUnit.Enabled = True
                    btnCalcScale.Enabled = True
                    txtMgLeak.Enabled = True
                    txtCaLeak.Enabled = True

                    sMsg = ChkScaleSoftening()
                    ' As for the no-chemical case, a non-blank result from ChkScaleSoftening skips
                    ' CalScaleSoftening.
                    If Trim(sMsg) > "" Then
                        txtScaleInfo.Text = ""
                        txtScaleInfo.Focus()
                    Else
                        CalScaleSoftening()
                    End If

                    'Calculate LSI and SDSI for original water.
                    ShwScaleMsg()

                End If

        End Select


        '******Displays scaling information in tab in scaling frame.******
        If oCase.Dosing_Chem.RName > "" Then
            ' A stored dosing chemical name is shown in the combo; otherwise the first entry is
            ' selected.
            Call ShwComboText(cboScalingDosingChem, 0, oCase.Dosing_Chem.RName)
        Else
            cboScalingDosingChem.SelectedIndex = 0
        End If

        If oCase.ScalingAcidWater Then
            rbAdjFeed.Checked = True
        Else
            rbOrigFeed.Checked = True
        End If

        ' oCase is released here, and the remaining calls fetch the case again from oProject.
        oCase = Nothing

        Call ShwSDI_LSICaption(oProject.item(cState.nCurrentCase))
        Call LoadScalingConc2Grid(oProject.item(cState.nCurrentCase), "frmMain:Scaling")


        Exit Sub

LocalErrHandler:
        EH.LogError(Err, "frmMain:Scaling")

    End Sub

    ''' <summary>
    ''' Stores the chosen dosing chemical on the current pass's side feed. The amount's unit is
    ''' synced to the feed TDS unit for any pass above 0, while the name and ID are stored only for
    ''' pass 2 or later. A degasifier disables pH entry, matched case-insensitively. Choosing sNone
    ''' clears the side-feed pH, name, ID and amount.
    ''' </summary>
    Private Sub cboDosingChem_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboDosingChem.SelectedIndexChanged

        Dim nPass As Long
        Dim lDosingChemID As Long
        ' The selection is read before the bFormLoaded guard. The error handler is armed only
        ' after that guard.
        Dim sSelChem As String = CStr(cboDosingChem.SelectedItem)

        If bFormLoaded = False Then Exit Sub
        On Error GoTo LocalErrHandler

        nPass = cState.nCurrentPass

        If nPass > 0 Then
            oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.Dosing_Amt.Unit = oProject.item(cState.nCurrentCase).WaterFed.TDS.Unit
        End If


        If nPass > 1 Then
            oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.Dosing_Chem.RName = sSelChem

            If UCase(sSelChem) = "DEGASIFIER" Then
                txtAdjPh.Enabled = False
            Else
                txtAdjPh.Enabled = True

                '********Reset to "None" if no dosing chemical selected.
                If sSelChem = sNone Then
                    txtAdjPh.Text = sNone
                    oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.PH = 0
                    oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.Dosing_Chem.RName = ""
                    oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.Dosing_Chem.ID = 0
                    oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.Dosing_Amt.Value = 0.0#

                Else
                    lDosingChemID = goRosa.GetDescID(goDosingChems, sSelChem)
                    ' CShort raises an overflow error for IDs outside the Short range, and that
                    ' error lands in the handler.
                    oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.Dosing_Chem.ID = CShort(lDosingChemID)

                End If

            End If

        End If


        ' On pass 2 the diagram is redrawn when a numeric pH can be entered, or when the chemical
        ' is set to sNone.
        If cState.nCurrentPass = 2 And txtAdjPh.Enabled = True And IsNumeric(txtAdjPh.Text) Then
            cState.bDraw = True
            Call DrawConfiguration("cboDosingChem_SelectedIndexChanged")
        End If

        If cState.nCurrentPass = 2 And sSelChem = sNone Then
            cState.bDraw = True
            Call DrawConfiguration("cboDosingChem_SelectedIndexChanged")
        End If


        Exit Sub

LocalErrHandler:
        EH.LogError(Err, "frmMain:cboDosingChem_SelectedIndexChanged")

    End Sub

    ''' <summary>
    ''' Leaving the box commits the adjusted pH.
    ''' </summary>
    Private Sub txtAdjPh_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAdjPh.Leave

        UpdateAdjPh()

    End Sub

    ''' <summary>
    ''' Enter (code 13) is turned into Tab, so focus moves on and the Leave handler commits the
    ''' value.
    ''' </summary>
    Private Sub txtAdjPh_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtAdjPh.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' Validates the adjusted pH for the current pass's side feed. A non-numeric entry, no
    ''' chemical, or a pH of 0 or below or above 14 clears the side-feed pH and chemical. A new
    ''' value within range is stored. For example, "7.5" replaces a stored 0, while "15" resets. It
    ''' always redraws, and with no error handler any failure propagates to the Leave event.
    ''' </summary>
    Private Sub UpdateAdjPh()

        Dim wrkAdjPh As String
        Dim nPass As Long

        nPass = cState.nCurrentPass
        wrkAdjPh = txtAdjPh.Text

        If Not IsNumeric(wrkAdjPh) Or cboDosingChem.Text = sNone Then
            ' The warning appears only when the combo text is literally "None"; the clearing below
            ' still happens for any non-numeric entry.
            If cboDosingChem.Text = "None" Then
                MsgBox("The dosing chemical must be chosen first.")
            End If

            txtAdjPh.Text = sNone
            oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.PH = 0
            oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.Dosing_Chem.RName = ""
            oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.Dosing_Chem.ID = 0
            oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.Dosing_Amt.Value = 0.0#

            cboDosingChem.Text = "None"

        Else

            If CDbl(wrkAdjPh) <= 0 Or CDbl(wrkAdjPh) > 14 Then
                txtAdjPh.Text = sNone
                oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.PH = 0
                oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.Dosing_Chem.RName = ""
                oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.Dosing_Chem.ID = 0
                oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.Dosing_Amt.Value = 0.0#
                cboDosingChem.Text = sNone
                ' Only the out-of-range and changed-value paths set gblnDataChanged; re-entering
                ' the same pH leaves the flag as it was.
                SHELLFOR.gblnDataChanged = True

            ElseIf CDbl(wrkAdjPh) <> oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.PH Then
                oProject.item(cState.nCurrentCase).RO_System.Passes(nPass).SideFeed.PH = CDbl(wrkAdjPh)
                SHELLFOR.gblnDataChanged = True

            End If

        End If

        cState.bDraw = True
        Call DrawConfiguration("UpdateAdjPh")

    End Sub

    Private Sub txtPumpEff_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPumpEff.Leave

        UpdatePumpEff()

    End Sub

    Private Sub txtPumpEff_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtPumpEff.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
        End If

    End Sub

    ''' <summary>
    ''' Converts the percent in the text box to a fraction, so "85" becomes 0.85. Non-numeric input
    ''' silently uses DEFAULT_PUMP_EFFICIENCY, and 0 or above 100 warns first and then uses the
    ''' default. The text box itself isn't rewritten.
    ''' </summary>
    Private Sub UpdatePumpEff()

        Dim dEff As Double
        Dim sEff As String = txtPumpEff.Text

        If Not IsNumeric(sEff) Then
            dEff = DEFAULT_PUMP_EFFICIENCY

        ElseIf CDbl(sEff) <= 0 Or CDbl(sEff) > 100 Then
            MsgBox("Value must be greater then 0 and less than 100")
            dEff = DEFAULT_PUMP_EFFICIENCY

        Else
            dEff = CDbl(sEff) / 100

        End If

        ' On stage 1 the pass's main pump gets the same efficiency as the stage's booster pump;
        ' other stages change only their booster.
        If cState.nCurrentStage = 1 Then
            oProject.item(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).Pump.Efficiency = dEff
        End If

        oProject.item(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).Stages(cState.nCurrentStage).BoosterPump.Efficiency = dEff

        Call DrawConfiguration("UpdatePumpEff")

    End Sub

    Private Sub txtPctDegas_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPctDegas.Leave

        UpdatePctDegas()

    End Sub

    Private Sub txtPctDegas_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtPctDegas.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' Sets the degas amount on the current pass's side feed. Values from 0 to 100 are accepted;
    ''' anything outside warns and returns without storing or redrawing, leaving the typed text.
    ''' Non-numeric input stores 0 and shows sNone.
    ''' </summary>
    Private Sub UpdatePctDegas()
        '********Sets percent degas here.
        Dim dPctDegas As Double
        Dim sPctDegas As String

        sPctDegas = txtPctDegas.Text

        If IsNumeric(sPctDegas) = True Then
            dPctDegas = CDbl(sPctDegas)

            If dPctDegas > 100 Or dPctDegas < 0 Then
                Dim sMsg As String
                sMsg = "Percent carbon removal must be greater than zero and less than 100."

                MessageBox.Show(Text:=sMsg, _
                caption:="Data Limit Warning", _
                Buttons:=MessageBoxButtons.OK, _
                icon:=MessageBoxIcon.Warning)

                Exit Sub
            Else

                txtPctDegas.Text = Format(CDbl(sPctDegas), "0.00")

                ' With DegasOption 1 the percent is stored as a fraction (50 becomes 0.5); any
                ' other option stores the number as typed.
                If oProject.item(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).SideFeed.DegasOption = 1 Then
                    oProject.item(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).SideFeed.DegasData = dPctDegas / 100
                Else
                    oProject.item(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).SideFeed.DegasData = dPctDegas
                End If

            End If

        Else
            oProject.item(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass).SideFeed.DegasData = 0
            txtPctDegas.Text = sNone

        End If

        cState.bDraw = True
        Call DrawConfiguration("UpdatePctDegas")

    End Sub

    ''' <summary>
    ''' Leaving the pass 2 concentrate flow box commits it through UpdateRecirc2.
    ''' </summary>
    Private Sub txtPass2ConcFlow_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPass2ConcFlow.Leave

        UpdateRecirc2()

    End Sub

    ''' <summary>
    ''' Enter becomes Tab here too, so the Leave handler commits the flow.
    ''' </summary>
    Private Sub txtPass2ConcFlow_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtPass2ConcFlow.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
        End If
    End Sub

#End Region

#End Region


End Class
