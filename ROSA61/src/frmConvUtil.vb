' Converts projects stored in an Access .mdb database, read through the Jet OLE DB provider, into
' one .rosa file per project. Picking a database calls OpenDBFile, which lists every project in a
' check list with all items checked, and the user also picks a target folder. Run walks the
' checked items and stores each one's ID and name in form fields, then calls ConvertProject.
' ConvertProject opens its own connection and builds a cROSAProject from the project row, then
' from its cases, feed waters, concentrations, passes and stages, in that order, and saves it with
' clsSaveProject. Failures are written to RosaMain.LogFile and counted in nErrors.
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports System.Collections
Imports System.Windows.Forms

Public Class frmConvUtil
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Path of the chosen .mdb file. OpenDBFile builds connString from it.
    ''' </summary>
    Dim sDbFile As String
    ''' <summary>
    ''' ROSA_ID of the project being converted. Run sets it before each ConvertProject call, and
    ''' every query helper binds it with CInt, so it must hold an integer string.
    ''' </summary>
    Dim sCurrentID As String
    ''' <summary>
    ''' Display name of the current project. It is used in the log, in the status list and as the
    ''' output file name.
    ''' </summary>
    Dim sProjectName As String
    ''' <summary>
    ''' Starts as Nothing. Run refuses to start until the folder dialog has filled it.
    ''' </summary>
    Dim sTargetFolder As String
    ''' <summary>
    ''' Set by OpenDBFile and reused by ConvertProject for each project's connection, so a database
    ''' must be opened before Run.
    ''' </summary>
    Dim connString As String
    ''' <summary>
    ''' Error count for the life of the form. OpenDBFile and every conversion helper add to it, and
    ''' it is never reset, so a second Run reports errors from earlier runs too.
    ''' </summary>
    Dim nErrors As Integer = 0

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

#Region "Form Code"

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub btnDbBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDbBrowse.Click

        'Declare and instantiate a new OpenFileDialog.
        Dim OpenFileDialog1 As New OpenFileDialog()
        Dim DlgResult As DialogResult

        OpenFileDialog1.Filter = "mdb files (*.mdb)|*.mdb"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.RestoreDirectory = True

        DlgResult = OpenFileDialog1.ShowDialog()

        ' Cancelling the dialog leaves the earlier database and list as they were.
        If DlgResult = Windows.Forms.DialogResult.OK Then
            lblDbPath.Text = OpenFileDialog1.FileName
            sDbFile = OpenFileDialog1.FileName
            ' Loading the project list straight away means the check list always reflects the file
            ' shown in lblDbPath, unless the open fails.
            OpenDBFile()
        End If

    End Sub

    Private Sub btnTargetBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTargetBrowse.Click
        Dim oFolderDlg As New FolderBrowserDialog
        Dim DlgResult As DialogResult

        DlgResult = oFolderDlg.ShowDialog()

        ' Only an OK result stores the folder. Otherwise sTargetFolder keeps its earlier value, or
        ' Nothing.
        If DlgResult = Windows.Forms.DialogResult.OK Then
            lblTargetFolder.Text = oFolderDlg.SelectedPath
            sTargetFolder = oFolderDlg.SelectedPath
        End If

    End Sub

#End Region

