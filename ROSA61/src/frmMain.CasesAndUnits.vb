' Event handlers on the main form that add and delete design cases in oProject and keep the case
' selectors (cboCase, the nine rbCase radio buttons and the CaseBar scroll bar) in step with the
' number of cases. They also write checkbox and combo choices into the current case.
' cState.nCurrentCase is the shared pointer that every handler reads or moves before indexing
' oProject, so it must name an existing case. Adding a case either copies the current case or
' rebuilds a case from defaults and seeds it from the case before it. Deleting a case always
' leaves the last case current.
#Region "Imports"
Imports System
Imports VB = Microsoft.VisualBasic
Imports System.DBNull
Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Resources
Imports System.Globalization
#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Member Variables "

#End Region

#Region "Designer"
#End Region

    ''' <summary>
    ''' Adds a case after asking whether to carry over the water data, then updates the combo,
    ''' scroll bar and radio buttons for the new case count. Errors jump to ErrHandler, and steps
    ''' already done before the error stay done.
    ''' </summary>
    Private Sub btnAddCase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddCase.Click
        On Error GoTo ErrHandler
        Dim bCases As Boolean
        Dim nCase As Integer
        Dim sMessage, sWindowTitle As String
        Dim oLRef As cROSAProjItem
        Dim fRes As DialogResult
        Static tip As ToolTip
        Dim lWaterType As Short

        ' The water type is read while cState.nCurrentCase still points at the old case, so the
        ' Yes branch can give it to the new case after moving the pointer.
        lWaterType = oProject(cState.nCurrentCase).WaterFed.WaterType_ID

        ' Only the exact culture names en-US and zh-CN pick the prompt text, and the zh-CN texts
        ' come from the resource manager rm.
        If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
            sMessage = "Carry over all water data?"
            sWindowTitle = "Use Same Water Feeding Data"
        End If

        If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
            sMessage = rm.GetString("CarryOverWater")
            sWindowTitle = rm.GetString("FeedData")
        End If

        fRes = MessageBox.Show(sMessage, sWindowTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)

        ' The box offers only Yes and No, so No is the only answer that reaches Case Else.
        Select Case fRes
            Case DialogResult.Yes
                ' The new case number is one past the highest, so with cases 1 to 3 the new case
                ' is 4; that number is also the key passed to Add.
                nCase = Me.oProject.GetMaxCaseNum + 1
                oLRef = New cROSAProjItem
                ' CpCaseData fills oLRef from the current case, and the next two lines overwrite
                ' its owner and number so the copy belongs to this project under the new number.
                RosaMain.CpCaseData(Me.oProject(CStr(cState.nCurrentCase)), oLRef)
                oLRef.Parent_ID = Me.oProject.ID
                oLRef.ItemNum = nCase
                ' If Add fails, the handler leaves before cState or any control has changed.
                If Not Me.oProject.Add(oLRef, oLRef.ItemNum) Then Exit Sub

                'Now carry over the  WaterData
                cState.nCurrentCase = CShort(oProject.Item(oProject.GetMaxCaseNum()).ItemNum)
                ' This runs after the pointer has moved, so Scaling works on the new case; the
                ' saved water type is then written to all three places the case keeps it:
                ' WaterFed, the first WaterFeeds entry and the first pass feed stream.
                Call Scaling(False, "btnAddCase_Click") 'Recalc current case
                oProject(cState.nCurrentCase).WaterFed.WaterType_ID = lWaterType
                oProject(cState.nCurrentCase).WaterFeeds(1).WaterType_ID = lWaterType
                oProject(cState.nCurrentCase).RO_System.Passes(1).feed_stream.WaterType_ID = lWaterType
                Call UpdateWaterTypeList() 'update water database

            Case Else

                ' Carry-over was declined, so global state is reinitialised and the project
                ' variables are assigned again before the new case is set up.
                PrintLine(RosaMain.LogFile, " User chose to not carry over water data.")
                Call GlobalInit()
                bCases = RosaMain.AssignVariables2Object(oProject, False, False)
                ' That call also sets the project's name and analyzer from Rosa.bin; the screen's
                ' are kept.
                oProject.Proj_Name = txtProjectName.Text
                oProject.Analyzer.PersonName = txtName.Text
                oProject.Analyzer.Company = txtCompany.Text

                ' The case worked on from here is whichever item has the highest number after the
                ' call above.
                cState.nCurrentCase = CShort(Me.oProject.Item(Me.oProject.GetMaxCaseNum()).ItemNum)
                'TDS should suffice to represent TDS. 
                LoadIonsFromTDS(Me.oProject(cState.nCurrentCase).WaterFed.TDS.Value)

                'Feed data only, no design data
                Call LoadCalIonConc2Grid(Me.oProject(cState.nCurrentCase).WaterFed, "Addcase")
                ' The case flag and the checkbox are both cleared, so the screen matches a case
                ' whose ions came from TDS only.
                Me.oProject(cState.nCurrentCase).EnterIons = False
                chkEnterSolutes.Checked = False

                Call DisplayFeedingData(False, "btnAddCase")

                ' Only a case with a predecessor is seeded. Blend permeate settings and the RO
                ' system are copied from the case before it, so a new case 3 takes them from case
                ' 2.
                If cState.nCurrentCase > 1 Then
                    'If we're beyond case 1, take blend permeate over from the previous case
                    'since it defaults to yes in the HSDM for now.
                    Me.oProject(cState.nCurrentCase).RO_System.bBlendPermeate = Me.oProject(cState.nCurrentCase - 1).RO_System.bBlendPermeate
                    Me.oProject(cState.nCurrentCase).RO_System.BlendPermeateFlow.Unit = Me.oProject(cState.nCurrentCase - 1).RO_System.BlendPermeateFlow.Unit
                    Me.oProject(cState.nCurrentCase).RO_System.BlendPermeateFlow.Unit_Index = Me.oProject(cState.nCurrentCase - 1).RO_System.BlendPermeateFlow.Unit_Index
                    Me.oProject(cState.nCurrentCase).RO_System.BlendPermeateFlow.Value = Me.oProject(cState.nCurrentCase - 1).RO_System.BlendPermeateFlow.Value
                    RosaMain.CpRosaSys(oProject(cState.nCurrentCase - 1).RO_System, oProject(cState.nCurrentCase).RO_System, False)

                    'If the last case has values, initialize with those.
                    Me.oProject(cState.nCurrentCase).WaterFed.Flow.Unit_Index = Me.oProject(cState.nCurrentCase - 1).RO_System.feed_stream.Flow.Unit_Index
                    Me.oProject(cState.nCurrentCase).WaterFed.Flow.Unit = Me.oProject(cState.nCurrentCase - 1).RO_System.feed_stream.Flow.Unit
                    Me.oProject(cState.nCurrentCase).WaterFed.Flow.Value = Me.oProject(cState.nCurrentCase - 1).RO_System.feed_stream.Flow.Value
                    ' The WaterFeeds(1) flow is read from this case's own system feed stream,
                    ' which is whatever CpRosaSys left there, so these lines must stay after that
                    ' call.
                    Me.oProject(cState.nCurrentCase).WaterFeeds(1).Flow.Unit_Index = Me.oProject(cState.nCurrentCase).RO_System.feed_stream.Flow.Unit_Index
                    Me.oProject(cState.nCurrentCase).WaterFeeds(1).Flow.Unit = Me.oProject(cState.nCurrentCase).RO_System.feed_stream.Flow.Unit
                    Me.oProject(cState.nCurrentCase).WaterFeeds(1).Flow.Value = Me.oProject(cState.nCurrentCase).RO_System.feed_stream.Flow.Value
                    Me.oProject(cState.nCurrentCase).WaterFeeds(1).Temperature.Unit_Index = Me.oProject(cState.nCurrentCase - 1).WaterFeeds(1).Temperature.Unit_Index
                    Me.oProject(cState.nCurrentCase).WaterFeeds(1).Temperature.Unit = Me.oProject(cState.nCurrentCase - 1).WaterFeeds(1).Temperature.Unit
                    Me.oProject(cState.nCurrentCase).WaterFeeds(1).Temperature.Value = Me.oProject(cState.nCurrentCase - 1).WaterFeeds(1).Temperature.Value
                    ' Items 1 and 2 of the previous case's balance chemical list are appended, so
                    ' that case must hold at least two.
                    Me.oProject(cState.nCurrentCase).Balance_Chem.Descs.Add(Me.oProject(cState.nCurrentCase - 1).Balance_Chem.Descs.Item(1))
                    Me.oProject(cState.nCurrentCase).Balance_Chem.Descs.Add(Me.oProject(cState.nCurrentCase - 1).Balance_Chem.Descs.Item(2))

                    ' The pressure unit labels are refreshed from the project-wide unit string.
                    Me.lblConfigFeedPressUnit.Text = Me.oProject.sPressUnit
                    Me.lblBackPressUnit.Text = Me.oProject.sPressUnit

                End If

        End Select

        ' Both branches reach this point. SelectedIndex is the case number minus one, which
        ' assumes the combo holds cases 1 to n in order, so case 4 sits at index 3.
        cboCase.Items.Add(cState.nCurrentCase)
        gblnDataChanged = True
        cboCase.SelectedIndex = cState.nCurrentCase - 1

        Me.CaseBar.Visible = True
        ' The scroll bar's range ends at the highest case number, and its position is set to the
        ' new case.
        Me.CaseBar.Maximum = Me.oProject.GetMaxCaseNum()
        Me.CaseBar.Value = cState.nCurrentCase
        Me.lblCase2.Visible = True
        ' One ToolTip is created on the first add and reused after that.
        If tip Is Nothing Then tip = New ToolTip
        tip.SetToolTip(Me.CaseBar, "Use this control for case selection when you have more than nine cases.")
        ' A value of 2 shows buttons 1 and 2; values 3 to 9 show only their own button and assume
        ' the lower ones are already visible. For 10 or more, every button is unchecked.
        Select Case cState.nCurrentCase
            Case Is = 2
                Me.rbCase1.Visible = True
                Me.rbCase2.Visible = True
                Me.rbCase2.Checked = True
            Case Is = 3
                Me.rbCase3.Visible = True
                Me.rbCase3.Checked = True
            Case Is = 4
                Me.rbCase4.Visible = True
                Me.rbCase4.Checked = True
            Case Is = 5
                Me.rbCase5.Visible = True
                Me.rbCase5.Checked = True
            Case Is = 6
                Me.rbCase6.Visible = True
                Me.rbCase6.Checked = True
            Case Is = 7
                Me.rbCase7.Visible = True
                Me.rbCase7.Checked = True
            Case Is = 8
                Me.rbCase8.Visible = True
                Me.rbCase8.Checked = True
            Case Is = 9
                Me.rbCase9.Visible = True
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

        ' Deleting becomes possible once a second case exists.
        If Me.oProject.GetMaxCaseNum() > 1 Then
            Me.btnDeleteCase.Enabled = True
        End If

        ' Beyond nine cases the buttons are hidden and CaseBar is stretched over the tab control,
        ' inset by one label height at the top and the bottom. For example, a tab Top of 20, a
        ' height of 300 and a label height of 16 give a Top of 36 and a height of 268.
        If oProject.GetMaxCaseNum() > 9 Then
            Me.rbCase1.Visible = False
            Me.rbCase2.Visible = False
            Me.rbCase3.Visible = False
            Me.rbCase4.Visible = False
            Me.rbCase5.Visible = False
            Me.rbCase6.Visible = False
            Me.rbCase7.Visible = False
            Me.rbCase8.Visible = False
            Me.rbCase9.Visible = False
            Me.CaseBar.Top = Me.TabControl1.Top + Me.lblCase2.Height
            Me.CaseBar.Height = Me.TabControl1.Height - (Me.lblCase2.Height * 2)
        End If


        Exit Sub
' The error is logged through RosaMain.EH with this method's name, and the handler then ends
' without rethrowing.
ErrHandler:
        RosaMain.EH.LogError(Err(), "frmMain:btnAddCase_Click")

    End Sub


    ''' <summary>
    ''' Deletes the case chosen in cboCase after confirmation, rebuilds the combo from the remaining
    ''' count, makes the last case current and shows it, then resets the radio buttons and the
    ''' scroll bar.
    ''' </summary>
    Private Sub btnDeleteCase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteCase.Click
        On Error GoTo ErrHandler
        Dim fRes As DialogResult
        Dim nCaseToDelete As Short
        Dim nCase As Short
        Dim sMessage, sWindowTitle As String
        Dim nCaseChecked As Short

        ' The case to delete is taken from the combo's selected item, not from
        ' cState.nCurrentCase.
        nCaseToDelete = CShort(cboCase.SelectedItem())

        If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
            sMessage = "Are you sure you want to delete Case #" & nCaseToDelete & "?"
            sWindowTitle = "Delete Case"
        End If

        If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
            sMessage = rm.GetString("DeleteCase") & " #" & nCaseToDelete & "?"
            sWindowTitle = rm.GetString("DeleteCase")
        End If

        fRes = MessageBox.Show(sMessage, sWindowTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)

        ' Only No cancels, and Yes goes on to the delete.
        Select Case fRes
            Case DialogResult.No
                Exit Sub
        End Select

        'If someone wants to delete the case for each tab that
        'is selected.  At this point we only delete the one displayed
        Me.oProject.RemoveCase(nCaseToDelete)

        'Populate combo with all cases
        Me.cboCase.Items.Clear()
        ' nCaseToDelete is reused here to hold the new highest case number, and the combo is
        ' refilled with 1 through that number.
        nCaseToDelete = CShort(Me.oProject.GetMaxCaseNum())
        cState.nCurrentCase = nCaseToDelete
        For nCase = 1 To nCaseToDelete
            Me.cboCase.Items.Add(nCase)
        Next
        'Set the selected combo value to the last case
        Me.cboCase.SelectedIndex = cState.nCurrentCase - 1
        'Show the case that has now been set to the last case
        Call DisplayProjCaseData(Me.oProject(cState.nCurrentCase), "btnDeleteCase_Click", 1)
        Me.CaseBar.Maximum = nCaseToDelete
        ' Below ten cases, CaseBar gets a fixed position and size, and buttons 1 to n are shown; a
        ' single case matches no branch.
        If nCaseToDelete < 10 Then
            Me.CaseBar.Visible = True
            Me.CaseBar.Top = 48
            Me.CaseBar.Height = 208
            Me.CaseBar.Width = 45
            Select Case nCaseToDelete
                Case Is = 2
                    Me.rbCase1.Visible = True
                    Me.rbCase2.Visible = True
                Case Is = 3
                    Me.rbCase1.Visible = True
                    Me.rbCase2.Visible = True
                    Me.rbCase3.Visible = True
                Case Is = 4
                    Me.rbCase1.Visible = True
                    Me.rbCase2.Visible = True
                    Me.rbCase3.Visible = True
                    Me.rbCase4.Visible = True
                Case Is = 5
                    Me.rbCase1.Visible = True
                    Me.rbCase2.Visible = True
                    Me.rbCase3.Visible = True
                    Me.rbCase4.Visible = True
                    Me.rbCase5.Visible = True
                Case Is = 6
                    Me.rbCase1.Visible = True
                    Me.rbCase2.Visible = True
                    Me.rbCase3.Visible = True
                    Me.rbCase4.Visible = True
                    Me.rbCase5.Visible = True
                    Me.rbCase6.Visible = True
                Case Is = 7
                    Me.rbCase1.Visible = True
                    Me.rbCase2.Visible = True
                    Me.rbCase3.Visible = True
                    Me.rbCase4.Visible = True
                    Me.rbCase5.Visible = True
                    Me.rbCase6.Visible = True
                    Me.rbCase7.Visible = True
                Case Is = 8
                    Me.rbCase1.Visible = True
                    Me.rbCase2.Visible = True
                    Me.rbCase3.Visible = True
                    Me.rbCase4.Visible = True
                    Me.rbCase5.Visible = True
                    Me.rbCase6.Visible = True
                    Me.rbCase7.Visible = True
                    Me.rbCase8.Visible = True
                Case Is = 9
                    Me.rbCase1.Visible = True
                    Me.rbCase2.Visible = True
                    Me.rbCase3.Visible = True
                    Me.rbCase4.Visible = True
                    Me.rbCase5.Visible = True
                    Me.rbCase6.Visible = True
                    Me.rbCase7.Visible = True
                    Me.rbCase8.Visible = True
                    Me.rbCase9.Visible = True
            End Select
        End If

        ' The current case is now the last one, so current plus one is the button of the case that
        ' no longer exists. For example, going from 5 cases to 4 hides rbCase5 and checks rbCase4;
        ' for 10 or more cases no branch matches.
        nCaseChecked = cState.nCurrentCase + 1

        Select Case nCaseChecked
            Case Is = 2
                Me.rbCase2.Visible = False
                Me.rbCase2.Checked = False
                Me.rbCase1.Checked = True
            Case Is = 3
                Me.rbCase3.Visible = False
                Me.rbCase3.Checked = False
                Me.rbCase2.Checked = True
            Case Is = 4
                Me.rbCase4.Visible = False
                Me.rbCase4.Checked = False
                Me.rbCase3.Checked = True
            Case Is = 5
                Me.rbCase5.Visible = False
                Me.rbCase5.Checked = False
                Me.rbCase4.Checked = True
            Case Is = 6
                Me.rbCase6.Visible = False
                Me.rbCase6.Checked = False
                Me.rbCase5.Checked = True
            Case Is = 7
                Me.rbCase7.Visible = False
                Me.rbCase7.Checked = False
                Me.rbCase6.Checked = True
            Case Is = 8
                Me.rbCase8.Visible = False
                Me.rbCase8.Checked = False
                Me.rbCase7.Checked = True
            Case Is = 9
                Me.rbCase9.Visible = False
                Me.rbCase9.Checked = False
                Me.rbCase8.Checked = True
        End Select

        ' With one case left, deleting is disabled and all case selectors are hidden.
        If cState.nCurrentCase = 1 Then
            Me.btnDeleteCase.Enabled = False
            Me.CaseBar.Visible = False
            Me.lblCase2.Visible = False
            Me.rbCase1.Visible = False
        End If


        Exit Sub
