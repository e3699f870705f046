' Lets the main form turn what is typed into the pressure, back-pressure, element, TDS and pH
' fields into values on the current case, pass and stage of the shared oProject, and handles Save
' As, Save and Open. Every place in the model is reached through cState (current case, pass, stage
' and feed), and collection keys are passed as strings made from those 1-based numbers. Edits are
' committed from Leave events: Enter in most boxes becomes a Tab so that focus leaves and the
' matching Update routine runs. Redrawing is asked for by setting cState.bDraw before
' DrawConfiguration, and the bFormLoaded guard keeps checkbox events from writing to the model
' while the form is loading. Each routine logs its own errors through RosaMain.EH and stops at the
' first failing step.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.Globalization
Imports RosaCalcEngine.ChemSolv

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region "Form Level Vars"

#End Region
#Region "Controls"
#End Region
#Region "Other Procedures"

    ''' <summary>
    ''' Stores a typed feed pressure on the current stage's booster pump; for stage 1 it is also the
    ''' stage feed pressure, and the pass pump value is set so that later code can tell "no
    ''' pressure" from "pressure given".
    ''' </summary>
    Private Sub FeedPressureInput(ByVal dblFeedP As Double)
        On Error GoTo ErrHandler
        PrintLine(RosaMain.LogFile, "frmMain:FeedPressureInput" & " FeedP=" & dblFeedP.ToString("0.0"))

        ' A zero or negative entry clears the box and pushes the form's other stage fields into
        ' the model, then goes on below so that 0 is stored.
        If dblFeedP <= 0 Then
            txtFeedPress.Text = sNone
            ModifyStageData(oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Stages(CStr(cState.nCurrentStage)))
        End If

        Select Case RosaMain.PressureIdxOnUnitSet(oProject.Unit.ID)
            Case 1  'PSI
                ' Values above 2000 are rejected before anything is stored, and the box is put
                ' back to the pressure the booster pump already has.
                If dblFeedP > 2000 Then
                    MsgBox("The requested applied pressure was substantially higher than maximum recommended operating pressure.")
                    txtFeedPress.Text = Trim(Str(oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Stages(CStr(cState.nCurrentStage)).BoosterPump.Pressure.Value))
                    Exit Sub
                End If
            Case Else
                ' Any other unit set is scaled by 14.5038 and then checked against the same 2000
                ' limit; for example 150 becomes about 2175.6, which is rejected.
                If dblFeedP * 14.5038 > 2000 Then
                    MsgBox("The requested applied pressure was substantially higher than maximum recommended operating pressure.")
                    txtFeedPress.Text = Trim(Str(oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Stages(CStr(cState.nCurrentStage)).BoosterPump.Pressure.Value))
                    Exit Sub
                End If
        End Select

        ' Negative input is stored as 0, so the model never holds a negative booster pressure.
        oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Stages(CStr(cState.nCurrentStage)).BoosterPump.Pressure.Value = IIf(dblFeedP > 0, dblFeedP, 0)
        If cState.nCurrentStage = 1 Then
            oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Stages(CStr(cState.nCurrentStage)).feed_stream.Pressure.Value = IIf(dblFeedP > 0, dblFeedP, 0)

            If dblFeedP <= 0 Then
                oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Pump.Pressure.Value = 0.000001 'for calculation
            Else
                oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Pump.Pressure.Value = 0 'set to 0 for display later
            End If
        Else
            ' For later stages the pump efficiency box is only usable while that stage has a
            ' booster pressure above zero.
            txtPumpEff.Enabled = IIf(dblFeedP > 0, True, False)
        End If

        If cState.nCurrentStage = 1 Then
            ' Only a stage 1 change updates how the pass feed pressure is shown.
            CfgFeedPonScreen(cState.nCurrentPass)
        End If
        Exit Sub

ErrHandler:
        RosaMain.EH.LogError(Err(), "frmMain:FeedPressureInput")
    End Sub
    ''' <summary>
    ''' Copies the form's stage fields into the stage passed in; if a field is not numeric, its
    ''' model value is left as it was.
    ''' </summary>
    Private Sub ModifyStageData(ByRef oS As cStage)
        On Error GoTo ErrHandler
        PrintLine(RosaMain.LogFile, "frmMain:ModifyStageData")

        Dim nNumPvs As Short
        ' A non-numeric count makes CInt raise, and the handler then logs and leaves every later
        ' field unchanged.
        nNumPvs = CInt(txtNumPV.Text)
        ' The vessel count can only go down here: with 6 stored and 4 typed it becomes 4, but with
        ' 8 typed it stays 6.
        If oS.Num_PVs > nNumPvs Then oS.Num_PVs = nNumPvs

        If IsNumeric(txtBackPress.Text) Then oS.BackPressure.Value = CDbl(txtBackPress.Text)
        If IsNumeric(txtFeedPress.Text) Then oS.BoosterPump.Pressure.Value = CDbl(txtFeedPress.Text)
        oS.BoosterPumpOption = cboBoost.Text
        If IsNumeric(txtPass1ConcFlow.Text) Then oS.RecircleStream.Flow.Value = CDbl(txtPass1ConcFlow.Text)
        Exit Sub

ErrHandler:
        RosaMain.EH.LogError(Err(), "frmMain:ModifyStageData")
    End Sub
#End Region 'Other Procedures
#Region "Events-LostFocus"

    ''' <summary>
    ''' Turns Enter into Tab so that focus moves on and the Leave handler commits the value.
    ''' </summary>
    Private Sub txtBackPress_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtBackPress.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub txtBackPress_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtBackPress.Leave
        UpdateBackPressure()
    End Sub

    ''' <summary>
    ''' Checks and formats the back-pressure text, then writes it to the current stage, or to every
    ''' stage of the pass when "same back pressure" is on.
    ''' </summary>
    Private Sub UpdateBackPressure()
        On Error GoTo ErrHandler
        Dim sVal As String
        Dim nI As Short

        sVal = txtBackPress.Text
        ' Text that is not a number clears the box and resets the back pressure to 0.
        If Not IsNumeric(sVal) Then
            txtBackPress.Text = sNone
            If mblnSameBackPressure = False Then
                oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Stages(CStr(cState.nCurrentStage)).BackPressure.Value = 0
            Else
                For nI = 1 To oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Stages.Count
                    oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Stages(CStr(nI)).BackPressure.Value = 0
                Next nI
            End If
        Else
            ' Zero is shown as the "none" text, and other values are shown with two decimals, so
            ' "3" becomes "3.00"; the number itself is stored either way.
            If CDbl(sVal) = 0 Then
                txtBackPress.Text = sNone
            Else
                txtBackPress.Text = Format(CDbl(sVal), "0.00")
            End If
            If mblnSameBackPressure = False Then
                oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Stages(CStr(cState.nCurrentStage)).BackPressure.Value = CDbl(sVal)
            Else
                ' Stage keys run from "1" to the stage count, so every stage in the pass gets the
                ' same value.
                For nI = 1 To oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Stages.Count
                    oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Stages(CStr(nI)).BackPressure.Value = CDbl(sVal)
                Next nI
            End If
        End If
        cState.bDraw = True 'automatically recalc the next time configuration is shown
        DrawConfiguration("frmMain:UpdateBackPressure")
        Exit Sub

