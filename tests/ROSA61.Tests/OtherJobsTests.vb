Imports System.IO
Imports System.Net
Imports System.Reflection
Imports Microsoft.Office.Interop
Imports Xunit

''' <summary>
''' The remaining jobs through the main window's own procedures: the EVA export,
''' user data, folder options, the error manager's upload, the welcome screen and About. The user
''' settings they change are put back after each test.
''' </summary>
<Collection("Program")>
Public Class OtherJobsTests
    Implements IDisposable

    Private ReadOnly oStart As ProgramStart
    ''' <summary>
    ''' Holds the UserInfo settings read before the test as name and value pairs, or Nothing when
    ''' the section had none; Dispose writes them back.
    ''' </summary>
    Private ReadOnly aSettings(,) As String
    ''' <summary>
    ''' Taken here, before the constructor sets the program's UI culture, so that Dispose can give
    ''' the test thread its own culture back.
    ''' </summary>
    Private ReadOnly oCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    Public Sub New(ByVal oFixture As ProgramStart)
        oStart = oFixture
        ' Read before anything changes, so that Dispose can put back exactly what the user had.
        aSettings = GetAllSettings("ROSA7", "UserInfo")
        ' Main runs the program in the user's culture; the code handed to its thread carries the
        ' culture of the thread that hands it on.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(clsAppRegistry.GetUILanguage())
        ' Each test starts from a new default project; any message the New command raises is
        ' answered OK.
        oStart.CallAnswering({DialogResult.OK}, "mnuNew_Click", Nothing, EventArgs.Empty)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The whole section is deleted first, so that values a test added, which aSettings lacks,
        ' don't survive; the check skips the delete when the section is already gone.
        If GetAllSettings("ROSA7", "UserInfo") IsNot Nothing Then DeleteSetting("ROSA7", "UserInfo")
        ' With no saved settings the upper bound is -1 and the loop runs zero times; otherwise row
        ' i carries the name in column 0 and the value in column 1.
        For i As Integer = 0 To If(aSettings Is Nothing, -1, aSettings.GetUpperBound(0))
            SaveSetting("ROSA7", "UserInfo", aSettings(i, 0), aSettings(i, 1))
        Next
        ' Makes the main window read the restored settings again, as it does at start, so the next
        ' test doesn't see the values this one entered.
        oStart.Call("GetRegistryInfo")
        oStart.CallAnswering({DialogResult.OK}, "mnuNew_Click", Nothing, EventArgs.Empty)
        ' Restored last, after the program calls that ran in the program's culture.
        Threading.Thread.CurrentThread.CurrentCulture = oCulture
    End Sub

    Private Function Project() As cROSAProject
        Return oStart.Project()
    End Function

    ''' <summary>
    ''' Calls a procedure of the main window: message boxes are answered OK and their texts
    ''' returned, every other modal window is handed to oAnswer.
    ''' </summary>
    Private Function CallAnswering(ByVal oAnswer As Action(Of Form), ByVal sName As String, ParamArray aArgs() As Object) As List(Of String)
        ' The method is found by name among both public and non-public instance members, so event
        ' handlers and public procedures alike can be called; aArgs goes in as given, so its count
        ' and types must match the procedure's parameters.
        Return oStart.Answering({DialogResult.OK}, Sub() GetType(frmMain).GetMethod(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(oStart.Form, aArgs), oAnswer)
    End Function

    ''' <summary>
    ''' Answers a file dialog (under Mono a form of its own) with a file name, or cancels it.
    ''' </summary>
    Private Shared Sub AnswerFile(ByVal f As Form, ByVal sFile As String)
        ' The dialog form keeps the FileDialog it shows in a private field named owner; the cancel
        ' button, the file name box and the open/save button are then read from private fields of
        ' that FileDialog.
        Dim oDialog As Object = f.GetType().GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)
        Dim Field = Function(sField As String) GetType(FileDialog).GetField(sField, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oDialog)
        If sFile Is Nothing Then
            CType(Field("cancelButton"), Button).PerformClick()
        Else
            ' The name is typed into the box and the button pressed, as a user does, so the
            ' dialog's own handling of the name still runs.
            CType(Field("fileNameComboBox"), ComboBox).Text = sFile
            CType(Field("openSaveButton"), Button).PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Closes or opens again the program's log in the program's own table of VB file numbers (VB
    ''' keeps one for each assembly and thread), as Main closes it before it shows the error manager.
    ''' </summary>
    Private Shared Sub ProgramLog(ByVal bOpen As Boolean)
        ' The file number table is kept per assembly, so the program's assembly, not the test's,
        ' is the one passed.
        Dim oAssembly As Assembly = GetType(frmMain).Assembly
        If bOpen Then
            ' LogFile is set to 1 and the log is opened under that number, so the program's later
            ' writes through LogFile reach the file again.
            LogFile = 1
            GetType(FileSystem).GetMethod("vbIOOpenFile", BindingFlags.Static Or BindingFlags.NonPublic).Invoke(Nothing,
                {oAssembly, LogFile, Path.Combine(Application.StartupPath, "Rosa61.log"), OpenMode.Append, OpenAccess.Write, OpenShare.Shared, -1})
        Else
            ' Closes every file the program's assembly holds under a VB file number, the log among
            ' them, so that Rosa61.log is free for the error manager to read and send.
            GetType(FileSystem).GetMethod("CloseAllFiles", BindingFlags.Static Or BindingFlags.NonPublic, Nothing, {GetType(Assembly)}, Nothing).Invoke(Nothing, {oAssembly})
        End If
    End Sub

    ''' <summary>
    ''' Enters a feed flow and a recovery on the System Configuration tab and runs the calculation
    ''' as the Report tab does.
    ''' </summary>
    Private Sub Calculate()
        ' Each box gets its Enter handler, then the text, then its Leave handler, the order a
        ' user's focus gives; the asserts require that neither value brings up a message.
        oStart.Call("txtConfigFeedFlow_Enter", Nothing, EventArgs.Empty)
        oStart.Run(Sub() oStart.Form.txtConfigFeedFlow.Text = "0.5")
        Assert.Empty(oStart.CallAnswering({DialogResult.OK}, "txtConfigFeedFlow_Leave", Nothing, EventArgs.Empty))
        oStart.Call("txtConfigRecovery_Enter", Nothing, EventArgs.Empty)
        oStart.Run(Sub() oStart.Form.txtConfigRecovery.Text = "15")
        Assert.Empty(oStart.CallAnswering({DialogResult.OK}, "txtConfigRecovery_Leave", Nothing, EventArgs.Empty))
        ' The EVA, report and folder tests all read the results of this calculation, so it must
        ' report success.
        Assert.True(CBool(oStart.Call("RunCalcs")))
    End Sub

    <Fact>
    Public Sub EvaWritesTheCaseIntoTheChosenColumnOfANewWorkbookAndOfOneSavedBefore()
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "OtherJobsTests.xls")
        Dim sOld As String = Path.Combine(Path.GetTempPath(), "OtherJobsTestsOld.xls")
        ' Removed first so that the New command writes a fresh workbook rather than meeting one
        ' from an earlier run.
        File.Delete(sFile)
        Calculate()
        ' The New command writes the case into column 1 of a new workbook saved as sFile; the Open
        ' Two command then opens that same file and writes the case into column 2, so both columns
        ' must hold the same values.
        Assert.Empty(CallAnswering(Sub(f) AnswerFile(f, sFile), "mnuEvaNewOne_Click", Nothing, EventArgs.Empty))
        Assert.Empty(CallAnswering(Sub(f) AnswerFile(f, sFile), "mnuEvaOpenTwo_Click", Nothing, EventArgs.Empty))

        ' The calculated permeate flow, compared with each sheet's ProductionEnglish cells to six
        ' places.
        Dim dFlow As Double = Project()(1).RO_System.permeate_stream.Flow.Value
        Dim oBook As Excel.Workbook = New Excel.ApplicationClass().Workbooks.Open(sFile)
        ' Both worksheets are checked in both columns: the project name with " Case 1", one
        ' vessel, one element in it and the 15% recovery that Calculate entered.
        For Each oSheet As Excel.Worksheet In {oBook.Worksheets(1), oBook.Worksheets(2)}
            For Each sColumn As String In {"1", "2"}
                Assert.Equal({Project().Proj_Name & " Case 1", "1", "1", "15"},
                             {CStr(oSheet.Range("Project" & sColumn).Value2), CStr(oSheet.Range("PV" & sColumn).Value2),
                              CStr(oSheet.Range("PVElements" & sColumn).Value2), CStr(oSheet.Range("PassRecovery" & sColumn).Value2)})
                Assert.Equal(dFlow, CDbl(oSheet.Range("ProductionEnglish" & sColumn).Value2), 6)
            Next
        Next

        ' A cancelled dialog shows no error; a workbook without one of the names gets the
        ' program's message and no values.
        Assert.Empty(CallAnswering(Sub(f) AnswerFile(f, Nothing), "mnuEvaOpenOne_Click", Nothing, EventArgs.Empty))
        ' Makes an older workbook by copying the template's text without the lines that hold the
        ' name Power2, working line by line on the file's text.
        File.WriteAllLines(sOld, File.ReadAllLines(Path.Combine(Application.StartupPath, "EVATemplate.xls")).Where(Function(s) Not s.Contains("""Power2""")))
        Dim colTexts As List(Of String) = CallAnswering(Sub(f) AnswerFile(f, sOld), "mnuEvaOpenOne_Click", Nothing, EventArgs.Empty)
        ' The missing name is reported in a single message, and Project1 stays empty because no
        ' values are written.
        Assert.Contains("Name Power2 does not exist.", colTexts.Single())
        Assert.Null(CType(New Excel.ApplicationClass().Workbooks.Open(sOld).Worksheets(1), Excel.Worksheet).Range("Project1").Value2)
        File.Delete(sFile)
        File.Delete(sOld)
        ' EH.colMsg gathers the program's error messages; it must stay empty through all of the
        ' above.
        Assert.Equal(0, EH.colMsg.Count)
    End Sub

    <Fact>
    Public Sub EvaCountsTheElementsOfAStageAddedWithTheSpinnerInACaseCarriedOver()
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "OtherJobsTests.xls")
        File.Delete(sFile)
        ' Setting the spinner to 2 adds a second stage to pass 1; any message it shows is answered
        ' OK.
        oStart.Answering({DialogResult.OK}, Sub() oStart.Form.udStagesInPass.Value = 2)
        ' Yes answers the question the Add Case button asks; the test then expects case 2 to carry
        ' the stage added to case 1.
        oStart.CallAnswering({DialogResult.Yes}, "btnAddCase_Click", Nothing, EventArgs.Empty)
        Calculate()
        Assert.Empty(CallAnswering(Sub(f) AnswerFile(f, sFile), "mnuEvaNewOne_Click", Nothing, EventArgs.Empty))
        Dim sName As String = Project()(2).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).ProdName
        Dim oSheet As Excel.Worksheet = CType(New Excel.ApplicationClass().Workbooks.Open(sFile).Worksheets(1), Excel.Worksheet)
        ' The Element cell lists each stage's element name followed by its count in brackets: with
        ' two stages of one element each, a name X gives "X (1) X (1) ".
        Assert.Equal(sName & " (1) " & sName & " (1) ", CStr(oSheet.Range("Element1").Value2))
        File.Delete(sFile)
    End Sub

    <Fact>
    Public Sub UserDataComeBackAtTheNextStartAndTheReportLanguagePicksTheStylesheet()
        ' The answer fills in the preferences window and closes it; the asserts then check that
        ' the main window shows the same choices.
        Assert.Empty(CallAnswering(Sub(f)
                                       Dim p As frmPreferences = CType(f, frmPreferences)
                                       p.txtName.Text = "Ann Tester"
                                       p.txtCompany.Text = "Acme Water"
                                       p.cboUnits.SelectedIndex = 2            ' Metric (m³/h, bar)
                                       p.cboTempUnits.SelectedIndex = 1        ' F
                                       p.cboBalChem.SelectedIndex = 1          ' CaCl2
                                       p.cboReportLanguages.SelectedIndex = 2  ' Spanish
                                       p.btnClose.PerformClick()
                                   End Sub, "mnuUserData_Click", Nothing, EventArgs.Empty))
        Dim aExpected() As String = {"Ann Tester", "Acme Water", "Metric (m³/h, bar)", "F", "CaCl2"}
        Assert.Equal(aExpected, {oStart.Form.txtName.Text, oStart.Form.txtCompany.Text, oStart.Form.cboUnits.Text, oStart.Form.cboTempUnit.Text, oStart.Form.cboBalChem.Text})

        ' At the next start the main window and the form read them again.
        oStart.Call("GetRegistryInfo")
        Dim p2 As frmPreferences = Nothing
        ' The new preferences window is made and shown on the program's thread, where it reads the
        ' saved settings.
        oStart.Run(Sub()
                       p2 = New frmPreferences
                       p2.Show()
                   End Sub)
        ' Besides the saved choices, the window shows the chosen report language and the UI
        ' language, which was left as it was.
        Assert.Equal(aExpected.Concat({"Spanish", "English"}),
                     {p2.txtName.Text, p2.txtCompany.Text, p2.cboUnits.Text, p2.cboTempUnits.Text, p2.cboBalChem.Text, p2.cboReportLanguages.Text, p2.cboUILanguages.Text})
        oStart.Run(Sub() p2.Close())
        Assert.Equal(0, EH.colMsg.Count)

        Calculate()
        ' The overview report takes the stylesheet of the report language, so the Spanish heading
        ' appears in its HTML.
        Assert.Contains("Informe resumido", File.ReadAllText(Project()(1).ResultOverviewFileName & ".html"))
    End Sub

    <Fact>
    Public Sub FolderOptionsDecideWhereTheReportIsWritten()
        Dim sDefault As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "OtherJobsDefault")).FullName
        Dim sProject As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "OtherJobsProject")).FullName
        ' As opening or saving a project in that folder sets it.
        cState.sCurrentTargetFolder = sProject
        ' The first pass writes the report to the default folder, the second to the project's
        ' folder set above.
        For Each bSame As Boolean In {False, True}
            Assert.Empty(CallAnswering(Sub(f)
                                           Dim o As frmFolders = CType(f, frmFolders)
                                           o.txtDefaultFolder.Text = sDefault
                                           o.rbOutputSame.Checked = bSame
                                           o.rbOutputDefault.Checked = Not bSame
                                           o.btnOK.PerformClick()
                                       End Sub, "mnuFolderOpts_Click", Nothing, EventArgs.Empty))
            ' The label shows the default folder whichever output option is chosen.
            Assert.Equal(sDefault, oStart.Form.lblDefaultDir.Text)
            Calculate()
            ' The overview file is named after the project followed by 01Overview.html, in the
            ' folder the option picks.
            Assert.True(File.Exists(Path.Combine(If(bSame, sProject, sDefault), Project().Proj_Name & "01Overview.html")))
        Next
        Directory.Delete(sDefault, True)
        Directory.Delete(sProject, True)
        Assert.Equal(0, EH.colMsg.Count)
    End Sub

    <Fact>
    Public Sub ErrorManagerUploadsTheLogWithTheCommentsToTheReceiver()
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "OtherJobsUploads")
        Dim sLog As String = Path.Combine(Application.StartupPath, "Rosa61.log")
        Dim oProxy As IWebProxy = WebRequest.DefaultWebProxy
        Dim oSent As frmErrorMgr = Nothing
        Dim oFailed As frmErrorMgr = Nothing
        ' Old uploads are removed so that Single finds only the one file this test stores.
        If Directory.Exists(sFolder) Then Directory.Delete(sFolder, True)
        ' The address's host is sent to this machine, as /etc/hosts does for a try by hand.
        WebRequest.DefaultWebProxy = New WebProxy("http://localhost/")
        ' The receiver keeps each upload in sFolder under a name made from the time.
        Dim oReceiver As HttpListener = UploadReceiver.Receiver.Start(sFolder)
        Try
            oStart.Run(Sub()
                           ' The program's log is closed first so that the error manager can read
                           ' and send it, as Main does before showing it.
                           ProgramLog(False)
                           oSent = New frmErrorMgr
                           oSent.Show()
                           oSent.txtEmail.Text = "ann@acme.test"
                           oSent.txtComments.Text = "The report folder was gone."
                           oSent.btnSendComments.PerformClick()
                       End Sub)
            ' Single fails unless exactly one upload was stored.
            Dim sStored As String = File.ReadAllText(Directory.GetFiles(sFolder).Single())
            ' By the time it is sent the log holds the e-mail and comments as well, so the stored
            ' body must equal the whole file and contain both.
            Assert.Equal(File.ReadAllText(sLog), sStored)
            Assert.Contains("User comments from: ann@acme.test", sStored)
            Assert.Contains("The report folder was gone.", sStored)
            ' After a good send the label reads Connecting... and the timer is running.
            Assert.Equal({"Connecting...", "True"}, {oSent.lblMsg.Text, CStr(oSent.Timer1.Enabled)})

            ' With nothing to receive it the error is shown and the form stays open.
            oReceiver.Stop()
            oStart.Run(Sub()
                           oFailed = New frmErrorMgr
                           oFailed.Show()
                           oFailed.btnSend.PerformClick()
                       End Sub)
            Assert.NotEqual("Connecting...", oFailed.lblMsg.Text)
            Assert.False(oFailed.Timer1.Enabled)
        Finally
            ' The proxy, receiver, open error manager windows and the program's log are all put
            ' back here, even when an assert fails, so later tests and the program keep working
            ' and logging.
            WebRequest.DefaultWebProxy = oProxy
            oReceiver.Close()
            oStart.Run(Sub()
                           For Each f As Form In {oSent, oFailed}
                               If f IsNot Nothing AndAlso Not f.IsDisposed Then f.Close()
                           Next
                           ProgramLog(True)
                       End Sub)
            Directory.Delete(sFolder, True)
        End Try
    End Sub

    <Fact>
    Public Sub WelcomeScreenMenuTogglesTheStartWindowAndAboutShowsTheMachine()
        ' The menu's check mark gives the current welcome setting; two clicks must toggle it and
        ' then restore it.
        Dim bShown As Boolean = oStart.Form.mnuWelcomeScreen.Checked
        oStart.Call("mnuWelcomeScreen_Click", Nothing, EventArgs.Empty)
        Assert.Equal(Not bShown, clsAppRegistry.GetShowWelcome())
        oStart.Call("mnuWelcomeScreen_Click", Nothing, EventArgs.Empty)
        Assert.Equal(bShown, clsAppRegistry.GetShowWelcome())

        oStart.Call("mnuAbout_Click", Nothing, EventArgs.Empty)
        ' Last takes the newest About window, should one already be open.
        Dim oAbout As frmAbout = Application.OpenForms.OfType(Of frmAbout)().Last()
        Assert.Equal({"Version " & cState.sVersion, "ConfigDB: " & cState.sConfigDB, "Machine: " & Environment.MachineName},
                     {oAbout.lblVersion.Text, oAbout.lblDB.Text, oAbout.lblMachineName.Text})
        oStart.Run(Sub() oAbout.Close())
    End Sub

End Class