#Region "Open database file"
    Private Sub OpenDBFile()
        ' This routine opens the specified database file and reads
        ' all available ROSA projects.  These projects are added to
        ' the check list box.

        ' Old format files must be updated prior to running this utility

        Dim arrPrj As New ArrayList
        Dim sSQL As String
        Dim oCmd As OleDbCommand
        Dim oConn As OleDbConnection
        Dim oRs As OleDbDataReader
        Dim ctr As Int16
        Dim sItem As clsListItem

        ' Any failure, such as a bad path, a wrong password, a missing table or a bad cast, jumps
        ' to FileOpen_Error. The list then keeps whatever it showed before the failing step.
        On Error GoTo FileOpen_Error

        ' The Jet 4.0 provider reads the .mdb file. The database password is part of the
        ' connection string, so a file with a different password fails at Open.
        connString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & sDbFile & _
            "; Jet OLEDB:Database Password=YOUR_DB_PASSWORD"

        oConn = New OleDbConnection(connString)
        oConn.Open()

        ' Populate the check list box with all ROSA projects

        sSQL = "SELECT ROSA_ID, Project_name FROM tblROSAProject ORDER BY Project_name"

        oCmd = New OleDbCommand(sSQL, oConn)
        oRs = oCmd.ExecuteReader()

        Do While oRs.Read
            ' Each clsListItem pairs the project name, as the display text, with its ROSA_ID
            ' converted to a string, which Run later reads back through the Value property.
            sItem = New clsListItem(CType(oRs("Project_name"), String), CType(oRs("ROSA_ID"), String))
            arrPrj.Add(sItem)
        Loop

        ' The ArrayList becomes the data source. DisplayMember and ValueMember name the
        ' clsListItem properties that the list shows and returns.
        CheckedListBox1.DataSource = arrPrj
        CheckedListBox1.DisplayMember = "Text"
        CheckedListBox1.ValueMember = "Value"

        ' Check all items in the list
        For ctr = 0 To CType(CheckedListBox1.Items.Count - 1, Int16)
            ' Every project starts checked, so Run converts all of them unless the user unchecks
            ' some. With no rows, Count - 1 is -1 and the loop does not run.
            CheckedListBox1.SetItemChecked(ctr, True)
        Next

        'Clean up
        oRs.Close()
        oCmd.Dispose()
        oConn.Close()

        Exit Sub

' The reader and connection are closed only if they were created before the failure, and the error
' is both shown and logged.
FileOpen_Error:

        If oRs IsNot Nothing Then oRs.Close()
        If oConn IsNot Nothing Then oConn.Close()
        MessageBox.Show(Err.Description, "OpenDBFile", MessageBoxButtons.OK, MessageBoxIcon.Error)
        PrintLine(RosaMain.LogFile, "frmConvUtil:OpenDBFile: " & Err.Description)
        nErrors += 1

    End Sub
#End Region