ErrHandler:
        RosaMain.EH.LogError(Err(), "frmMain:UpdateBackPressure")
    End Sub

    ''' <summary>
    ''' Ticking the box copies the back pressure now typed (0 if it is not numeric) onto every stage
    ''' of the pass; clearing it only drops the flag and leaves each stage's value as it was.
    ''' </summary>
    Private Sub chkSameBackPressure_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSameBackPressure.CheckedChanged
        On Error GoTo ErrHandler
        Dim sVal As Double
        Dim nI As Short

        ' Events raised while the form is loading must not overwrite values taken from the
        ' project.
        If bFormLoaded = False Then Exit Sub
        'Saves the initial back pressure into the collection
        If chkSameBackPressure.Checked = True Then
            sVal = If(IsNumeric(txtBackPress.Text), CDbl(txtBackPress.Text), 0)
            For nI = 1 To oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Stages.Count
                oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Stages(CStr(nI)).BackPressure.Value = sVal
            Next nI
            mblnSameBackPressure = True
        Else
            mblnSameBackPressure = False
        End If
        Exit Sub

ErrHandler:
        RosaMain.EH.LogError(Err(), "frmMain:chkSameBackPressure")
    End Sub

    ''' <summary>
    ''' When ticked, gives every stage of the current pass the element named in the combo box, using
    ''' the pass fouling factor; clearing it only drops the flag.
    ''' </summary>
    Private Sub chkUseSameElement_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkUseSameElement.Click
        On Error GoTo ErrHandler
        Dim sElem As String
        Dim nI As Short

        If bFormLoaded = False Then Exit Sub

        If chkUseSameElement.Checked = True Then
            sElem = Trim(cboElements.Text)
            ' String comparison: this is true for any non-blank element name, so an empty combo
            ' assigns nothing but still sets the flag.
            If sElem > "" Then
                For nI = 1 To oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Stages.Count
                    AssignElements(oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).Stages(CStr(nI)), sElem, "frmMain:chkUseSameElement", oProject(CStr(cState.nCurrentCase)).RO_System.Passes(cState.nCurrentPass).fouling_factor)
                Next nI
            End If
            mblnUseSameElement = True
        Else
            mblnUseSameElement = False
        End If
        cState.bDraw = True
        DrawConfiguration("chkUseSameElement")
        Exit Sub

