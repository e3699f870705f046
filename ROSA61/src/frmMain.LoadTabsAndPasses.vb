' Runs the main form's startup, shutdown, tab switching and pass selection, all sharing the module
' state in cState, the current project oProject and the error collector EH. frmMain_Load sets
' cState to one pass, stage 1, case 1 before starting a new project and filling the combos. It
' sets bFormLoaded near its end, and the tab handler ignores clicks until then. Tab clicks refresh
' the feed, scaling or configuration view from oProject's current case, and the report tab reruns
' the calculations. The pass-count and current-pass buttons update cState first, then
' AddRemovePass or PassChange rebuild the pass and redraw it through DisplayPassData.
Imports Microsoft.VisualBasic.FileSystem

Imports System.Windows.Forms

Imports System.ComponentModel

Imports System.Drawing
Imports System.IO

Imports C1.Win.C1TrueDBGrid

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Steps run in a fixed order. rm is created before any localized lookup, and the cState
    ''' defaults are set before NewProject and the list fills that follow. If any step raises an
    ''' error, control jumps to ErrHandler and every later step is skipped, including setting
    ''' bFormLoaded, so tab clicks stay ignored afterwards.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrHandler
        Dim s As String

        Dim bmpStyleFont As Font
        Dim GridSellStyle As Style

        PrintLine(RosaMain.LogFile, "frmMain_Load")

        ' Every zh-CN branch in this file reads its text through rm, so it must exist before the
        ' first of them.
        rm = New System.Resources.ResourceManager("ROSA61.Strings", Me.GetType().Assembly)
        PrintLine(RosaMain.LogFile, "ResourceManager loaded. Culture code=" & System.Globalization.CultureInfo.CurrentCulture.Name)

        ' Only zh-CN takes the resource string; every other culture gets the English literal.
        If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
            sNone = rm.GetString("None")
        Else
            sNone = "None"
        End If

        LoadUnits()

        'Reflect show welcome state
        If RosaMain.bShowWelcome Then
            mnuWelcomeScreen.Checked = True
        Else
            mnuWelcomeScreen.Checked = False
        End If

        'Set up initial values for cState.variables
        'Stage 1 in pass 1 is the active stage
        cState.nCurrentStage = 1
        ' The active stage key is built as "P" & pass & "S" & stage, the same pattern
        ' AddRemovePass rebuilds from cState.
        cState.nCurrentPass = 1
        cState.nPasses = 1
        cState.nCurrentCase = 1
        cState.nStagesInCurrentPass = 1
        cState.sCurrentActiveStage = "P1S1"
        mblnUseSameElement = True
        mblnSameBackPressure = True

        'Set cboStageInPass text to match state machine
        cboStageInPass.Text = cboStageInPass.Items(0)

        'Get version info
        GetRegistryInfo()

        'Start a new project
        NewProject("frmMain_Load")
        ' NewProject may leave oProject Nothing, so this line and the case-count lookup below both
        ' test for it first.
        If Not oProject Is Nothing Then oProject.Unit.ID = cState.nUnitIndex

        'Fill water types combo
        FillWaterTypesXML()

        'Fill element list
        FillElementTypes(0, "Load")

        'Load chemicals
        LoadDosingChems()

        LoadBoosterPumpOptions()

        'Reflect show welcome state
        mnuWelcomeScreen.Checked = RosaMain.bShowWelcome

        mblnEnableScaling = False

        'Set statusbar panel widths
        StatusBarPanel1.Width = 0.1139 * StatusBar1.Width
        ' The panels are sized as fractions of the bar: a 790-pixel bar gives panel 1 about 90
        ' pixels and panel 3 about 400. The four fractions add up to about 94% of the width.
        StatusBarPanel2.Width = 0.2215 * StatusBar1.Width
        StatusBarPanel3.Width = 0.5063 * StatusBar1.Width
        StatusBarPanel4.Width = 0.1012 * StatusBar1.Width
        StatusBarPanel2.Text = System.DateTime.Now.ToLongDateString

        'If we're on NT, check for dp calculation enabled
        If System.Environment.OSVersion.ToString.IndexOf("NT") > -1 Then
            ' The dp calculation checkbox is shown only when the OS version string contains "NT"
            ' and the user's domain equals the fixed name. Any other OS string leaves its designer
            ' visibility unchanged.
            If System.Environment.UserDomainName = "EXAMPLEDOMAIN" Then
                chkDpCalc.Visible = True
            Else
                chkDpCalc.Visible = False
            End If
        End If

        'Show special elements/membranes, if allowed
        If ReadSpecialUsersFile() Then
            ' ReadSpecialUsersFile returns True only when the current Windows user name appears in
            ' the extracted list.
            mnuSpecialElements.Visible = True
        End If

        'Set up grid
        GridSellStyle = New Style
        ' One style and font object is shared by both grids.
        bmpStyleFont = New Font("Microsoft Sans Serif", 9)
        GridSellStyle.Font = bmpStyleFont
        TDBGridIons.AddCellStyle(CellStyleFlag.AllCells, GridSellStyle)
        TDBGridIons.EmptyRows = False
        TDBGridIons.ExtendRightColumn = True
        ' Grid size follows the tab control. With a 600-pixel tall tab control, the ions grid gets
        ' about 401 pixels of height and rows of 23 pixels once the Double results are converted
        ' to integers.
        TDBGridIons.Height = (TabControl1.Height * 0.668)
        TDBGridIons.Width = (TabControl1.Width * 0.604)
        TDBGridIons.RowHeight = TabControl1.Height * 0.0389
        ' The second display column of the ions grid is locked against editing.
        TDBGridIons.Splits(0).DisplayColumns(1).Locked = True
        TDBGridIons.Update()


        TDBGridScaling.AddCellStyle(CellStyleFlag.AllCells, GridSellStyle)
        TDBGridScaling.EmptyRows = False
        TDBGridScaling.ExtendRightColumn = True
        TDBGridScaling.RowHeight = TabControl1.Height * 0.0389
        TDBGridScaling.Height = TabControl1.Height * 0.617
        TDBGridScaling.Width = TabControl1.Width * 0.584
        TDBGridScaling.Splits(0).DisplayColumns(0).Width = 150
        TDBGridScaling.Update()

        'Open any project file given on the command line
        If (System.Environment.CommandLine.IndexOf(".rosa") > 0 Or System.Environment.CommandLine.IndexOf(".ROSA") > 0) Then
            ' The test above searches the whole command line, which includes the program path, so
            ' a position greater than 0 is enough. Only the all-lowercase and all-uppercase
            ' extensions are matched. Reset runs only when opening the file fails.
            If Not OpenByIcon(System.Environment.CommandLine) Then
                Reset()
            End If
        End If

        ' The logo page loads only when logo.html exists in the startup folder. The same check is
        ' repeated on tab clicks and after a failed run.
        s = Application.StartupPath & "\logo.html"
        If File.Exists(s) Then AxWebBrowser1.Navigate(s)

        'Max cases case msg
        Dim nMax As Short
        ' nMax stays 0 when there is no project.
        If Not oProject Is Nothing Then nMax = oProject.GetMaxCaseNum()
        Dim sCaseMsg As String
        ' A message is built only for en-US and zh-CN. For example, three cases give "Case 1 of
        ' 3". For any other culture sCaseMsg is never assigned before it is written to panel 4.
        If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
            sCaseMsg = "Case 1 of " & nMax
        End If
        If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
            sCaseMsg = rm.GetString("Case") & " " & cState.nCurrentCase & " / " & nMax 'localized
        End If

        StatusBarPanel4.Text = sCaseMsg

        'Set progress bar initial state
        CaseBar.Value = 1

        'Create drawing object
        oDrawing = New cDrawing

        'Set object form loaded flag
        bFormLoaded = True

        ' Errors logged through EH during the calls above leave entries in colMsg, which switches
        ' the status text to the error message.
        If EH.colMsg.Count > 0 Then
            PrintLine(LogFile, "Errors during form load.")
            StatusBarPanel3.Text = "Errors during frmMain_Load. See log file."
        Else
            PrintLine(LogFile, "frmMain_Load completed.")
            StatusBarPanel3.Text = "Ready..."
        End If

        Exit Sub
ErrHandler:
        EH.LogError(Err(), "frmMain_Load")
        StatusBarPanel3.Text = "Errors occurred in startup. See log file."
    End Sub


    ''' <summary>
    ''' Extracts sf.key into the startup folder and reads sf.txt line by line. The text before the
    ''' first "[" on each line is taken as a user name and compared case-insensitively with
    ''' Environment.UserName. For example, a line "ANALYST1[x]" matches a user named "analyst1". The
    ''' function returns True at the first match. It returns False when sf.key is absent, when no
    ''' line matches, or when an error lands in the handler.
    ''' </summary>
    Private Function ReadSpecialUsersFile() As Boolean
        On Error GoTo ErrHandler
        Dim unzippedfile As String
        Dim SpecialList As String
        Dim SpecialZipFile As String
        Dim commapos As Short
        Dim SpecialUser As String

        Dim objReader As StreamReader

        SpecialZipFile = Application.StartupPath & "\sf.key"
        SpecialList = Application.StartupPath & "\sf.txt"
        ' Set to False explicitly so every early exit and the error path return False.
        ReadSpecialUsersFile = False

        If Not File.Exists(SpecialZipFile) Then
            PrintLine(LogFile, SpecialZipFile & " file not present.")

            Exit Function
        End If

        'Unzip list file
        UnZip(SpecialZipFile)

        'Open the file 
        objReader = File.OpenText(SpecialList)
        unzippedfile = objReader.ReadLine

        ' Only the first line is parsed before the loop; later lines are parsed inside it after
        ' each ReadLine.
        commapos = unzippedfile.IndexOf("[")
        SpecialUser = unzippedfile.Substring(0, commapos)

        'Look for a match
        Do While Not unzippedfile Is Nothing
            If System.Environment.UserName.ToUpper = SpecialUser.ToUpper Then
                ReadSpecialUsersFile = True
                Exit Do
            Else
                unzippedfile = objReader.ReadLine

                ' At end of file ReadLine returns Nothing, and the Do While condition then ends
                ' the loop without a match.
                If Not unzippedfile Is Nothing Then
                    commapos = unzippedfile.IndexOf("[")
                    SpecialUser = unzippedfile.Substring(0, commapos)
                End If
            End If
        Loop

        objReader.Close()

        'Delete intermediate files
        File.Delete(SpecialList)

        Exit Function