#Region "Convert selected projects into new format"
    Private Sub btnRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRun.Click
        ' This routine converts each project selected in the
        ' check list view into the new file format

        Dim ctr As Int16
        Dim result As String
        Dim nProjects As Int16 = 0

        ' An error anywhere in Run, including one raised out of ConvertProject, leaves the loop at
        ' once, so the summary line is never written.
        On Error GoTo Run_Error

        ' Don't even try to proceed if there isn't a target folder to
        ' save to.

        If sTargetFolder = "" Then
            ' A target folder still at Nothing compares equal to "" in VB, so this check also
            ' covers the case where no folder was ever chosen.
            MessageBox.Show("Please select a target folder for your file(s).", "ROSA File Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
            btnTargetBrowse.Focus()
            Exit Sub
        End If

        For ctr = 0 To CType(CheckedListBox1.Items.Count - 1, Int16)
            If CheckedListBox1.GetItemChecked(ctr) Then
                'Add to projects to be converted
                CheckedListBox1.SelectedIndex = ctr
                ' SelectedItem is typed Object, so Value and Text are resolved at run time against
                ' clsListItem.
                sCurrentID = CType(CheckedListBox1.SelectedItem.Value, String)
                sProjectName = CType(CheckedListBox1.SelectedItem.Text, String)

                PrintLine(RosaMain.LogFile, "")
                PrintLine(RosaMain.LogFile, "Converting: " & sProjectName)

                ' ConvertProject reads sCurrentID, sProjectName, sTargetFolder and connString from
                ' the form fields rather than taking arguments.
                Call ConvertProject()

                ' The count includes projects whose conversion failed. Failures show up only in
                ' nErrors and lstStatus.
                nProjects += 1

            End If
        Next

        ' For example, three checked projects and one logged error give "3 projects processed. 1
        ' error(s). See logfile."
        result = CInt(nProjects) & " projects processed. " & nErrors & " error(s)."
        If nErrors > 0 Then result &= " See logfile."

        lblMsg.Text = result

        PrintLine(RosaMain.LogFile, "")
        PrintLine(RosaMain.LogFile, result)

        Exit Sub

Run_Error:

        PrintLine(RosaMain.LogFile, "frmConvUtil:Run: " & Err.Description)
        nErrors += 1

    End Sub
#End Region

#Region "Project Selection"
    ''' <summary>
    ''' Runs both when the user clicks an item and when Run sets SelectedIndex. It is the only place
    ''' that enables the Run button.
    ''' </summary>
    Private Sub CheckedListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckedListBox1.SelectedIndexChanged

        ' When selected index of the check list view changes, load 
        ' the ROSA ID property of the project and enable the Run button

        sCurrentID = CType(CheckedListBox1.SelectedItem.Value, String)
        sProjectName = CType(CheckedListBox1.SelectedItem.Text, String)

        btnRun.Enabled = True

    End Sub
#End Region

#Region "Project Conversion"
    ''' <summary>
    ''' Loads one project and its child records into memory and saves it as a .rosa file. The helper
    ''' order matters: passes and feeds look up cases by number, concentrations write into feeds,
    ''' and stages are added to passes, so each table must be loaded after the one it refers to.
    ''' </summary>
    Private Sub ConvertProject()

        ' Retrieves data from each of the tables used by an older version
        ' of ROSA and populates the data structures of the corresponding item
        ' that will store the data in the newer version.

        On Error GoTo ConvertProject_Error

        PrintLine(RosaMain.LogFile, "frmConvUtil:ConvertProject")

        Dim bOK As Boolean
        Dim sSQL As String
        Dim sNewFileName As String
        Dim oCmd As OleDbCommand
        Dim oConn As OleDbConnection
        Dim oRs As OleDbDataReader
        Dim oProject As cROSAProject
        Dim ZipIO As clsSaveProject

        ' Each project gets its own connection, which all helpers share and which is closed before
        ' the file is written.
        oConn = New OleDbConnection(connString)
        oConn.Open()

        'Retrieve Project data
        sSQL = "SELECT * FROM tblROSAProject WHERE ROSA_ID=?"
        oCmd = New OleDbCommand(sSQL, oConn)
        ' OLE DB matches parameters by position against the ? placeholder, so the name given here
        ' is for readability only.
        oCmd.Parameters.AddWithValue("ROSA_ID", CInt(sCurrentID))
        oRs = oCmd.ExecuteReader()
        ' Read is called once with no check. The ROSA_ID came from this same table in OpenDBFile,
        ' so a row is expected.
        oRs.Read()

        oProject = New cROSAProject
        With oProject
            ' Only Analyzer, Description and Project_Info are tested for DBNull. A null in any
            ' other column fails its cast and sends control to ConvertProject_Error, so the
            ' project is not saved.
            If Not IsDBNull(oRs("Analyzer")) Then .Analyzer.PersonName = CType(oRs("Analyzer"), String)
            If Not IsDBNull(oRs("Description")) Then .Description = CType(oRs("Description"), String)
            .Display_hint = CType(oRs("Display_hint"), Int16)
            .Flow_Unit_Idx = CType(oRs("Flow_Unit_Idx"), Int16)
            .ID = CInt(sCurrentID)
            .Language.ID = CType(oRs("Language_idx"), Int32)
            .Press_Unit_Idx = CType(oRs("Press_Unit_Idx"), Int16)
            If Not IsDBNull(oRs("Project_Info")) Then .Proj_Info = CType(oRs("Project_Info"), String)
            .Proj_Name = CType(oRs("Project_Name"), String)
            .Temperature_Unit = CType(oRs("Temp_Unit_Idx"), Int16)
        End With
        oRs.Close()
        oCmd.Dispose()

        ' ProjectCases, ProjectCaseFeeds, ProjectCaseFeedsConc and ProjectPasses handle their own
        ' errors and return normally, so a failure there is only logged and counted and the
        ' conversion still goes on.
        ProjectCases(oConn, oProject)

        ProjectCaseFeeds(oConn, oProject)

        ProjectCaseFeedsConc(oConn, oProject)

        ProjectPasses(oConn, oProject)

        ' Only the stage loader reports success. A False result skips saving and marks the project
        ' as a conversion error.
        bOK = ProjectStages(oConn, oProject)

        oConn.Close()

        If bOK Then
            ZipIO = New clsSaveProject
            ' For example, a target folder C:\Out and a project named Plant A give C:\Out\Plant
            ' A.rosa. An existing file with that name is handled by clsSaveProject.
            sNewFileName = sTargetFolder & "\" & sProjectName & ".rosa"
            bOK = ZipIO.SaveProject(oProject, sNewFileName)
            If Not bOK Then
                lstStatus.Items.Add(sProjectName & " conversion error.")
            Else
                lstStatus.Items.Add(sProjectName & " converted.")
            End If
        Else
            lstStatus.Items.Add(sProjectName & " conversion error.")
        End If

        Exit Sub

' An error jumps here before any lstStatus entry is added, so the project appears only in the log.
ConvertProject_Error:

        PrintLine(RosaMain.LogFile, "frmConvUtil:ConvertProject: " & Err.Description)
        If oRs IsNot Nothing Then oRs.Close()
        If oConn IsNot Nothing Then oConn.Close()
        nErrors += 1

    End Sub

#Region "Retrieve case records"
    ''' <summary>
    ''' Creates one cROSAProjItem per case row and adds it to the project under the case number. The
    ''' later helpers find cases by CStr(Case_Num), so those keys must already exist when they run.
    ''' </summary>
    Private Sub ProjectCases(ByVal conn As OleDbConnection, ByVal oProject As cROSAProject)

        On Error GoTo ProjCases_Error

        Dim sSQL As String
        Dim oCmd As OleDbCommand
        Dim oRs As OleDbDataReader
        Dim Item As cROSAProjItem

        'Get the cases
        sSQL = "SELECT * FROM tblROSACases WHERE ROSA_ID=?"

        oCmd = New OleDbCommand(sSQL, conn)
        oCmd.Parameters.AddWithValue("ROSA_ID", CInt(sCurrentID))
        oRs = oCmd.ExecuteReader()

        ' Loop through the cases

        Do While oRs.Read

            Item = New cROSAProjItem

            With Item
                'Get Case Number
                .ItemNum = CType(oRs("Case_Num"), Int32)
                'Get Case notes
                If Not IsDBNull(oRs("Case_Notes")) Then .Note = CType(oRs("Case_Notes"), String)
                'Get recovery
                .RO_System.Recovery = CType(oRs("Recovery"), Double)
                'Flow
                .RO_System.feed_stream.Flow.Value = CType(oRs("Feed_Flow"), Double)
                ' WaterFed mirrors the feed flow and temperature. ProjectCaseFeeds later copies
                ' this temperature into every feed water of the case.
                .WaterFed.Flow.Value = .RO_System.feed_stream.Flow.Value
                'Get feed temp
                .RO_System.feed_stream.Temperature.Value = CType(oRs("Temperature"), Double)
                .WaterFed.Temperature.Value = .RO_System.feed_stream.Temperature.Value
                'Get feed pH
                .RO_System.feed_stream.pH = CType(oRs("pH"), Double)
                'Does Feed well use dosing chemical?
                .Dosing_Chem.ID = CType(oRs("Dosing_Chem_Idx"), Int32)
                ' RName is cast without a DBNull test, so a null Dosing_Chem_Added ends the whole
                ' case loop through ProjCases_Error.
                .Dosing_Chem.RName = CType(oRs("Dosing_Chem_Added"), String)
                'Does Feed well use balance chemical?
                .Balance_Chem.ID = CType(oRs("Balance_Chem_Idx"), Int32)
                .EnterIons = CType(oRs("EnterIons"), Boolean)
                ' The column names Rsults_File and Scaling_Recovry are used exactly as they are
                ' spelled in the source table.
                If Not IsDBNull(oRs("Rsults_File")) Then .ResultFileName = CType(oRs("Rsults_File"), String)
                .ScalingRecovery = CType(oRs("Scaling_Recovry"), Double)
                .ScalingType = CType(oRs("Scaling_Type"), Int16)
                .ScalingAcidWater = CType(oRs("Scaling_Feed_Acid"), Boolean)
                .ScalingMembrane = CType(oRs("Scaling_Membrane"), Int16)
                ' ProjectPasses copies this case-level TDS into each pass's feed stream.
                .RO_System.feed_stream.TDS.Value = CType(oRs("TDS"), Double)
                .SmallCommercial = CType(oRs("SmallCommercial"), Int16)
                .DateLastUpdated = CType(oRs("Design_Date"), Date)

                ' Added with the case number as key. A duplicate Case_Num for the same project
                ' would raise and end the loop, leaving later cases unloaded.
                oProject.Add(Item, .ItemNum)

            End With

        Loop

        oRs.Close()
        oCmd.Dispose()

        Exit Sub

' The reader is closed, but cases already added stay in the project, so a partial set of cases can
' still be saved.
ProjCases_Error:

        PrintLine(RosaMain.LogFile, "frmConvUtil:ProjectCases: " & Err.Description)
        If oRs IsNot Nothing Then oRs.Close()
        nErrors += 1

    End Sub
#End Region

#Region "Retrieve case feed water data"
    ''' <summary>
    ''' For each feed row, adds a cWater to the case's WaterFeeds under the water ID, sets its
    ''' fraction, pH and temperature, resolves the water type description, and fills its impurity
    ''' data from the configuration database.
    ''' </summary>
    Private Sub ProjectCaseFeeds(ByVal conn As OleDbConnection, ByVal oProject As cROSAProject)

        On Error GoTo ProjCaseFeeds_Error

        Dim sSQL As String
        Dim oCmd As OleDbCommand
        Dim oRs As OleDbDataReader
        Dim nCaseNum As Int16
        Dim nWaterNum As Int16
        Dim nType As Int16
        Dim rsRow() As DataRow
        Dim Water As cWater

        'Get the Case Feeds
        sSQL = "SELECT * FROM tblROSACaseFeed WHERE ROSA_ID=?" & _
        " ORDER BY Case_Num, Water_ID"

        oCmd = New OleDbCommand(sSQL, conn)
        oCmd.Parameters.AddWithValue("ROSA_ID", CInt(sCurrentID))
        oRs = oCmd.ExecuteReader()

        'Add waters to cases

        Do While oRs.Read

            nCaseNum = CType(oRs("Case_Num"), Int16)
            nWaterNum = CType(oRs("Water_ID"), Int16)

            Water = New cWater("Feed")
            ' The water is added under the string key of its Water_ID, and the following lines
            ' reach it through the same number.
            oProject.Item(CStr(nCaseNum)).WaterFeeds.Add(Water, CStr(nWaterNum))
            oProject.Item(CStr(nCaseNum)).WaterFeeds.Item(nWaterNum).Feeding_Fraction = CType(oRs("Fraction"), Single)
            oProject.Item(CStr(nCaseNum)).WaterFeeds.Item(nWaterNum).pH = CType(oRs("PH"), Double)
            ' Every feed water takes the case's WaterFed temperature, set in ProjectCases, rather
            ' than a value from this table.
            oProject.Item(CStr(nCaseNum)).WaterFeeds.Item(nWaterNum).Temperature.Value = oProject.Item(CStr(nCaseNum)).WaterFed.Temperature.Value

            nType = CInt(oRs("Water_Type_ID"))
            ' A Water_Type_ID of 0 is treated as type 1. For example, 0 becomes 1 and the lookup
            ' selects rows with Index=1.
            If nType = 0 Then nType = 1
            rsRow = RosaMain.WatersT.WatersTable.Select("Index=" & CStr(nType))
            ' Uses the Description of the first matching row. With no match, rsRow(0) raises and
            ' the handler stops the loop.
            oProject.Item(CStr(nCaseNum)).WaterFeeds.Item(nWaterNum).Water_Type = CType(rsRow(0)("Description"), String)

            ' Fills the new water's impurity data using RosaMain.goConfigDB. ProjectCaseFeedsConc
            ' then writes concentrations into those impurities by solute ID.
            RosaMain.goRosa.GetWaterImpurityDataXML(oProject.Item(CStr(nCaseNum)).WaterFeeds.Item(nWaterNum), RosaMain.goConfigDB)

        Loop

        oRs.Close()
        oCmd.Dispose()

        Exit Sub

ProjCaseFeeds_Error:

        PrintLine(RosaMain.LogFile, "frmConvUtil:ProjectCaseFeeds: " & Err.Description)
        oRs.Close()
        nErrors += 1

    End Sub
#End Region

#Region "Retrieve feed water concentrations for each case"
    ''' <summary>
    ''' Writes each stored concentration into the impurity of the matching case, feed water and
    ''' solute. All three must already exist from ProjectCases and ProjectCaseFeeds, or the first
    ''' missing one raises and ends the loop.
    ''' </summary>
    Private Sub ProjectCaseFeedsConc(ByVal conn As OleDbConnection, ByVal oProject As cROSAProject)

        On Error GoTo ProjCaseFeedsConc_Error

        Dim sSQL As String
        Dim oCmd As OleDbCommand
        Dim oRs As OleDbDataReader
        Dim nCaseNum As Int16
        Dim nWaterNum As Int16
        Dim nSolute As Int16
        Dim dConc As Double

        'Get the Case Feed Concentrations
        sSQL = "SELECT * FROM tblROSACaseFeedConc WHERE ROSA_ID=?" & _
        " ORDER BY Case_Num, Water_ID, Solute_ID"

        oCmd = New OleDbCommand(sSQL, conn)
        oCmd.Parameters.AddWithValue("ROSA_ID", CInt(sCurrentID))
        oRs = oCmd.ExecuteReader()

        'Add data to case water impurities

        Do While oRs.Read

            nCaseNum = CType(oRs("Case_Num"), Int16)
            nWaterNum = CType(oRs("Water_ID"), Int16)
            nSolute = CType(oRs("Solute_ID"), Int16)
            dConc = CType(oRs("Concentration"), Double)

            ' For example, a row with Case_Num 1, Water_ID 2, Solute_ID 5 and Concentration 120
            ' sets impurity 5 of feed water 2 in case "1" to 120.
            oProject.Item(CStr(nCaseNum)).WaterFeeds.Item(nWaterNum).Impurities.Item(nSolute).Concentration.Value = dConc

        Loop

        oRs.Close()
        oCmd.Dispose()

        Exit Sub

ProjCaseFeedsConc_Error:

        PrintLine(RosaMain.LogFile, "frmConvUtil:ProjectCaseFeedsConc: " & Err.Description)
        oRs.Close()
        nErrors += 1

    End Sub
#End Region

#Region "Retrieve pass records"
    ''' <summary>
    ''' Builds a cSystemPass for each pass row and adds it to its case's RO_System.Passes under the
    ''' pass number. ProjectStages later attaches stages to these passes.
    ''' </summary>
    Private Sub ProjectPasses(ByVal conn As OleDbConnection, ByVal oProject As cROSAProject)

        On Error GoTo ProjPasses_Error

        Dim sSQL As String
        Dim oCmd As OleDbCommand
        Dim oRs As OleDbDataReader
        Dim nCaseNum As Int16
        Dim nPassNum As Int16
        Dim oPass As cSystemPass

        'Get the Case Passes

        sSQL = "SELECT * FROM tblROSASysPasses WHERE ROSA_ID=?" & _
        " ORDER BY Case_Num, Pass_Num"

        oCmd = New OleDbCommand(sSQL, conn)
        oCmd.Parameters.AddWithValue("ROSA_ID", CInt(sCurrentID))
        oRs = oCmd.ExecuteReader()

        ' Loop through the passes

        Do While oRs.Read

            nCaseNum = CType(oRs("Case_Num"), Int16)
            nPassNum = CType(oRs("Pass_Num"), Int16)

            oPass = New cSystemPass
            With oPass
                ' Pass_Name is assigned without a cast. VB converts it at run time, so a DBNull
                ' value raises and ends the loop.
                .Pass_Name = oRs("Pass_Name")
                .PassNum = CType(oRs("Pass_Num"), Int16)
                ' The pass ID is set to the pass number, the same value used as its collection
                ' key.
                .ID = CType(oRs("Pass_Num"), Int16)
                .feed_stream.Pressure.Value = CType(oRs("Feed_Pressure"), Double)
                .ExitPressure.Value = CType(oRs("Exit_Pressure"), Double)
                .Pump.Set_Point.Value = CType(oRs("Set_Value"), Double)
                .Conc_Ratio = CType(oRs("Conc_Ratio"), Double)
                .fouling_factor = CType(oRs("fouling_factor"), Double)
                .RecircOption = CType(oRs("RecircOption"), Int16)
                .Recovery = CType(oRs("Recovery"), Double)
                .SideStream = CType(oRs("SideStream"), Double)
                .StageRecirc = CType(oRs("StageRecirc"), Boolean)
                .TotalArea.Value = CType(oRs("TotalArea"), Double)
                .feed_stream.Flow.Value = CType(oRs("Feed_Flow"), Double)
                .permeate_stream.Flow.Value = CType(oRs("Perm_Flow"), Double)
                'Get the feed tds from the System item (should have been set when loading the cases)
                .feed_stream.TDS.Value = oProject.Item(CStr(nCaseNum)).RO_System.feed_stream.TDS.Value
                .feed_stream.Water_Type = CType(oRs("Water_Type"), String)
                .SideFeed.PH = CType(oRs("SideFeedpH"), Double)
                .SideFeed.Dosing_Chem.RName = CType(oRs("SideFeedChem"), String)
                .SideFeed.Dosing_Amt.Value = CType(oRs("SideFeedAmt"), Double)
                .SideFeed.DegasData = CType(oRs("DegasificationAmt"), Double)
                .SideFeed.DegasOption = CType(oRs("DegasificationType"), Int16)
            End With

            ' The key is CStr(Pass_Num). ProjectStages reaches the pass with
            ' Passes.Item(nPassNum), so passes must be loaded before stages.
            oProject.Item(CStr(nCaseNum)).RO_System.Passes.Add(oPass, CStr(nPassNum))
        Loop

        oRs.Close()
        oCmd.Dispose()

        Exit Sub

ProjPasses_Error:

        PrintLine(RosaMain.LogFile, "frmConvUtil:ProjectPasses: " & Err.Description)
        oRs.Close()
        nErrors += 1

    End Sub
#End Region

#Region "Retrieve stage records"
    ''' <summary>
    ''' Adds a cStage to its pass for each stage row. Each stage gets one pressure vessel keyed "1",
    ''' filled with Num_Ele_In_PV elements. Returns True only when every row is read without error,
    ''' and ConvertProject saves the project only then.
    ''' </summary>
    Private Function ProjectStages(ByVal conn As OleDbConnection, ByVal oProject As cROSAProject) As Boolean

        On Error GoTo ProjStages_Error

        Dim sSQL As String
        Dim oCmd As OleDbCommand
        Dim oRs As OleDbDataReader
        Dim nCaseNum As Int16
        Dim nPassNum As Int16
        Dim nStageNum As Int16
        Dim nNumEle As Int16
        Dim nEle As Int16
        Dim oElement As cElement
        Dim oPV As cPV
        Dim oStage As cStage

        sSQL = "SELECT * FROM tblROSASysStages WHERE ROSA_ID=?" & _
        " ORDER BY Case_Num, Pass_Num, Stage_Num"

        oCmd = New OleDbCommand(sSQL, conn)
        oCmd.Parameters.AddWithValue("ROSA_ID", CInt(sCurrentID))
        oRs = oCmd.ExecuteReader()

        ' Loop through the Stages

        Do While oRs.Read

            nCaseNum = CType(oRs("Case_Num"), Int16)
            nPassNum = CType(oRs("Pass_Num"), Int16)
            nStageNum = CType(oRs("Stage_Num"), Int16)

            oStage = New cStage

            With oStage
                .ID = nStageNum
                .Stage_Name = CType(oRs("SName"), String)
                .BackPressure.Value = CType(oRs("Back_Pressure"), Double)
                .BoosterPump.Pressure.Value = CType(oRs("PumpPressure"), Double)
                .PressDropInPlumbing.Value = CType(oRs("PDropPlumbing"), Double)
                .RecircleFrom = CType(oRs("RecFrom"), Int16)
                .RecircleRatio = CType(oRs("RecRatio"), Double)
                .RecircleStream.ID = CType(oRs("RecStream"), Int16)

                ' Num_PVs keeps the stored vessel count, but only one cPV object is created, and
                ' it stands for all the vessels in the stage.
                .Num_PVs = CType(oRs("Num_PV"), Int16)

                oPV = New cPV
                .PressureVessels.Add(oPV, "1")

                .PressureVessels.Item(1).PV_Name = CType(oRs("PV_Name"), String)
                .PressureVessels.Item(1).Num_Elements = CType(oRs("Num_Ele_In_PV"), Int16)

                nNumEle = CType(oRs("Num_Ele_In_PV"), Int16)

                ' The elements are keyed "1" to the element count. For example, Num_Ele_In_PV = 6
                ' adds six elements, and 0 adds none, since the loop is then empty.
                For nEle = 1 To nNumEle
                    oElement = New cElement
                    .PressureVessels.Item(1).Elements.Add(oElement, CStr(nEle))
                Next

                ' Every element in the vessel gets the same product name and membrane type, since
                ' the row stores a single value for each.
                For nEle = 1 To nNumEle
                    .PressureVessels.Item(1).Elements.Item(nEle).ProdName = CType(oRs("Ele_ProdName"), String)
                    .PressureVessels.Item(1).Elements.Item(nEle).Membrane.MType = CType(oRs("M_Type"), String)
                Next

            End With

            ' Needs both the case from ProjectCases and the pass from ProjectPasses. If either is
            ' missing, the stage cannot be added and the function returns False.
            oProject.Item(CStr(nCaseNum)).RO_System.Passes.Item(nPassNum).Stages.Add(oStage, CStr(nStageNum))

        Loop

        oRs.Close()
        oCmd.Dispose()

        Return True

' The reader is closed and the error counted. The False result marks the whole project as a
' conversion error.
ProjStages_Error:

        PrintLine(RosaMain.LogFile, "frmConvUtil:ProjectStages: " & Err.Description)
        oRs.Close()
        nErrors += 1

        Return False

    End Function
#End Region

#End Region

End Class