ErrHandler:
        RosaMain.EH.LogError(Err(), "frmMain:chkUseSameElement")
    End Sub

    Private Sub chkUseSameElement_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkUseSameElement.CheckedChanged

    End Sub

    ''' <summary>
    ''' Enter moves focus like Tab, so the Leave handler below commits the TDS.
    ''' </summary>
    Private Sub txtTDS_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFeedTDS.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub txtFeedTDS_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFeedTDS.Leave
        UpdateFeedTDS()
    End Sub
    ''' <summary>
    ''' In TDS entry mode, a numeric TDS becomes the fed water TDS, and the ion makeup, grid and
    ''' totals are rebuilt from it; text that is not numeric is left in the box and ignored.
    ''' </summary>
    Private Sub UpdateFeedTDS()
        On Error GoTo ErrHandler
        PrintLine(RosaMain.LogFile, "frmMain:UpdateFeedTDS")

        Dim sTDS As String
        Dim dblTDS As Double

        sTDS = txtFeedTDS.Text
        'Update the solution collection if IsNumeric
        If IsNumeric(sTDS) Then
            dblTDS = CDbl(sTDS)
            ' In ion entry mode TDS is derived from the ions, so a typed value is not written
            ' back.
            If oProject(CStr(cState.nCurrentCase)).EnterIons = False Then    ' only load ions from TDS if in the TDS path
                oProject(CStr(cState.nCurrentCase)).WaterFed.TDS.Value = dblTDS
                LoadIonsFromTDS(dblTDS)
                LoadCalIonConc2Grid(oProject(CStr(cState.nCurrentCase)).WaterFed, "frmMain:txtTDS_KeyPress")
                LoadTotalIons()
            End If
        End If
        Exit Sub

ErrHandler:
        RosaMain.EH.LogError(Err(), "frmMain:UpdateFeedTDS")
    End Sub
    ''' <summary>
    ''' Shows a TDS value with one decimal; the source string is only taken as a parameter.
    ''' </summary>
    Private Sub ShowFeedTDS(ByVal sFrom As String, ByVal dVal As Double)
        txtFeedTDS.Text = dVal.ToString("0.0")
    End Sub
    ''' <summary>
    ''' Unlike the other boxes, Enter commits the pH at once without moving focus, so leaving the
    ''' box later runs the update again.
    ''' </summary>
    Private Sub txtFeedPh_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFeedPh.KeyPress
        Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            UpdateFeedPH()
        End If
    End Sub
    Private Sub txtFeedPh_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFeedPh.Leave
        UpdateFeedPH()
    End Sub
    ''' <summary>
    ''' Checks a typed feed pH and passes it to the model; in ion entry mode the ion solution is
    ''' rebalanced for the new pH, and in TDS mode the pH is simply stored.
    ''' </summary>
    Private Sub UpdateFeedPH()
        On Error GoTo ErrHandler
        Dim dblPH As Double
        Dim dFeedTDS As Double ' new feed tds


        'Update the solution collection if IsNumeric
        If Not IsNumeric(txtFeedPh.Text) Then Return

        dblPH = CDbl(txtFeedPh.Text)

        ' Only values strictly between 0 and 14 are accepted; otherwise the box goes back to the
        ' current feed's stored pH, or to "7.4" if the case or feed number is out of range.
        If dblPH >= 14 Or dblPH <= 0 Then   ' show alert if the pH is invalid
            If cState.nCurrentCase > 0 And cState.nCurrentCase <= oProject.GetMaxCaseNum Then
                If cState.nCurrentFeed > 0 And cState.nCurrentFeed <= oProject(CStr(cState.nCurrentCase)).WaterFeeds.Count Then
                    txtFeedPh.Text = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).pH.ToString("0.0")
                Else
                    txtFeedPh.Text = "7.4"
                End If
            Else
                txtFeedPh.Text = "7.4"
            End If
            Exit Sub
        End If
        If cState.nCurrentCase > 0 And cState.nCurrentCase <= oProject.GetMaxCaseNum() And oProject(CStr(cState.nCurrentCase)).EnterIons Then 'create a new solution
            If cState.nCurrentFeed > 0 And cState.nCurrentFeed <= oProject(CStr(cState.nCurrentCase)).WaterFeeds.Count Then 'Create a new solution for the changed pH
                Dim dOldPH As Double = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).pH
                ' The feed pH is stored for the mixture calculation, then put back so that
                ' ReDisplayDataonNewpH sees the old value as its original value.
                oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).pH = dblPH
                oProject(CStr(cState.nCurrentCase)).CalWaterMixture("ChangeFeedPH")
                ' The scaling check is run while the mixture reflects the new pH.
                mblnEnableScaling = ChkScaling() 'change to error collection
                oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).pH = dOldPH
                ' On success the grid, mixture, system pH label, adjusted-feed pH and scaling pH
                ' box are refreshed in that order, because each one reads the mixture computed
                ' just before it.
                If ReDisplayDataonNewpH(oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed), dblPH, "frmMain:UpdateFeedPH") Then 'feed solution tds change
                    LoadCalIonConc2Grid(oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed), "frmMain:ChangeFeedPH")
                    oProject(CStr(cState.nCurrentCase)).CalWaterMixture("ChangeFeedPH")
                    lblSystemPh.Text = oProject(CStr(cState.nCurrentCase)).WaterFed.pH.ToString("0.00")
                    oProject(CStr(cState.nCurrentCase)).Fed_Adjusted.pH = oProject(CStr(cState.nCurrentCase)).WaterFed.pH
                    txtScalePh.Text = getFormatedNum(oProject(CStr(cState.nCurrentCase)).Fed_Adjusted.pH)
                    dFeedTDS = LoadTotalIons()
                Else
                    ' If the recalculation was refused, the box shows whatever pH the feed now
                    ' holds.
                    txtFeedPh.Text = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).pH.ToString("0.0")
                End If
            End If
        ElseIf oProject(CStr(cState.nCurrentCase)).EnterIons = False Then
            ' In TDS mode the feed and the mixed fed water take the same pH directly, with no ion
            ' recalculation.
            oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).pH = dblPH
            oProject(CStr(cState.nCurrentCase)).WaterFed.pH = dblPH
        End If
        ' Both displays are refreshed from the model, so the boxes show the stored values rather
        ' than the raw text.
        lblSystemPh.Text = oProject(CStr(cState.nCurrentCase)).WaterFed.pH.ToString("0.00")
        txtFeedPh.Text = oProject(CStr(cState.nCurrentCase)).WaterFeeds(cState.nCurrentFeed).pH.ToString("0.0")
        Exit Sub