ErrHandler:
        EH.LogError(Err(), "frmMain:ReadSpecialUsersFile")

    End Function

    ''' <summary>
    ''' Opens the archive file as a stream and extracts its entries into the startup folder with the
    ''' PowerTCP Zip Archive. Errors are logged and not rethrown, so the caller goes on to open the
    ''' list file regardless.
    ''' </summary>
    Private Sub UnZip(ByVal sFile As String)
        Dim unzipper As Dart.PowerTCP.Zip.Archive
        Dim inStream As Stream

        unzipper = New Dart.PowerTCP.Zip.Archive
        On Error GoTo ErrHandler

        inStream = File.Open(sFile, FileMode.Open)
        unzipper.Open(inStream)
        unzipper.Unzip(Application.StartupPath)

        inStream.Close()
        Exit Sub
ErrHandler:

        EH.LogError(Err(), "frmMain:UnZip")

    End Sub

    ''' <summary>
    ''' The user is asked only when cState.bHasChanged is True. Otherwise Ans keeps its default
    ''' value, which never equals Yes, so nothing is saved. Closing is never cancelled here, so the
    ''' form closes whether the user answers Yes or No.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Dim Ans As DialogResult
        'Closes the form/application by clicking on the "X" in the Main Form's top 
        'right corner
        On Error GoTo ErrHandler
        Dim sMsg As String
        Dim sCaption As String
        If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
            sMsg = rm.GetString("SaveCurrentProject")
            sCaption = rm.GetString("ROSAProjectMgr")
        Else
            sMsg = "Do you wish to save your current project?"
            sCaption = "ROSA Project Manager"
        End If

        If cState.bHasChanged = True Then
            Ans = MessageBox.Show(sMsg, sCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        End If

        If Ans = MsgBoxResult.Yes Then
            'Run the save method here
            mnuSaveFile_Click("", New System.EventArgs)
        End If

        Exit Sub
ErrHandler:
        MessageBox.Show(Err.Description, "Main Form Closing", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        ' Close raises the Closing event, so leaving by the menu gets the same save prompt as the
        ' window's close box.
        Me.Close()
    End Sub


    Private Sub TabControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.Click
        Dim s As String
        ' Static ToolTip objects live across calls, one per temperature box. Repeated clicks
        ' therefore set or clear the same tooltip instead of creating new ones.
        Static objtooltipScal As New ToolTip
        Static objtooltipTemp As New ToolTip

        On Error GoTo ErrHandler

        ' Clicks made before the load has finished do nothing.
        If Not bFormLoaded Then Exit Sub

        'On tab click, show the logo page in the browser
        s = Application.StartupPath & "\logo.html"
        If File.Exists(s) Then AxWebBrowser1.Navigate(s)

        ' Any tab click after the load marks the project as changed, so closing afterwards always
        ' prompts to save.
        cState.bHasChanged = True

        'Tab methods.
        Select Case TabControl1.SelectedIndex
            ' Index 0 takes no action beyond the logo and the changed flag. Index 1 is the feed
            ' tab.
            Case 1
                PrintLine(LogFile, "Feed tab clicked.")

                ' If there is no project, the feed tab shows a message and stops before reading
                ' the case.
                If oProject Is Nothing Then
                    MsgBox("oProject is hosed.")
                    Exit Sub
                End If
                'Update system pH
                lblSystemPh.Text = oProject.Item(cState.nCurrentCase).WaterFed.pH.ToString("0.00")
                ' The tag string is passed on to UpdateTemperatures to identify the caller.
                UpdateTemperatures("FeedTabClicked")

            Case 2
                PrintLine(LogFile, "Scaling tab clicked.")
                ' The temperature can be edited on this tab only when the case has a single feed
                ' stream. With two or more streams the box becomes read-only and carries an
                ' explanatory tooltip.
                If oProject.Item(cState.nCurrentCase).WaterFeeds.Count = 1 Then
                    txtScalingTemp.ReadOnly = False
                    objtooltipScal.RemoveAll()
                Else
                    txtScalingTemp.ReadOnly = True
                    objtooltipScal.SetToolTip(txtScalingTemp, "Temperature cannot be changed here because there is more than one feed stream.")
                End If
                Scaling(True, "Scaling Tab Click")
            Case 3
                PrintLine(LogFile, "Config tab clicked.")
                UpdateTemperatures("tab_click")
                ' Setting Checked here raises only CheckedChanged, whose handlers do nothing, so
                ' the pass-count and current-pass Click logic is not run again.
                If cState.nPasses = 1 Then
                    rb1Pass.Checked = True
                Else
                    rb2Pass.Checked = True
                End If
                If cState.nCurrentPass = 1 Then
                    rbCurrentPass1.Checked = True
                Else
                    rbCurrentPass2.Checked = True
                End If
                If oProject.Item(cState.nCurrentCase).WaterFeeds.Count = 1 Then
                    txtOpTemp.ReadOnly = False
                    objtooltipTemp.RemoveAll()
                Else
                    txtOpTemp.ReadOnly = True
                    objtooltipTemp.SetToolTip(txtOpTemp, "Temperature cannot be changed here because there is more than one feed stream.")
                End If
                cState.bDraw = True
                DisplayPassData(oProject.Item(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass), "ConfigTabClick")
            Case 4
                PrintLine(LogFile, "Report tab clicked.")
                ' Each visit to the report tab reruns the whole calculation.
                RunCalcs()
        End Select
        Exit Sub
ErrHandler:
        EH.LogError(Err(), "frmMain:TabClicked")
    End Sub

    ''' <summary>
    ''' Copies the analyzer name and company into the project and runs clsRunCalcs. A report is
    ''' shown only when the run reports success and a file exists at FileName. The function returns
    ''' True only in that case. The status bar and log then list every EH message, for example "Run
    ''' complete: 2 error(s). See log file." followed by lines "1) …" and "2) …".
    ''' </summary>
    Private Function RunCalcs() As Boolean
        On Error GoTo ErrHandler

        Dim i As Short

        Dim FileName As String
        Dim URL As String
        Dim lblErrString As String
        Dim cRun As clsRunCalcs
        Dim bSuccess As Boolean
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Closing the previous report window first keeps at most one open.
        If Not ReportForm Is Nothing Then ReportForm.Close()

        'Set analyzer info and run the calculations.
        oProject.Analyzer.PersonName = txtName.Text
        oProject.Analyzer.Company = txtCompany.Text
        cRun = New clsRunCalcs
        bSuccess = cRun.RunCalcs(oProject, mstrBalCatIon, mstrBalAnion, FileName, URL, rm)

        ' File.Exists returns False for an empty or Nothing path, so a run that sets no file name
        ' falls through to the logo page.
        If System.IO.File.Exists(FileName) And bSuccess Then

            AxWebBrowser1.Navigate(URL)
            ReportForm = New frmReport(FileName, URL)
            ReportForm.Show()

            RunCalcs = True
            ' The evaluation menu is enabled only after a report has been produced.
            mnuEvaMain.Enabled = True

        Else
            Dim sHTML As String
            sHTML = Application.StartupPath & "\logo.html"
            If File.Exists(sHTML) Then AxWebBrowser1.Navigate(sHTML)
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        'If there are any errors after the run, let the user know
        lblErrString = "Run complete: " & EH.colMsg.Count & " error(s)."
        If EH.colMsg.Count > 0 Then
            lblErrString = lblErrString & " See log file."
        End If

        PrintLine(LogFile, lblErrString)

        ' colMsg is indexed from 1, like the VB Collection it is used as.
        For i = 1 To EH.colMsg.Count
            PrintLine(LogFile, i & ") " & EH.colMsg(i))
        Next
        StatusBarPanel3.Text = lblErrString
        Exit Function

ErrHandler:
        EH.LogError(Err(), "frmMain:RunCalcs")


    End Function

    ''' <summary>
    ''' Switching to one pass moves cState to pass 1, stage 1 and clears both pass-2 permeate
    ''' routing flags. It zeroes pass 1's side stream and turns recirculation option 2 back to 0. It
    ''' then disables the dosing and degas controls and trims the system with AddRemovePass. cState
    ''' is set first because AddRemovePass builds the active stage key and the display from it.
    ''' </summary>
    Private Sub rb1Pass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb1Pass.Click
        If rb1Pass.Checked = True Then
            cState.nPasses = 1
            cState.nCurrentPass = 1
            cState.nCurrentStage = 1
            'Turn off pass2 to pass1 permeate flow
            cState.bP2C_P1F = False
            cState.bP2C_P2F = False
            'Set side stream to 0 when changing from 2 passes to 1
            oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(1).SideStream = 0

            If oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(1).RecircOption = 2 Then
                oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(1).RecircOption = 0
            End If
            cState.bDraw = True
            rbCurrentPass2.Enabled = False
            rbCurrentPass1.Checked = True
            lblDosingChem.Enabled = False
            lblAdjPh.Enabled = False
            ' The dosing type entry is cleared together with resetting the dosing combo to its
            ' first item.
            DoseType(2) = ""
            cboDosingChem.SelectedIndex = 0
            cboDosingChem.Enabled = False
            txtAdjPh.Enabled = False
            rbNoDegas.Enabled = False
            rbPctCarbonRem.Enabled = False
            rbCO2Press.Enabled = False
            AddRemovePass(cState.nPasses)
        End If
    End Sub
    ''' <summary>
    ''' Sets pass 2 as current before AddRemovePass adds the pass, so the display that follows shows
    ''' pass 2. Checking rbCurrentPass2 from code does not raise its Click handler, so the boost and
    ''' feed-pressure switches made there are not applied here.
    ''' </summary>
    Private Sub rb2Pass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb2Pass.Click
        If rb2Pass.Checked = True Then
            cState.nPasses = 2
            cState.nCurrentPass = 2
            cState.nCurrentStage = 1
            cState.nStagesInCurrentPass = 1
            cState.bDraw = True
            lblDosingChem.Enabled = True
            lblAdjPh.Enabled = True
            cboDosingChem.Enabled = True

            rbNoDegas.Enabled = True
            rbPctCarbonRem.Enabled = True
            rbCO2Press.Enabled = True

            AddRemovePass(cState.nPasses)
            rbCurrentPass2.Enabled = True
            rbCurrentPass2.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Only the load guard runs here; pass-count changes are handled in the Click handler.
    ''' </summary>
    Private Sub rb1Pass_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb1Pass.CheckedChanged

        If Not bFormLoaded Then Exit Sub


    End Sub

    Private Sub rb2Pass_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rb2Pass.CheckedChanged

        If Not bFormLoaded Then Exit Sub

    End Sub


    ''' <summary>
    ''' intNum is the target pass count and b is the current count. A smaller positive target
    ''' removes passes through RmPassInSystem. A larger target adds passes with the element named in
    ''' cboElements. An equal target changes nothing and only refreshes the active stage key and the
    ''' display. Both the removing and the adding branch first turn off permeate blending and zero
    ''' its flow.
    ''' </summary>
    Private Sub AddRemovePass(ByVal intNum As Short)
        On Error GoTo ErrHandler

        Dim b As Short
        Dim n As Short
        Dim Elem As String
        Dim sErr As String

        b = oProject.Item(cState.nCurrentCase).RO_System.Passes.Count
        n = cState.nPasses

        'Modification:5.0 - updated as part of the change to turn off blending permeate
        'when passes or stages are removed from the system. - 12/14/2005
        If intNum > 0 And intNum < b Then

            'Modification:5.0 - updated as part of the change to turn off blending permeate
            'when passes or stages are removed from the system. - 12/14/2005
            'Turn off blend permeate flag
            If oProject.Item(cState.nCurrentCase).RO_System.bBlendPermeate = True Then
                ' Unchecking the box as well as zeroing the flow keeps the form in line with the
                ' model.
                chkBlendPerm.Checked = False
                oProject.Item(cState.nCurrentCase).RO_System.BlendPermeateFlow.Value = 0

            End If
            'End Modification:5.0 *************************************************

            sErr = RmPassInSystem(oProject.Item(cState.nCurrentCase).RO_System, intNum)
            ' An empty string from RmPassInSystem means success. Any other text is shown to the
            ' user, and the summary labels keep their old values.
            If sErr = "" Then
                If n > oProject.Item(cState.nCurrentCase).RO_System.Passes.Count Then
                    n = oProject.Item(cState.nCurrentCase).RO_System.Passes.Count
                End If

                lblSysPermFlowData.Text = getFormatedNum(oProject.Item(cState.nCurrentCase).RO_System.permeate_stream.Flow.Value)
                ' Recovery is stored as a fraction, so 0.75 is shown as 75.
                lblSysRecoveryData.Text = getFormatedNum(oProject.Item(cState.nCurrentCase).RO_System.Recovery * 100)
                gblnDataChanged = True
            Else
                MsgBox(sErr, , "CONFIGURATION")
            End If

        ElseIf intNum > b Then

            'Look for element in list
            Elem = Trim(cboElements.Text)

            'Modification:5.0 - updated as part of the change to turn off blending permeate
            'when passes or stages are removed from the system. - 12/14/2005
            'Turn off blend permeate flag
            If oProject.Item(cState.nCurrentCase).RO_System.bBlendPermeate = True Then
                chkBlendPerm.Checked = False
                oProject.Item(cState.nCurrentCase).RO_System.BlendPermeateFlow.Value = 0

            End If
            'End Modification:5.0 *************************************************

            Do
                ' The loop runs at least once and adds passes until the count reaches intNum or an
                ' error is returned. For example, one pass and a target of 2 means one call, after
                ' which the count is 2 and the loop stops.
                sErr = AddPass2System(oProject.Item(cState.nCurrentCase).RO_System, Elem)
                b = oProject.Item(cState.nCurrentCase).RO_System.Passes.Count
            Loop Until intNum <= b Or sErr <> ""

            If Trim(sErr) = "" Then
                lblSysPermFlowData.Text = getFormatedNum(oProject.Item(cState.nCurrentCase).RO_System.permeate_stream.Flow.Value)
                lblSysRecoveryData.Text = getFormatedNum(oProject.Item(cState.nCurrentCase).RO_System.Recovery * 100)
                gblnDataChanged = True
            Else
                MsgBox(sErr, , "CONFIGURATION")
            End If
        End If

        ' Rebuilt from cState after any change, so pass 2, stage 1 gives "P2S1".
        cState.sCurrentActiveStage = "P" & cState.nCurrentPass & "S" & cState.nCurrentStage
        DisplayPassData(oProject.Item(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass), "AddRemovePass")
        Exit Sub