ErrHandler:
        RosaMain.EH.LogError(Err(), "frmMain:btnDeleteCase_Click")

    End Sub


    ''' <summary>
    ''' The bFormLoaded guard stops checkbox changes made during form load from being written into
    ''' the case.
    ''' </summary>
    Private Sub chkDpCalc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDpCalc.CheckedChanged
        If Not bFormLoaded Then Exit Sub

        oProject(cState.nCurrentCase).RO_System.EnablePWTdP = Me.chkDpCalc.Checked
    End Sub


    ''' <summary>
    ''' Stores the checkbox as 1 or 0 on the current case, then rebuilds the water type list so it
    ''' reflects the new setting.
    ''' </summary>
    Private Sub chkSmallComm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSmallComm.CheckedChanged
        If chkSmallComm.Checked Then
            oProject(cState.nCurrentCase).SmallCommercial = 1
        Else
            oProject(cState.nCurrentCase).SmallCommercial = 0
        End If

        'Update the Water data list here in case they changed the
        'small commercial water type after way caught in SaveWaterTypes method
        Call FillWaterTypesXML()

    End Sub

    ''' <summary>
    ''' The selected combo text is stored as the current case's balance chemical name, but only once
    ''' the form has loaded.
    ''' </summary>
    Private Sub cboBalChem_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBalChem.SelectedIndexChanged
        If Not bFormLoaded Then Exit Sub

        Dim sChem As String     'Selected chemical name

        sChem = CStr(cboBalChem.SelectedItem)
        oProject(cState.nCurrentCase).Balance_Chem.RName = sChem
    End Sub
    ''' <summary>
    ''' Only the first character of the selected unit text decides: "C" selects index 1 (°C), and
    ''' anything else selects index 2 (°F) for the labels, cState, the project and the current
    ''' case's feed temperatures.
    ''' </summary>
    Private Sub cboTempUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTempUnit.SelectedIndexChanged
        If Not bFormLoaded Then Exit Sub
        Dim sTempUnit As String
        Dim nSaveTemperatureUnit As Short

        sTempUnit = CStr(cboTempUnit.SelectedItem)

        PrintLine(RosaMain.LogFile, "cboTempUnit_SelectedIndexChanged: " & sTempUnit & " *oProject.Temperature_Unit=" & CStr(oProject.Temperature_Unit))

        ' The previous unit is kept so the conversions below run only when the unit really
        ' changes.
        nSaveTemperatureUnit = oProject.Temperature_Unit

        Select Case sTempUnit(0)
            Case "C"
                lblFeedTempUnit.Text = "°C"
                lblOpTempUnit.Text = "°C"
                lblScalingTempUnit.Text = "°C"
                lblSysTempUnit.Text = "°C"

                cState.sTemperatureUnit = "°C"
                oProject.Temperature_Unit = 1
                oProject(cState.nCurrentCase).WaterFed.Temperature.Unit_Index = 1
                oProject(cState.nCurrentCase).Fed_Adjusted.Temperature.Unit_Index = 1
                cState.nTemperatureUnitIndex = 1

            Case Else
                lblFeedTempUnit.Text = "°F"
                lblOpTempUnit.Text = "°F"
                lblScalingTempUnit.Text = "°F"
                lblSysTempUnit.Text = "°F"

                cState.sTemperatureUnit = "°F"
                oProject.Temperature_Unit = 2
                oProject(cState.nCurrentCase).WaterFed.Temperature.Unit_Index = 2
                oProject(cState.nCurrentCase).Fed_Adjusted.Temperature.Unit_Index = 2
                cState.nTemperatureUnitIndex = 2
        End Select


        ' Reselecting the same unit skips RecalcTemp and leaves cState.dTemperature as it is.
        If oProject.Temperature_Unit <> nSaveTemperatureUnit Then
            RecalcTemp(oProject.Temperature_Unit, nSaveTemperatureUnit)
        End If

        ' cState.dTemperature is converted only in the direction of the change: 1 to 2 uses CtoF
        ' and 2 to 1 uses FtoC.
        If nSaveTemperatureUnit = 1 And cState.nTemperatureUnitIndex = 2 Then
            cState.dTemperature = cState.CtoF(cState.dTemperature)
        End If

        If nSaveTemperatureUnit = 2 And cState.nTemperatureUnitIndex = 1 Then
            cState.dTemperature = cState.FtoC(cState.dTemperature)
        End If

    End Sub


End Class