ErrHandler:
        RosaMain.EH.LogError(Err(), "frmMain:UpdateFeedPH")
    End Sub

    ''' <summary>
    ''' Sets the new pH on the solution and recalculates it; returns True only when that succeeds,
    ''' and then rebalances the ions and refreshes the grid, the sums and the total feed TDS.
    ''' </summary>
    Private Function ReDisplayDataonNewpH(ByRef o As cWater, ByVal newPH As Double, ByVal sFrom As String) As Boolean
        On Error GoTo ErrHandler
        Dim dOrgph As Double
        Dim bPpt As Boolean 'IonConcs Criteria check against Feed concentrations
        ' The result stays False when no solution is given or an error happens before the
        ' recalculation finishes.
        ReDisplayDataonNewpH = False

        If Not o Is Nothing Then
            dOrgph = o.pH
            o.pH = newPH
            ReDisplayDataonNewpH = ReCalcSolutionOnpH(o, bPpt)
            If ReDisplayDataonNewpH = True Then 'update IonConcs, Total TDS, and Total Charges
                ' Ionic concentrations are balanced with the form's chosen balancing cation and
                ' anion before they are shown.
                o.CalBalancedConc(cWater.CalBase.IonicConc, mstrBalCatIon, mstrBalAnion)
                gblnDataChanged = True 'not required
                LoadCalIonConc2Grid(o, "ReDisplayDataonNewpH")
                DisplayConcSum()
                ' The TDS box shows the sum over all feeds, not only the one edited.
                ShowFeedTDS("ReDisplayDataonNewpH", FeedsTDSSum())
            Else
                ' When bPpt is True the new pH is kept on the solution even though the result is
                ' False.
                If bPpt = False Then o.pH = dOrgph 'restore the original value to change fraction back to the original value
            End If
        End If

        Exit Function