ErrHandler:
        EH.LogError(Err(), "frmMain:AddRemovePass")

    End Sub

    ''' <summary>
    ''' Makes pass 1 current. Feed pressure is enabled and the booster is disabled. The element list
    ''' is refilled for pass 1's feed water type, and PassConfigControls(False) disables the dosing
    ''' and degas controls before PassChange refreshes the titles and the display.
    ''' </summary>
    Private Sub rbCurrentPass1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCurrentPass1.Click
        If rbCurrentPass1.Checked = True Then
            cState.bDraw = True
            cState.nCurrentPass = 1
            cState.nCurrentStage = 1
            cState.sCurrentActiveStage = "P1S1"

            lblBoost.Enabled = False
            cboBoost.Enabled = False
            lblFeedPress.Enabled = True
            txtFeedPress.Enabled = True
            lblConfigFeedPressUnit.Enabled = True

            PrintLine(LogFile, "Pass 1 entered.")
            FillElementTypes(oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(1).feed_stream.WaterType_ID, "rbCurrentPass2")
            PassConfigControls(False, "rbCurrentPass1_Click")

            PassChange()
        End If
    End Sub

    Private Sub rbCurrentPass2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbCurrentPass2.Click
        If rbCurrentPass2.Checked = True Then
            ' The check runs before the pass-2 controls are switched over, so they keep their
            ' pass-1 state when no second pass exists yet.
            If oProject.Item(cState.nCurrentCase).RO_System.Passes.Count = 1 Then
                MsgBox("Need to add a pass.")
                ' Checking pass 1 from code does not raise its Click handler. cState is also left
                ' unchanged, since its updates come after this check.
                rbCurrentPass1.Checked = True
                Exit Sub
            End If

            cState.bDraw = True
            cState.nCurrentPass = 2
            cState.nCurrentStage = 1
            cState.sCurrentActiveStage = "P2S1"

            lblBoost.Enabled = True
            cboBoost.Enabled = True
            lblFeedPress.Enabled = False
            txtFeedPress.Enabled = False
            lblConfigFeedPressUnit.Enabled = False

            PrintLine(LogFile, "Pass 2 entered.")
            FillElementTypes(oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(2).feed_stream.WaterType_ID, "rbCurrentPass2")
            PassConfigControls(True, "rbCurrentPass2_Click")

            PassChange()
        End If
    End Sub

    ''' <summary>
    ''' Sets the group titles only for zh-CN and en-US, for example "Configuration for Stage 1 in
    ''' Pass 2". Other cultures keep the existing titles. When the current pass has a single stage,
    ''' "Stage 1" is selected in the stage combo. The stage counter is updated only when the pass
    ''' has at least one stage. The pass is then redrawn.
    ''' </summary>
    Private Sub PassChange()
        Dim nMaxStages As Short
        'Update config tab accordingly
        Dim s As String
        On Error GoTo ErrHandler

        If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
            s = "#" & cState.nCurrentPass & rm.GetString("StagePassConfigA") 'localized
            s = s & "#" & cState.nCurrentStage & rm.GetString("StagePassConfigB") 'localized
            grpStageConfig.Text = s

            grpPassConfig.Text = rm.GetString("PassConfig#") & "#" & cState.nCurrentPass 'localized

        End If

        If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
            grpStageConfig.Text = "Configuration for Stage " & cState.nCurrentStage & " in Pass " & cState.nCurrentPass
            grpPassConfig.Text = "Configuration for Pass " & cState.nCurrentPass

        End If
        If cState.nCurrentPass = 1 And cState.nStagesInCurrentPass = 1 Then
            cState.sCurrentActiveStage = "P1S1"
            ' FindStringExact returns -1 when no item matches exactly, which leaves no item
            ' selected.
            cboStageInPass.SelectedIndex = cboStageInPass.FindStringExact("Stage 1")
        End If

        If cState.nCurrentPass = 2 And cState.nStagesInCurrentPass = 1 Then
            cState.sCurrentActiveStage = "P2S1"
            cboStageInPass.SelectedIndex = cboStageInPass.FindStringExact("Stage 1")
        End If

        nMaxStages = oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).Stages.Count
        If nMaxStages > 0 Then udStagesInPass.Value = oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).Stages.Count

        DisplayPassData(oProject.Item(cState.nCurrentCase).RO_System.Passes(cState.nCurrentPass), "frmMain:PassChange")
        Exit Sub
ErrHandler:
        EH.LogError(Err(), "frmMain:PassChange")
    End Sub

    Private Sub rbCurrentPass2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCurrentPass2.CheckedChanged
        If Not bFormLoaded Then Exit Sub
    End Sub

    ''' <summary>
    ''' Enables or disables the dosing, pH adjustment and degas controls together; the pass-2
    ''' handler passes True and the pass-1 handler passes False.
    ''' </summary>
    Private Sub PassConfigControls(ByVal bState As Boolean, ByVal sFrom As String)
        lblDosingChem.Enabled = bState
        cboDosingChem.Enabled = bState
        lblAdjPh.Enabled = bState
        txtAdjPh.Enabled = bState
        rbNoDegas.Enabled = bState
        rbPctCarbonRem.Enabled = bState
        rbCO2Press.Enabled = bState
        txtPctDegas.Enabled = bState
    End Sub
End Class
