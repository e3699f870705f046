' Loads an RO project file named on the command line and fills the main form with its data, then
' lets the user switch between the project's cases. OpenByIcon parses the path, clears the form's
' state, loads the project into oProject, and then calls UpdateUIOpenedProject. That method
' converts every case to the project's units and fills the case combo. Its last step sets cboCase
' to the first entry, so cboCase_SelectedIndexChanged and DisplayProjCaseData draw case 1. The
' shared flags bFormLoaded, bFileOpening and bCaseChanging, and the cState fields, carry the
' current case, pass, stage and units between these handlers.
Option Strict Off

Imports System.IO
Imports RosaCalcEngine.EngineInterface
Imports prinelor.DOMAIN
Imports prinelor.SERVICES
Imports System.Resources
Imports System.Globalization


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Returns True only when a project was loaded and shown. On an empty result or any run-time
    ''' error it returns False, because the error handler falls through with the Boolean left at its
    ''' default.
    ''' </summary>
    Private Function OpenByIcon(ByVal sInPath As String) As Boolean
        On Error GoTo MyError

        '4.0.0.1(4) - Added clsEventHandler calls ---
        PrintLine(RosaMain.LogFile, "frmMain:OpenByIcon")

        ' The command line carries the exe path and then the project path, each quoted or not.
        ' For "C:\R\app.exe" "D:\P\x.rsd", the +5 skips .exe plus its closing quote (or the
        ' space after an unquoted exe path) and the quotes around the project path are trimmed,
        ' leaving D:\P\x.rsd. The ".exe" match is case-sensitive.
        Dim intIdx As Short = sInPath.IndexOf(".exe")
        Dim sFilePath As String = sInPath.Substring(intIdx + 5)
        sFilePath = sFilePath.TrimStart(" "c)
        sFilePath = sFilePath.Trim(""""c)

        PrintLine(RosaMain.LogFile, " Path=" & sFilePath)
        ' The folder is everything before the last separator, so D:\P\x.rsd gives D:\P. A path
        ' with no separator gives -1, Substring raises, and the handler returns False.
        intIdx = sFilePath.LastIndexOf(Path.DirectorySeparatorChar)
        cState.sCurrentTargetFolder = sFilePath.Substring(0, intIdx)
        PrintLine(RosaMain.LogFile, " cState.sCurrentTargetFolder=" & cState.sCurrentTargetFolder)

        cState.sFileOpenedByIcon = cState.sCurrentTargetFolder
        ' Reset and ResetUI run before GetProject, so ResetUI works on the project that was open
        ' before this one.
        Reset()
        ResetUI()

        Dim OGet As New clsGetProject ''3.0>>clsGetProject
        ' The loader reports its progress through ProgressBar1, which is cleared straight
        ' afterwards.
        oProject = OGet.GetProject(sFilePath, ProgressBar1)
        ProgressBar1.Value = 0

        If Not oProject Is Nothing Then
            StatusBarPanel3.Text = "Opened project '" & oProject.Proj_Name & "'"
            ' bFormLoaded must be True before UpdateUIOpenedProject runs. Otherwise
            ' cboCase_SelectedIndexChanged returns at once, and setting cboCase to index 0 at the
            ' end would not display case 1.
            bFormLoaded = True

            UpdateUIOpenedProject()

            'open automatically
            cState.sCurrentFileName = OpenFileDialog1.FileName
            PrintLine(RosaMain.LogFile, "User opened file [" & sFilePath & "] by icon.")
            ' The dialog's file name stored above is overwritten here, so the current file name is
            ' always the path taken from the command line.
            cState.sCurrentFileName = sFilePath
            ' A freshly opened file counts as saved, so it holds no unsaved changes.
            oProject.bHasBeenSaved = True
            Return True
        Else
            StatusBarPanel3.Text = " Error occurred opening project."
            Return False
        End If
        Exit Function
MyError:
        '4.0.0.1 (2) 11/27/07 Added clsEventHandler calls ---
        RosaMain.EH.LogError(Err(), "frmMain:OpenByIcon")
    End Function

    Private Sub ResetUI()
        chkBlendPerm.Checked = False
        ' Blending is switched off both in the check box and in the data of the current case, so
        ' the two stay in step before ChangeBlendFlow disables the blend-flow input.
        oProject(cState.nCurrentCase).RO_System.bBlendPermeate = False
        ChangeBlendFlow(m_Blend.Disable, 0)
    End Sub

    Private Sub UpdateUIOpenedProject()
        '4.0.0.1(4) - 071107 - Added clsEventHandler calls to error handler

        On Error GoTo MyError
        ' bFileOpening stays True for the whole refresh and is cleared on both the normal exit and
        ' the error exit.
        bFileOpening = True
        mblnUseSameElement = bSameElement(oProject(cState.nCurrentCase).RO_System.Passes(1), "UpdateUIOpenedProject")

        ' With index -1 the case handler leaves at its -1 check, so clearing and refilling the
        ' list does not load a case partway through the refresh.
        cboCase.SelectedIndex = -1 'set to invaild index, avoid same file open two times
        cboCase.Items.Clear()
        ' The stored unit indexes are turned into display strings, and the temperature unit is
        ' copied into cState for the other screens.
        oProject.sFlowUnit = cState.FlowUnit(oProject.Flow_Unit_Idx)
        oProject.sPressUnit = cState.PressUnit(oProject.Press_Unit_Idx)
        oProject.sTemperatureUnit = cState.TempUnit(oProject.Temperature_Unit)
        cState.sTemperatureUnit = cState.TempUnit(oProject.Temperature_Unit)
        cState.nTemperatureUnitIndex = oProject.Temperature_Unit

        ' Unit.ID is 1-based and cboUnits is 0-based, so ID 2 selects entry 1.
        If oProject.Unit.ID > 0 Then
            cboUnits.SelectedIndex = oProject.Unit.ID - 1
        Else
            PrintLine(RosaMain.LogFile, _
                      "*Invalid unit index from file. File may be corrupted. Set to gpm as default.")
            oProject.Unit.ID = 1
            ' Selecting 1 and then 0 guarantees a real change of index, so the combo's
            ' SelectedIndexChanged runs even if it already showed entry 0.
            cboUnits.SelectedIndex = 1
            cboUnits.SelectedIndex = 0
        End If

        ' Temperature_Unit is 1-based like Unit.ID, so the combo index is one less.
        cboTempUnit.SelectedIndex = cState.nTemperatureUnitIndex - 1
        ' add all existing cases to the case combobox
        Dim i As Short
        ' Cases are keyed by their number as a string, "1" to GetMaxCaseNum. Every case is
        ' recalculated into the project's flow and pressure units before it is listed. A project
        ' with 3 cases gives the combo entries 1, 2 and 3.
        For i = 1 To oProject.GetMaxCaseNum
            RosaMain.goRosa.ReCalcProjOnConvUnit(oProject(CStr(i)), -1, oProject.Flow_Unit_Idx, oProject.sFlowUnit, _
                                                 cROSAMain.QtyType.flowunit, False)
            '4.0.0.1 (2) 11/13/07, changed pressure unit type enumerator
            RosaMain.goRosa.ReCalcProjOnConvUnit(oProject(CStr(i)), -1, oProject.Press_Unit_Idx, oProject.sPressUnit, _
                                                 cROSAMain.QtyType.PressureUnit, False)
            cboCase.Items.Add(CStr(i))
        Next i

        ' The delete button is only turned on here, never off.
        If oProject.GetMaxCaseNum > 1 Then btnDeleteCase.Enabled = True     'modified 07/23/03
        Me.CalcMixTemp(oProject(CStr(1)))
        UpdateTemperatures("UpdateUIOpenedProject")

        lblFeedFlowUnit.Text = oProject.sFlowUnit
        lblCfgFeedFlowUnit.Text = oProject.sFlowUnit
        lblCfgPermFlowUnit.Text = oProject.sFlowUnit
        lblBlendPermFlowUnit.Text = oProject.sFlowUnit
        lblPass1ConcFlowUnit.Text = oProject.sFlowUnit
        lblPass2ConcFlowUnit.Text = oProject.sFlowUnit
        lblConfigFeedPressUnit.Text = oProject.sPressUnit
        lblBackPressUnit.Text = oProject.sPressUnit
        ' Only case 1 has its feed TDS unit text set from the unit index at load time.
        oProject(CStr(1)).WaterFed.TDS.Unit = getUnitDesc(oProject(CStr(1)).WaterFed.TDS.Unit_Index, goConcUnit)

        'display common project data
        txtProjectName.Text = oProject.Proj_Name
        txtProjectInfo.Text = oProject.Proj_Info
        txtName.Text = oProject.Analyzer.PersonName
        txtCompany.Text = oProject.Analyzer.Company
        chkSmallComm.Checked = If(oProject(CStr(1)).SmallCommercial, True, False)


        'Display solute feeding data.
        DisplayFeedingData(oProject(CStr(1)).EnterIons, "UpdateUIOpenedProject")
        chkEnterSolutes.Checked = oProject(CStr(1)).EnterIons
        mblnEnableScaling = oProject(CStr(1)).EnterIons
        cboFeedNo.Items.Clear()
        ' Case 1 lists one entry per water feed, numbered from 1. cboCase_SelectedIndexChanged
        ' rebuilds the same list for whichever case is chosen.
        For i = 1 To oProject(CStr(1)).WaterFeeds.Count
            cboFeedNo.Items.Add(CStr(i))
        Next i

        'Display Case-1 system data.
        Dim dbpH As Double = oProject(CStr(1)).Fed_Adjusted.pH

        ' The scaling recovery starts from pass 1's recovery and is shown as a percent, so 0.75
        ' displays as 75.
        oProject(CStr(1)).ScalingRecovery = oProject(CStr(1)).RO_System.Passes(1).Recovery
        txtScalingRecovery.Text = CStr(oProject(CStr(1)).ScalingRecovery * 100)
        Scaling(False, "frmMain:UpdateUIOpenedProject")

        Dim strDosingChem As String
        ' cState.nPasses is read here before the case handler sets it from the loaded case.
        If cState.nPasses = 2 Then
            strDosingChem = oProject(CStr(cState.nCurrentCase)).RO_System.Passes(2).SideFeed.Dosing_Chem.RName
        End If

        ' An empty name leaves the dosing-chemical combo as it was.
        If strDosingChem <> "" Then cboDosingChem.SelectedItem = strDosingChem

        TabControl1.SelectedIndex = 0

        Dim strLogo As String
        strLogo = System.Windows.Forms.Application.StartupPath & "\logo.html"
        If File.Exists(strLogo) Then
            AxWebBrowser1.Navigate(strLogo)
        End If

        ' Files with special elements load the special-element list. strDosingChem is then reused
        ' to hold the first element's product name.
        If cState.bSpecialElementsFromFile = True Then
            cState.bSpecialElements = True : LoadSpecialElements()
            strDosingChem = oProject(CStr(1)).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).ProdName
        End If
        ' strDosingChem is reused again as the status-bar text. For cultures other than en-US and
        ' zh-CN it keeps its earlier value, either the dosing chemical or the element product
        ' name.
        Dim maxCaseNo As Short = oProject.GetMaxCaseNum
        If CultureInfo.CurrentCulture.Name = "en-US" Then
            strDosingChem = "Case 1 of " & maxCaseNo
        End If
        If CultureInfo.CurrentCulture.Name = "zh-CN" Then
            strDosingChem = rm.GetString("Case") & " " & cState.nCurrentCase & " / " & maxCaseNo
        End If
        StatusBarPanel4.Text = strDosingChem
        ' With 2 to 9 cases, one radio button per case is shown next to the slider. For example, 4
        ' cases show rbCase1 to rbCase4, and CaseBar runs from 1 to 4.
        If maxCaseNo > 1 Then
            CaseBar.Visible = True
            CaseBar.Value = 1
            CaseBar.Maximum = maxCaseNo
            lblCase2.Visible = True

            Select Case maxCaseNo
                Case 2
                    rbCase1.Visible = True
                    rbCase2.Visible = True
                Case 3
                    rbCase1.Visible = True
                    rbCase2.Visible = True
                    rbCase3.Visible = True
                Case 4
                    rbCase1.Visible = True
                    rbCase2.Visible = True
                    rbCase3.Visible = True
                    rbCase4.Visible = True
                Case 5
                    rbCase1.Visible = True
                    rbCase2.Visible = True
                    rbCase3.Visible = True
                    rbCase4.Visible = True
                    rbCase5.Visible = True
                Case 6
                    rbCase1.Visible = True
                    rbCase2.Visible = True
                    rbCase3.Visible = True
                    rbCase4.Visible = True
                    rbCase5.Visible = True
                    rbCase6.Visible = True
                Case 7
                    rbCase1.Visible = True
                    rbCase2.Visible = True
                    rbCase3.Visible = True
                    rbCase4.Visible = True
                    rbCase5.Visible = True
                    rbCase6.Visible = True
                    rbCase7.Visible = True
                Case 8
                    rbCase1.Visible = True
                    rbCase2.Visible = True
                    rbCase3.Visible = True
                    rbCase4.Visible = True
                    rbCase5.Visible = True
                    rbCase6.Visible = True
                    rbCase7.Visible = True
                    rbCase8.Visible = True
                Case 9
                    rbCase1.Visible = True
                    rbCase2.Visible = True
                    rbCase3.Visible = True
                    rbCase4.Visible = True
                    rbCase5.Visible = True
                    rbCase6.Visible = True
                    rbCase7.Visible = True
                    rbCase8.Visible = True
                    rbCase9.Visible = True
            End Select
        End If
        ' Past nine cases there are no more radio buttons, so all of them are hidden and the
        ' slider is stretched to the tab's height. For example, 12 cases leave CaseBar alone with
        ' a range of 1 to 12.
        If maxCaseNo > 9 Then
            rbCase1.Visible = False
            rbCase2.Visible = False
            rbCase3.Visible = False
            rbCase4.Visible = False
            rbCase5.Visible = False
            rbCase6.Visible = False
            rbCase7.Visible = False
            rbCase8.Visible = False
            rbCase9.Visible = False
            CaseBar.Top = TabControl1.Top + lblCase2.Height
            CaseBar.Height = TabControl1.Height - lblCase2.Height * 2
            CaseBar.Value = 1
        End If
        cboStageInPass.SelectedIndex = 0
        ' Selecting index 0 raises cboCase_SelectedIndexChanged, which loads and shows case 1.
        cboCase.SelectedIndex = 0 'this 'activates' the data
        If cState.bSpecialElements = True Then
            StatusBar1.Panels.Item(0).Text = "[SE]"
        End If
        bFileOpening = False
        Exit Sub
MyError:
        '4.0.0.1 (2) 11/27/07 Added clsEventHandler calls ---
        RosaMain.EH.LogError(Err(), "frmMain:UpdateUIOpenedProject")
        ' The flag is cleared on the error path as well, so a failed open does not leave the form
        ' thinking a file is still loading.
        bFileOpening = False
    End Sub

    ''' <summary>
    ''' Each change of text is written back to the project at once, including the text set when a
    ''' project is opened.
    ''' </summary>
    Private Sub txtProjectInfo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProjectInfo.TextChanged
        oProject.Proj_Info = txtProjectInfo.Text
    End Sub

    ''' <summary>
    ''' Makes the chosen case current. It resets the pass, stage and feed to 1, shows the case's
    ''' system and feed data, and syncs the slider, the radio buttons and the status bar to it.
    ''' </summary>
    Private Sub cboCase_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCase.SelectedIndexChanged

        '4.0.0.1(4) - 071107 - Added clsEventHandler calls to error handler
        If bFormLoaded = False Then Return
        ' Index -1 is set on purpose while the list is rebuilt, and it must not load a case.
        If cboCase.SelectedIndex = -1 Then Exit Sub
        On Error GoTo MyError
        ' bCaseChanging stays True while the controls below are refilled and is cleared on both
        ' exits.
        bCaseChanging = True
        PrintLine(RosaMain.LogFile, "Case #" & cboCase.SelectedItem & " selected.")

        ' The selected item is the case number as a string, such as "3". It is converted to a
        ' number by assignment, because Option Strict is off.
        cState.nCurrentCase = cboCase.SelectedItem
        cState.dTemperature = oProject(CStr(cState.nCurrentCase)).WaterFed.Temperature.Value
        cState.nCurrentPass = 1
        cState.nCurrentStage = 1
        cState.nCurrentFeed = 1
        cState.sCurrentActiveStage = "P1S1"
        cState.bDraw = True
        ' nPasses comes from the chosen case, and the code below handles only 1 or 2 passes.
        cState.nPasses = oProject(CStr(cState.nCurrentCase)).RO_System.Passes.Count

        mblnUseSameElement = bSameElement(oProject(CStr(cState.nCurrentCase)).RO_System.Passes(1), "cboCase")

        'Update radio buttons.
        If cState.nPasses = 1 Then
            rb1Pass.Checked = True
            rbCurrentPass1.Checked = True
            rbCurrentPass2.Enabled = False
        End If
        If cState.nPasses = 2 Then
            rb2Pass.Checked = True
            rbCurrentPass1.Checked = True
            rbCurrentPass2.Enabled = True
        End If

        chkEnterSolutes.Checked = oProject(CStr(cState.nCurrentCase)).EnterIons
        Scaling(False, "cboCase")
        DisplayFeedingData(oProject(CStr(cState.nCurrentCase)).EnterIons, "cboCase")

        Me.PassConfigControls(False, "cboCase_SelectedIndexChanged")
        Me.DisplayProjCaseData(oProject(CStr(cState.nCurrentCase)), "cboCase_SelectedIndexChanged", 1)
        DisplayPassData(oProject(CStr(cState.nCurrentCase)).RO_System.Passes.Item(1), _
                        "frmMain:cboCase_SelectedIndexChanged")
        oProject(CStr(cState.nCurrentCase)).ScalingRecovery = oProject(CStr(cState.nCurrentCase)).RO_System.Passes(1).Recovery
        ' Tab 2 only makes sense when ions were entered, so a case without ions moves the view to
        ' tab 1.
        If TabControl1.SelectedIndex = 2 And oProject(CStr(cState.nCurrentCase)).EnterIons = False Then TabControl1.SelectedIndex = 1

        Dim strMessage As String
        ' For cultures other than en-US and zh-CN, the message stays Nothing and the status panel
        ' is left empty.
        If CultureInfo.CurrentCulture.Name = "en-US" Then
            strMessage = "Case " & cState.nCurrentCase & " of " & oProject.GetMaxCaseNum
        End If
        If CultureInfo.CurrentCulture.Name = "zh-CN" Then
            strMessage = rm.GetString("Case") & " " & cState.nCurrentCase & " / " & oProject.GetMaxCaseNum
        End If
        StatusBarPanel4.Text = strMessage
        ' The slider is only moved when the case number fits its range. This covers the first
        ' load, when CaseBar.Maximum may still be lower.
        If cState.nCurrentCase <= CaseBar.Maximum Then CaseBar.Value = cState.nCurrentCase
        Select Case cState.nCurrentCase
            Case 1
                rbCase1.Checked = True
            Case 2
                rbCase2.Checked = True
            Case 3
                rbCase3.Checked = True
            Case 4
                rbCase4.Checked = True
            Case 5
                rbCase5.Checked = True
            Case 6
                rbCase6.Checked = True
            Case 7
                rbCase7.Checked = True
            Case 8
                rbCase8.Checked = True
            Case 9
                rbCase9.Checked = True
            ' Cases above 9 have no radio button, so all of them are cleared.
            Case Else
                rbCase1.Checked = False
                rbCase2.Checked = False
                rbCase3.Checked = False
                rbCase4.Checked = False
                rbCase5.Checked = False
                rbCase6.Checked = False
                rbCase7.Checked = False
                rbCase8.Checked = False
                rbCase9.Checked = False
        End Select

        Dim i As Short
        cboFeedNo.Items.Clear()
        For i = 1 To oProject(CStr(cState.nCurrentCase)).WaterFeeds.Count
            cboFeedNo.Items.Add(CStr(i))
        Next i
        ' With at least one feed, the first feed is selected.
        If cboFeedNo.Items.Count > 0 Then cboFeedNo.SelectedIndex = 0

        Dim strLogo As String
        strLogo = System.Windows.Forms.Application.StartupPath & "\logo.html"

        If File.Exists(strLogo) Then
            AxWebBrowser1.Navigate(strLogo)
        End If
        bCaseChanging = False
        Exit Sub
MyError:
        '4.0.0.1 (2) 11/27/07 Added clsEventHandler calls ---
        RosaMain.EH.LogError(Err(), "frmMain:cboCase_SelectedIndexChanged")
        bCaseChanging = False
    End Sub

    ''' <summary>
    ''' Copies one case's chemicals, notes, flows, recovery, blending and feed count into the
    ''' controls. It also sets cState's recirculation flags and leaves cState.bDraw True. Nothing
    ''' happens when oP is Nothing.
    ''' </summary>
    Private Sub DisplayProjCaseData(ByVal oP As cROSAProjItem, ByVal sFrom As String, Optional ByVal intFeedIdx As Integer = 1)
        'Displays one projitem's data 
        '4.0.0.1(4) - Added clsEventHandler calls ---

        On Error GoTo MyError
        If Not oP Is Nothing Then
            With oP
                ' FindStringExact returns -1 when the name is not in the list, which leaves the
                ' combo with nothing selected.
                cboBalChem.SelectedIndex = cboBalChem.FindStringExact(.Balance_Chem.RName)
                cboScalingDosingChem.SelectedIndex = cboScalingDosingChem.FindStringExact(.Dosing_Chem.RName)
                txtDesignNotes.Text = .Note
                txtConfigFeedFlow.Text = getFormatedNum(.WaterFed.Flow.Value)
                ' Recovery is stored as a fraction and shown as a percent, so 0.5 shows as 50.
                txtConfigPermFlow.Text = getFormatedNum(.RO_System.permeate_stream.Flow.Value)
                'displaying the correct recovery #
                txtConfigRecovery.Text = getFormatedNum(.RO_System.Recovery * 100)
                UpdateElementsList("DisplayProjCaseData")
                'display scaling and lsi values
                mblnEnableScaling = ChkScaling()
                UpdateTemperatures("DisplayProjCaseData")

                ' The blend-flow box follows the case's blend flag. A flow of zero or less is
                ' shown as sNone rather than as a number.
                txtBlendPermFlow.Enabled = .RO_System.bBlendPermeate
                chkBlendPerm.Checked = .RO_System.bBlendPermeate
                If .RO_System.BlendPermeateFlow.Value > 0 Then
                    txtBlendPermFlow.Text = getFormatedNum(.RO_System.BlendPermeateFlow.Value)
                Else
                    txtBlendPermFlow.Text = sNone
                End If
                lblBlendPermFlowUnit.Text = oProject.sFlowUnit

                chkSmallComm.Checked = If(.SmallCommercial, True, False)

                If .RO_System.Passes.Count > 1 Then
                    chkRecirc1.Enabled = True
                Else
                    chkRecirc1.Enabled = False
                End If
                ' The feed-stream count shows at least 1, even for a case with no feeds.
                If oP.WaterFeeds.Count > 0 Then
                    udFeedStreams.Value = oP.WaterFeeds.Count
                Else
                    udFeedStreams.Value = 1
                End If

                If cState.nPasses = 2 Then
                    cboDosingChem.SelectedIndex = cboDosingChem.FindStringExact(.RO_System.Passes(2).SideFeed.Dosing_Chem.RName)
                End If
                If cboFeedNo.Items.Count > 0 Then
                    cboFeedNo.SelectedIndex = 0
                End If


                ' The two pass-2 flags are set only for two-pass cases. In a one-pass case they
                ' keep whatever value they had before.
                If oP.RO_System.Passes.Count = 2 Then
                    If oP.RO_System.Passes(1).SideStream > 0 Then
                        cState.bP2C_P1F = True
                    Else
                        cState.bP2C_P1F = False
                    End If
                    If oP.RO_System.Passes(2).Stages(1).RecircleStream.Flow.Value > 0 Then
                        cState.bP2C_P2F = True
                    Else
                        cState.bP2C_P2F = False
                    End If
                End If
                ' Pass 1 has recirculation when its first stage has a recirculation flow above
                ' zero. For example, a flow of 0 clears bP1C_P1F.
                If (oP.RO_System.Passes(1).Stages(1).RecircleStream.Flow.Value > 0) Then
                    cState.bP1C_P1F = True
                Else
                    cState.bP1C_P1F = False
                End If
                cState.bDraw = True

            End With
        End If
        Exit Sub
MyError:
        '4.0.0.1 (2) 11/27/07 Added clsEventHandler calls ---
        RosaMain.EH.LogError(Err(), "frmMain:DisplayProjCaseData")
    End Sub


End Class