ErrHandler:
        RosaMain.EH.LogError(Err(), "frmMain:ReDisplayDataonNewpH")
    End Function

#End Region 'Events-LostFocus
#Region "Menu Routines"

    ''' <summary>
    ''' Asks for a file name, copies the project info, analyst fields and current culture name into
    ''' the project, and saves it; the folder and project name are taken from the chosen path.
    ''' </summary>
    Private Sub mnuSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSaveAs.Click
        Dim SaveFileDialog1 As New System.Windows.Forms.SaveFileDialog()
        Dim sFile As String
        Dim nLen As Short, nIdx As Short
        Dim myProject As clsSaveProject
        Dim bGoodSave As Boolean

        On Error GoTo ErrHandler
        PrintLine(RosaMain.LogFile, "frmMain:mnuSaveAs_Click" & " oProject.Proj_Name=" & oProject.Proj_Name)

        SaveFileDialog1.FileName = oProject.Proj_Name

        oProject.Proj_Info = txtProjectInfo.Text
        oProject.Analyzer.PersonName = txtName.Text
        oProject.Analyzer.Company = txtCompany.Text
        oProject.Language.RName = System.Globalization.CultureInfo.CurrentCulture.Name

        SaveFileDialog1.DefaultExt = "rosa"
        SaveFileDialog1.Filter = "Rosa files (*.rosa)|*.rosa"

        If cState.bSaveInputFilesInDefaultFolder = True Then
            SaveFileDialog1.InitialDirectory = cState.sDefaultFolder
        Else
            SaveFileDialog1.RestoreDirectory = True
        End If

        'Check to see if a file has been opened by clicking on an icon in Windows Explorer. If so, save the new file into that folder
        If cState.sFileOpenedByIcon <> "" Then
            SaveFileDialog1.RestoreDirectory = False
            SaveFileDialog1.InitialDirectory = cState.sFileOpenedByIcon
        End If

        If SaveFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Splits the path at the last separator and the name at the last dot, so
            ' "C:\Proj\Plant.rosa" gives the folder "C:\Proj" and the project name "Plant".
            nLen = CType(SaveFileDialog1.FileName.Length, Short)
            nIdx = CType(SaveFileDialog1.FileName.LastIndexOf(IO.Path.DirectorySeparatorChar), Short)
            sFile = SaveFileDialog1.FileName.Substring(0, nIdx) 'get only the path
            cState.sCurrentTargetFolder = sFile
            nIdx = CType(nIdx + 1, Short)
            oProject.Proj_Name = SaveFileDialog1.FileName.Substring(nIdx, CType(nLen - nIdx, Short))
            nIdx = CType(oProject.Proj_Name.LastIndexOf("."), Short)
            oProject.Proj_Name = oProject.Proj_Name.Substring(0, nIdx)
            myProject = New clsSaveProject
            bGoodSave = myProject.SaveProject(oProject, CStr(SaveFileDialog1.FileName))

            ' A save counts as good only if SaveProject returns True and the error handler has no
            ' logged messages.
            If bGoodSave = True And RosaMain.EH.colMsg.Count = 0 Then
                System.Windows.Forms.MessageBox.Show(oProject.Proj_Name & " has been saved.", "Rosa File Manager", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                cState.bHasChanged = False
                cState.sCurrentFileName = SaveFileDialog1.FileName
                oProject.bHasBeenSaved = True
            Else
                System.Windows.Forms.MessageBox.Show("A problem occurred saving your project. Refer to Rosa.log file for details.", "Rosa File Manager", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
            End If
        End If
        ' Cleared whether or not the dialog was confirmed, so the icon folder is used for one Save
        ' As only.
        cState.sFileOpenedByIcon = "" 'reset cState.sFileOpenedByIcon flag

        Exit Sub
ErrHandler:
        RosaMain.EH.LogError(Err(), "frmMain:mnuSaveAs_Click")
        MessageBox.Show(Err.Description, "File Manager", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Writes over the current file; a project that has never been saved goes through Save As
    ''' instead, so that a file name is picked first.
    ''' </summary>
    Private Sub mnuSaveFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSave.Click
        Dim myProject As New clsSaveProject
        Dim bSuccess As Boolean

        On Error GoTo ErrHandler
        PrintLine(RosaMain.LogFile, "mnuSaveFile_Click" & " File: [" & cState.sCurrentFileName & "]")

        If oProject.bHasBeenSaved = False Then 'if this it the first time, call the save as method
            mnuSaveAs_Click("", New System.EventArgs)
            Exit Sub
        End If
        bSuccess = myProject.SaveProject(oProject, cState.sCurrentFileName)
        If bSuccess = True And RosaMain.EH.colMsg.Count = 0 Then
            ' A confirmation is shown only for the en-US and zh-CN cultures, where the Chinese
            ' text comes through rm by key; other cultures get no message, but the saved state is
            ' still updated.
            If CultureInfo.CurrentCulture.Name = "en-US" Then
                Dim caption As String = "Rosa File Manager"
                Dim msg As String = oProject.Proj_Name & " has been saved."
                System.Windows.Forms.MessageBox.Show(msg, caption, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
            End If

            If CultureInfo.CurrentCulture.Name = "zh-CN" Then
                Dim caption As String = rm.GetString("ROSAProjectMgr")
                Dim msg As String = oProject.Proj_Name
                msg = msg & " " & rm.GetString("HasBeenSaved")
                System.Windows.Forms.MessageBox.Show(msg, caption, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
            End If
            cState.bHasChanged = False 'the original status of the file
            oProject.bHasBeenSaved = True
        Else
            System.Windows.Forms.MessageBox.Show("A problem occurred saving " & cState.sCurrentFileName & "." & Chr(13) & Chr(10) & "Refer to Rosa.log file for details.", "Rosa File Manager", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
        End If
        Exit Sub
ErrHandler:
        RosaMain.EH.LogError(Err(), "frmMain:mnuSaveFile_Click")
        MessageBox.Show(Err.Description, "File Manager", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Clears the form and model, loads the chosen .rosa file with progress shown, and on success
    ''' rebuilds the interface and records the file so that Save writes back to it.
    ''' </summary>
    Private Sub mnuOpenFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOpen.Click
        Dim OpenFileDialog1 As New System.Windows.Forms.OpenFileDialog
        Dim sFile As String
        Dim nIdx As Short
        Dim myProject As clsGetProject

        On Error GoTo ErrHandler
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        OpenFileDialog1.Filter = "Rosa files (*.rosa)|*.rosa"

        If cState.bOpenInputFilesInDefaultFolder = True Then
            OpenFileDialog1.InitialDirectory = cState.sDefaultFolder
        Else
            OpenFileDialog1.RestoreDirectory = True
        End If

        If OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            PrintLine(RosaMain.LogFile, "mnuOpenFile_Click: " & OpenFileDialog1.FileName)

            ' Both resets run before loading, so no values from the old project remain if the load
            ' fails.
            Reset()
            ResetUI()

            sFile = OpenFileDialog1.FileName
            nIdx = CType(sFile.LastIndexOf(IO.Path.DirectorySeparatorChar), Short)
            sFile = sFile.Substring(0, nIdx)
            cState.sCurrentTargetFolder = sFile

            myProject = New clsGetProject

            ' GetProject returns Nothing on failure, and the model is then reset again instead of
            ' keeping a partial project.
            oProject = myProject.GetProject(CStr(OpenFileDialog1.FileName), ProgressBar1)
            ProgressBar1.Value = 0

            If Not oProject Is Nothing Then
                StatusBarPanel3.Text = "Opened project '" & oProject.Proj_Name & "'"
                UpdateUIOpenedProject()

                cState.sCurrentFileName = OpenFileDialog1.FileName
                ' Marking it saved makes Save write straight to the opened file without asking for
                ' a name.
                oProject.bHasBeenSaved = True 'indicate the saved file exist
            Else
                Reset()
            End If
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
ErrHandler:
        RosaMain.EH.LogError(Err(), "frmMain:mnuOpenFile_Click")
    End Sub

#End Region 'Menu Routines
End Class
