Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Xunit

''' <summary>
''' The project jobs through the main window's own procedures: new, save and open
''' again, cases, unit sets.
''' </summary>
<Collection("Program")>
Public Class ProjectTests
    Implements IDisposable

    Private ReadOnly oStart As ProgramStart

    ''' <summary>
    ''' xUnit builds a new instance of this class for every test while sharing the one ProgramStart
    ''' fixture, so this constructor runs before each test and replaces whatever project the
    ''' previous test left with a default one; OK answers any message box the New menu shows.
    ''' </summary>
    Public Sub New(ByVal oFixture As ProgramStart)
        oStart = oFixture
        oStart.CallAnswering({DialogResult.OK}, "mnuNew_Click", Nothing, EventArgs.Empty)
    End Sub

    ' Each test starts and leaves a new default project.
    Public Sub Dispose() Implements IDisposable.Dispose
        oStart.CallAnswering({DialogResult.OK}, "mnuNew_Click", Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Reads the main window's private project field afresh on each call, so after New or Open it
    ''' returns the replacing project and not one held from earlier.
    ''' </summary>
    Private Function Project() As cROSAProject
        Return oStart.Project()
    End Function

    ''' <summary>
    ''' Saves the window's project as the Save menus do and returns the saved XML without the
    ''' comment that holds the save time.
    ''' </summary>
    Private Function SaveXml(ByVal sFile As String) As String
        Dim bSaved As Boolean
        Dim xDoc As New XmlDocument
        ' SaveProject runs on the program's thread because it reads the window's project; loading
        ' the file again through ZipFile proves the saved file can be read, and only the root
        ' element's XML is returned for comparison.
        oStart.Run(Sub() bSaved = New clsSaveProject().SaveProject(Project(), sFile))
        Assert.True(bSaved)
        Assert.True(New ZipFile().LoadProject(xDoc, sFile))
        Return xDoc.DocumentElement.OuterXml
    End Function

    <Fact>
    Public Sub ProjectWithTwoCasesAndTwoPassesOpensFromTheCommandLineWithTheSameValues()
        ' A fixed name in the temp folder, overwritten on each run; it is deleted only when every
        ' assertion before the deletion passes.
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "ProjectTests.rosa")
        oStart.Run(Sub()
                       oStart.Form.cboUnits.SelectedIndex = 1      ' US (gpd, psig)
                       oStart.Form.txtProjectName.Text = "Plant B"
                       oStart.Form.txtProjectInfo.Text = "Project info"
                       oStart.Form.txtDesignNotes.Text = "Case 1 notes"
                       oStart.Form.rb2Pass.Checked = True
                   End Sub)
        ' Setting Checked does not call the menu's own Click procedure, so rb2Pass_Click is called
        ' explicitly to build the second pass; the same pattern follows for rbCurrentPass1 and the
        ' concentrate box's Leave.
        oStart.Call("rb2Pass_Click", Nothing, EventArgs.Empty)
        ' Pass 2 concentrate back to the pass 1 feed, entered on pass 1.
        oStart.Run(Sub() oStart.Form.rbCurrentPass1.Checked = True)
        oStart.Call("rbCurrentPass1_Click", Nothing, EventArgs.Empty)
        oStart.Run(Sub() oStart.Form.txtPass2ConcFlow.Text = "3")
        oStart.Call("txtPass2ConcFlow_Leave", Nothing, EventArgs.Empty)
        ' Adding the case makes case 2 current, so the notes, analyst and back pressure set next
        ' belong to case 2, while the project name and info stay project-wide.
        oStart.CallAnswering({DialogResult.Yes}, "btnAddCase_Click", Nothing, EventArgs.Empty)
        oStart.Run(Sub()
                       oStart.Form.txtDesignNotes.Text = "Case 2 notes"
                       oStart.Form.txtName.Text = "Ann Analyst"
                       oStart.Form.txtCompany.Text = "Acme"
                       Project().Analyzer.PersonName = oStart.Form.txtName.Text
                       Project().Analyzer.Company = oStart.Form.txtCompany.Text
                       Project()(2).RO_System.Passes(2).Stages(1).BackPressure.Value = 5
                   End Sub)
        ' Recorded before saving so the reopened project's concentrate ratio can be compared
        ' exactly with it.
        Dim dRatio As Double = Project()(2).RO_System.Passes(1).Conc_Ratio
        Assert.True(dRatio > 0)
        Dim sSaved As String = SaveXml(sFile)

        oStart.CallAnswering({DialogResult.OK}, "mnuNew_Click", Nothing, EventArgs.Empty)
        ' OpenByIcon gets a command line of the executable path, a space and the project file, as
        ' a double-click would pass it, and returns True when the project opened.
        Assert.True(CBool(oStart.Call("OpenByIcon", Path.Combine(Application.StartupPath, "ROSA61.exe") & " " & sFile)))

        ' An empty booster pump option is read as Calc.
        Assert.Equal(sSaved.Replace("<BoosterPumpOption></BoosterPumpOption>", "<BoosterPumpOption>Calc</BoosterPumpOption>"), SaveXml(sFile))
        Assert.Equal(dRatio, Project()(2).RO_System.Passes(1).Conc_Ratio)
        Assert.Equal(getUnitDesc(1, goTempUnit), Project()(1).WaterFed.Temperature.Unit)
        ' After opening, the window shows case 1 (its notes, not case 2's), the US unit set chosen
        ' before saving, and two cases in the case list.
        Assert.Equal({"Plant B", "Project info", "Ann Analyst", "Acme", "Case 1 notes", "US (gpd, psig)", "2"},
                     {oStart.Form.txtProjectName.Text, oStart.Form.txtProjectInfo.Text, oStart.Form.txtName.Text, oStart.Form.txtCompany.Text,
                      oStart.Form.txtDesignNotes.Text, oStart.Form.cboUnits.Text, CStr(oStart.Form.cboCase.Items.Count)})
        Assert.Equal(0, EH.colMsg.Count)
        File.Delete(sFile)
    End Sub

    <Fact>
    Public Sub CasesAddedSwitchedAndDeletedDownToOneThatCannotBeDeleted()
        ' Kept so that the case bar's position after a deletion can be compared with its position
        ' before any case was added.
        Dim nBarLeft As Integer = oStart.Form.CaseBar.Left
        oStart.CallAnswering({DialogResult.Yes}, "btnAddCase_Click", Nothing, EventArgs.Empty)
        oStart.CallAnswering({DialogResult.No}, "btnAddCase_Click", Nothing, EventArgs.Empty)
        ' Both a Yes and a No answer add a case: one case plus two added gives 3, and the last one
        ' added is current, 3S being a Short literal.
        Assert.Equal(3, Project().GetMaxCaseNum)
        Assert.Equal("MyProject", Project().Proj_Name)
        Assert.Equal(3S, cState.nCurrentCase)

        oStart.Run(Sub() oStart.Form.rbCase1.Checked = True)
        oStart.Call("rbCase1_Click", Nothing, EventArgs.Empty)
        ' Compared as strings so that the Short current case and the combo box's selected item
        ' object match on their text.
        Assert.Equal({"1", "1"}, {CStr(cState.nCurrentCase), CStr(oStart.Form.cboCase.SelectedItem)})

        ' Index 2 selects the third case, so deleting it leaves cases 1 and 2.
        oStart.Run(Sub() oStart.Form.cboCase.SelectedIndex = 2)
        oStart.CallAnswering({DialogResult.Yes}, "btnDeleteCase_Click", Nothing, EventArgs.Empty)
        Assert.Equal(2, Project().GetMaxCaseNum)
        Assert.True(oStart.Form.CaseBar.Visible)
        Assert.Equal(nBarLeft, oStart.Form.CaseBar.Left)

        ' A new project has one case again, which can't be deleted.
        oStart.CallAnswering({DialogResult.OK}, "mnuNew_Click", Nothing, EventArgs.Empty)
        Assert.Equal(1, Project().GetMaxCaseNum)
        Assert.False(oStart.Form.btnDeleteCase.Enabled)
        Assert.Equal(0, EH.colMsg.Count)
    End Sub

    <Fact>
    Public Sub UnitSetAndTemperatureUnitConvertEveryCaseBothWays()
        oStart.CallAnswering({DialogResult.Yes}, "btnAddCase_Click", Nothing, EventArgs.Empty)
        ' The values are set straight on case 2's model, the current case after the add, so the
        ' conversion that follows has to reach the model and not only the boxes.
        Dim oPass As cSystemPass = Project()(2).RO_System.Passes(1)
        oPass.feed_stream.Flow.Value = 100
        oPass.Stages(1).BoosterPump.Pressure.Value = 150
        oPass.permeate_stream.Flow.Value = 75

        oStart.Run(Sub()
                       oStart.Form.cboUnits.SelectedIndex = 2      ' Metric (m³/h, bar)
                       oStart.Form.cboTempUnit.SelectedIndex = 1   ' F
                   End Sub)
        ' 100 gpm × 0.2271 gives 22.71 m³/h, and 150 psi ÷ 14.50 gives 10.34 bar; the temperature
        ' 25 °C becomes 25 × 9/5 + 32 = 77 °F.
        Assert.Equal(22.71, oPass.feed_stream.Flow.Value, 2)
        Assert.Equal(10.34, oPass.Stages(1).BoosterPump.Pressure.Value, 2)
        Assert.Equal(77.0, Project()(2).WaterFed.Temperature.Value, 1)
        Assert.Equal(getFormatedNum(oPass.permeate_stream.Flow.Value), oStart.Form.txtConfigPermFlow.Text)

        oStart.Run(Sub()
                       oStart.Form.cboUnits.SelectedIndex = 0
                       oStart.Form.cboTempUnit.SelectedIndex = 0
                   End Sub)
        ' Switching back to the first unit set and °C must return the original numbers within
        ' rounding, so each conversion is undone by its inverse.
        Assert.Equal(100.0, oPass.feed_stream.Flow.Value, 1)
        Assert.Equal(150.0, oPass.Stages(1).BoosterPump.Pressure.Value, 1)
        Assert.Equal(25.0, Project()(2).WaterFed.Temperature.Value, 1)
        Assert.Equal(0, EH.colMsg.Count)
    End Sub

End Class
