Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Xunit

''' <summary>
''' System configuration, the calculation and the report through the main
''' window's own procedures, as a user enters them.
''' </summary>
<Collection("Program")>
Public Class SystemReportTests

    Private ReadOnly oStart As ProgramStart

    ''' <summary>
    ''' Each test starts from a new default project, since this class shares one running program
    ''' with the other test classes.
    ''' </summary>
    Public Sub New(ByVal oFixture As ProgramStart)
        oStart = oFixture
        oStart.CallAnswering({DialogResult.OK}, "mnuNew_Click", Nothing, EventArgs.Empty)
    End Sub

    Private Function Item() As cROSAProjItem
        ' The case the window currently shows, by cState.nCurrentCase, so it follows any case
        ' switch.
        Return oStart.Project()(cState.nCurrentCase)
    End Function

    Private Function Sys() As cROSASys
        Return Item().RO_System
    End Function

    ''' <summary>
    ''' Runs work on the program's thread, answers each message box it shows with OK and returns
    ''' their texts.
    ''' </summary>
    Private Function Answering(ByVal oWork As Action) As List(Of String)
        ' One OK serves for every message box, because Answering repeats the last answer once the
        ' list runs out.
        Return oStart.Answering({DialogResult.OK}, oWork)
    End Function

    ''' <summary>
    ''' Types a value into a box as the user does: its Enter handler, the text (which raises
    ''' TextChanged) and its Leave handler, the handlers the box has.
    ''' </summary>
    Private Function Type(ByVal oBox As TextBox, ByVal sText As String) As List(Of String)
        ' The handlers run in the order a user's typing raises them: Enter, then the text (whose
        ' TextChanged fires inside the middle step), then Leave; only non-public methods named
        ' after the box are looked up, and a missing one gives Nothing and is skipped.
        Return Answering(Sub()
                             For Each sEvent As String In {"_Enter", "", "_Leave"}
                                 Dim m As MethodInfo = GetType(frmMain).GetMethod(oBox.Name & sEvent, BindingFlags.Instance Or BindingFlags.NonPublic)
                                 If sEvent = "" Then oBox.Text = sText
                                 If m IsNot Nothing Then m.Invoke(oStart.Form, {oBox, EventArgs.Empty})
                             Next
                         End Sub)
    End Function

    ''' <summary>
    ''' Clicks a check box or radio button: its state changes, then its Click handler runs, if any.
    ''' </summary>
    Private Sub Click(ByVal oButton As ButtonBase)
        Answering(Sub()
                      ' A check box toggles and a radio button only turns on, as a real click
                      ' does, before its Click handler is called, since changing Checked by code
                      ' does not call that handler.
                      If TypeOf oButton Is CheckBox Then CType(oButton, CheckBox).Checked = Not CType(oButton, CheckBox).Checked
                      If TypeOf oButton Is RadioButton Then CType(oButton, RadioButton).Checked = True
                      Dim m As MethodInfo = GetType(frmMain).GetMethod(oButton.Name & "_Click", BindingFlags.Instance Or BindingFlags.NonPublic)
                      If m IsNot Nothing Then m.Invoke(oStart.Form, {oButton, EventArgs.Empty})
                  End Sub)
    End Sub

    Private Sub Choose(ByVal oCombo As ComboBox, ByVal sItem As String)
        ' FindStringExact gives -1 for an unknown item, and that index clears the selection rather
        ' than failing.
        Answering(Sub() oCombo.SelectedIndex = oCombo.FindStringExact(sItem))
    End Sub

    Private Sub Stage(ByVal nStage As Integer, ByVal sPVs As String, ByVal sElements As String)
        ' The stage number is 1-based and the combo's index 0-based; the stage is selected first
        ' so that the vessel and element counts typed next apply to that stage.
        Answering(Sub() oStart.Form.cboStageInPass.SelectedIndex = nStage - 1)
        Type(oStart.Form.txtNumPV, sPVs)
        Type(oStart.Form.txtNumElements, sElements)
    End Sub

    ''' <summary>
    ''' The design of the run under Xvfb: a 2000 mg/l feed, 100 gpm at 75 % recovery, two stages
    ''' of GB-8040 with 4 and 2 vessels of 6 elements.
    ''' </summary>
    Private Sub OnePassTwoStages()
        ' The order matters: feed flow then recovery makes the permeate 100 × 75 % = 75, and the
        ' stage count is set before the element type so that the type reaches both stages.
        Type(oStart.Form.txtFeedTDS, "2000")
        Type(oStart.Form.txtConfigFeedFlow, "100")
        Type(oStart.Form.txtConfigRecovery, "75")
        Answering(Sub() oStart.Form.udStagesInPass.Value = 2)
        Choose(oStart.Form.cboElements, "GB-8040")
        Stage(1, "4", "6")
        Stage(2, "2", "6")
    End Sub

    ''' <summary>
    ''' Clicks a tab and returns the message boxes shown. The report window the Report tab opens
    ''' is closed again unless asked for.
    ''' </summary>
    Private Function Tab(ByVal nTab As Integer, Optional ByVal bKeepReport As Boolean = False) As List(Of String)
        ' Setting SelectedIndex does not call the window's TabControl1_Click procedure, so it is
        ' invoked explicitly; the Report tab's run happens inside this call.
        Dim colTexts As List(Of String) = Answering(Sub()
                                                        oStart.Form.TabControl1.SelectedIndex = nTab
                                                        GetType(frmMain).GetMethod("TabControl1_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oStart.Form, {oStart.Form.TabControl1, EventArgs.Empty})
                                                    End Sub)
        ' The report window lives on the program's thread, so it is closed through Run.
        If Not bKeepReport AndAlso Form(Of frmReport)() IsNot Nothing Then oStart.Run(Sub() Form(Of frmReport)().Close())
        Return colTexts
    End Function

    ''' <summary>
    ''' The engine's input as the run builds it: each stream made by one unit and used by one.
    ''' </summary>
    Private Sub AssertStreamsLinked()
        Dim xSystem As New XmlDocument
        Dim oMap As StreamMap = Nothing
        ' The same three steps the run takes before calling the engine, in the same order: widgets
        ' to the project, stream ids, then the system XML.
        oStart.Run(Sub()
                       Dim oItem As cROSAProjItem = Item()
                       AssignWidgetObjects2Proj(oItem)
                       AssignStreamID(oItem)
                       ROSAruntime.FillSystemXML(oItem.RO_System, xSystem, oMap)
                   End Sub)
        ' The ids are sorted so that two lists compare equal when they hold the same ids the same
        ' number of times, whatever order the XML lists them in.
        Dim Ids = Function(sPath As String) xSystem.SelectNodes(sPath).Cast(Of XmlAttribute).Select(Function(a) a.Value).OrderBy(Function(s) s).ToList()
        Dim colMade = Ids("/system/feed/@stream | //stage/permeate/@stream | //stage/concentrate/@stream | //convergence/output/@stream | //divergence/output1/@stream | //divergence/output2/@stream | //pHadjust/output/@stream")
        Dim colUsed = Ids("/system/permeate/@stream | /system/concentrate/@stream | //stage/feed/@stream | //convergence/feed1/@stream | //convergence/feed2/@stream | //divergence/feed/@stream | //pHadjust/feed/@stream")
        ' No id is made twice; with the next check every made stream is used exactly once and
        ' nothing unmade is used, and the last check gives one stream element per id.
        Assert.Equal(colMade.Distinct().Count(), colMade.Count)
        Assert.Equal(colMade, colUsed)
        Assert.Equal(xSystem.SelectNodes("/system/stream").Count, colMade.Count)
    End Sub

    Private Function Form(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Clicks a link of an open report window.
    ''' </summary>
    Private Sub Link(ByVal f As Form, ByVal sLink As String)
        ' The link handlers are called with Nothing for both sender and event arguments, which is
        ' enough for these handlers.
        oStart.Run(Sub() f.GetType().GetMethod(sLink & "_LinkClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {Nothing, Nothing}))
    End Sub

    Private Function Text(ByVal oBrowser As AxSHDocVw.AxWebBrowser) As String
        ' The page's text is read through the browser control's first child control.
        Return oBrowser.Controls(0).Text
    End Function

    <Fact>
    Public Sub NewProjectStartsFromTheDefaultFlows()
        Tab(3)
        ' GlobalInit's pass 1 values: 0.2 permeate at 15 % recovery.
        Assert.Equal({"1.33", "0.20", "15.00"}, {oStart.Form.txtConfigFeedFlow.Text, oStart.Form.txtConfigPermFlow.Text, oStart.Form.txtConfigRecovery.Text})
        Assert.Equal("15.00%", oStart.Form.lblSysRecoveryData.Text)
        ' Feed flow typed first keeps the recovery, so no message box.
        Assert.Empty(Type(oStart.Form.txtConfigFeedFlow, "100"))
        ' 100 × 15 % = 15: the recovery already shown is kept and the permeate follows the new
        ' feed.
        Assert.Equal(15.0, Sys().Passes(1).permeate_stream.Flow.Value, 6)
    End Sub

    <Fact>
    Public Sub PassesAndStagesAreAddedAndRemovedWithTheStreamsLinked()
        Tab(3)
        ' Three stages make the last one current, which is why the current stage reads 3.
        Answering(Sub() oStart.Form.udStagesInPass.Value = 3)
        Assert.Equal({3, 3}, {Sys().Passes(1).Stages.Count, CInt(cState.nCurrentStage)})
        AssertStreamsLinked()
        Answering(Sub() oStart.Form.udStagesInPass.Value = 2)
        Click(oStart.Form.rb2Pass)
        Assert.Equal({2, 2, 1}, {Sys().Passes.Count, CInt(cState.nCurrentPass), Sys().Passes(2).Stages.Count})
        ' Pass 2 is fed by pass 1's permeate, so adding the pass copies that flow into its feed.
        Assert.Equal(Sys().Passes(1).permeate_stream.Flow.Value, Sys().Passes(2).feed_stream.Flow.Value)
        AssertStreamsLinked()
        Click(oStart.Form.rbCurrentPass1)
        ' Switching back to pass 1 shows its own two stages in the up-down box.
        Assert.Equal({1, 2}, {CInt(cState.nCurrentPass), CInt(oStart.Form.udStagesInPass.Value)})
        Click(oStart.Form.rb1Pass)
        Assert.Equal({1, 2}, {Sys().Passes.Count, Sys().Passes(1).Stages.Count})
        AssertStreamsLinked()
        Assert.Equal(0, EH.colMsg.Count)
    End Sub

    <Fact>
    Public Sub ElementTypeGoesToEveryStageAndVesselsHoldOneToEightElements()
        Tab(3)
        Answering(Sub() oStart.Form.udStagesInPass.Value = 2)
        Choose(oStart.Form.cboElements, "GB-8040")
        ' The chosen type goes to the first element of the first vessel in each of the two stages.
        Assert.All({1, 2}, Sub(n) Assert.Equal("GB-8040", Sys().Passes(1).Stages(n).PressureVessels(1).Elements(1).ProdName))
        Type(oStart.Form.txtNumPV, "4")
        ' Nine is refused with the message and the count is clamped to 8, so the stage holds 4
        ' vessels × 8 = 32 elements; zero is clamped to 1 in the same way.
        Assert.Equal({"The maximum number of elements per pressure vessel is 8."}, Type(oStart.Form.txtNumElements, "9"))
        Assert.Equal({8, 4, 32}, {Sys().Passes(1).Stages(2).PressureVessels(1).Elements.Count, CInt(Sys().Passes(1).Stages(2).Num_PVs), CInt(oStart.Form.lblTotalElementsInStage.Text)})
        Assert.Equal({"The minimum number of elements per pressure vessel is 1."}, Type(oStart.Form.txtNumElements, "0"))
        Assert.Equal(1, Sys().Passes(1).Stages(2).PressureVessels(1).Elements.Count)
        Assert.Equal(0, EH.colMsg.Count)
    End Sub

    <Fact>
    Public Sub SpecsButtonShowsTheProductsWithTheCurrentOneSelected()
        Tab(3)
        Choose(oStart.Form.cboElements, "GB-8040")
        ' BeginInvoke, because the specs window may hold the program's thread until it closes; the
        ' test polls for it up to 30 seconds and then reads and closes it on its own thread.
        oStart.Form.BeginInvoke(Sub() GetType(frmMain).GetMethod("btnSpecs_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oStart.Form, {Nothing, EventArgs.Empty}))
        Dim dtEnd As Date = Now.AddSeconds(30)
        Do While Form(Of frmSpecs)() Is Nothing AndAlso Now < dtEnd
            Threading.Thread.Sleep(100)
        Loop
        Dim oSpecs As frmSpecs = Form(Of frmSpecs)()
        Dim aRow() As String = Nothing
        Dim nRows As Integer
        oSpecs.Invoke(Sub()
                          nRows = oSpecs.grdProd.Grid.Rows.Count
                          ' The last selected row gives the current product's cell texts.
                          aRow = oSpecs.grdProd.Grid.Rows.Cast(Of DataGridViewRow).Last(Function(r) r.Selected).Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)).ToArray()
                          oSpecs.Close()
                      End Sub)
        ' One grid row per element type the combo offers.
        Assert.Equal(oStart.Form.cboElements.Items.Count, nRows)
        Assert.Equal({"GB-8040", "400 (37.2)", "225 (15.5)", "10500 (39.7)", "99.5"}, aRow.Take(5))
    End Sub

    <Fact>
    Public Sub PassFlowsKeepTheTwoValuesEnteredLast()
        Tab(3)
        Type(oStart.Form.txtConfigFeedFlow, "100")
        Type(oStart.Form.txtConfigRecovery, "75")
        ' 100 × 75 % = 75 permeate.
        Assert.Equal({100.0, 75.0}, {Sys().Passes(1).feed_stream.Flow.Value, Sys().Passes(1).permeate_stream.Flow.Value})
        ' Flux then recovery: the permeate the flux gives stays and the feed follows.
        Type(oStart.Form.txtConfigPermFlux, "10")
        Dim dPerm As Double = Sys().Passes(1).permeate_stream.Flow.Value
        ' The permeate follows from the flux as flux × total area ÷ 1440, the minutes in a day.
        Assert.Equal(10 * Sys().Passes(1).TotalArea.Value / 1440, dPerm, 6)
        ' A flux that is not positive is refused: the box shows the flux again, and leaving it
        ' changes no flow.
        Assert.Equal({"Permeate flux must be a positive value."}, Type(oStart.Form.txtConfigPermFlux, "0"))
        ' The refused zero is replaced by the last valid flux, and typing that text again proves
        ' leaving the box changes nothing.
        Assert.Equal("10.00", oStart.Form.txtConfigPermFlux.Text)
        Type(oStart.Form.txtConfigPermFlux, oStart.Form.txtConfigPermFlux.Text)
        Assert.Equal(dPerm, Sys().Passes(1).permeate_stream.Flow.Value, 6)
        ' A recovery of 50 % with the permeate kept gives feed = permeate ÷ 0.5, twice the
        ' permeate, and a concentrate equal to the permeate.
        Type(oStart.Form.txtConfigRecovery, "50")
        ' (Leaving the permeate box on the way takes the permeate as shown, 0.19.)
        With Sys().Passes(1)
            Assert.Equal(dPerm, .permeate_stream.Flow.Value, 2)
            Assert.Equal({2 * .permeate_stream.Flow.Value, .permeate_stream.Flow.Value}, {.feed_stream.Flow.Value, .Concentrate_Stream.Flow.Value})
            Assert.Equal(getFormatedNum(.feed_stream.Flow.Value), oStart.Form.lblSysFeedFlowData.Text.Split(" "c)(0))
        End With
        ' Zero is refused and the box goes back to the last valid recovery.
        Assert.Equal({"Recovery percentage must be between 0 and 100"}, Type(oStart.Form.txtConfigRecovery, "0"))
        Assert.Equal("50.00", oStart.Form.txtConfigRecovery.Text)
        ' Flow factor in (0, 2] goes to every element, anything else is refused.
        Type(oStart.Form.txtFoulingFactor, "0.8")
        Type(oStart.Form.txtFoulingFactor, "2.5")
        ' 0.8 is inside (0, 2] and taken by the pass and each element's membrane; 2.5 is refused,
        ' so 0.8 stays.
        Assert.Equal({0.8, 0.8}, {Sys().Passes(1).fouling_factor, Sys().Passes(1).Stages(1).PressureVessels(1).Elements(1).Membrane.fouling_factor})
        Type(oStart.Form.txtOpTemp, "30")
        ' The temperature goes both to the case's feed water and to the shared state the
        ' calculation reads.
        Assert.Equal({30.0, 30.0}, {Item().WaterFed.Temperature.Value, cState.dTemperature})
        Assert.Equal(0, EH.colMsg.Count)
    End Sub

    <Fact>
    Public Sub ReportTabRunsTheDesignAndShowsItsReports()
        OnePassTwoStages()
        ' Tab 4 runs the design; an empty list means the run showed no message box, and the report
        ' window is kept open for the checks below.
        Assert.Empty(Tab(4, True))
        Dim sDetail As String = Text(Form(Of frmReport)().AxWebBrowser2)
        Dim sShown As String = Text(oStart.Form.AxWebBrowser1)
        ' The Detail report (in its window) and the Overview (in the tab) hold the results; only
        ' the Detail report has the element details.
        Assert.StartsWith("Detailed report - MyProject", sDetail)
        Assert.StartsWith("Overview report - MyProject", sShown)
        For Each sText As String In {sDetail, sShown}
            ' Both reports print the permeate flow with two decimals after a tab, so the model
            ' value formatted the same way must appear in each.
            Assert.Contains("Permeate flow" & vbTab & Sys().Passes(1).permeate_stream.Flow.Value.ToString("0.00"), sText)
        Next
        Assert.Contains("Element details", sDetail)
        Assert.DoesNotContain("Element details", sShown)
        Assert.True(File.Exists(Item().ResultFileName & "Detail.html") AndAlso File.Exists(Item().ResultOverviewFileName & ".html"))
        Assert.True(oStart.Form.mnuEvaMain.Enabled)
        Assert.Equal("Run complete: 0 error(s).", oStart.Form.StatusBarPanel3.Text)
        For Each sFile As String In {"ROSAResults.xml", "img.gif"}
            ' A write time within the last minute shows this run wrote the results and image
            ' files, not an earlier one.
            Assert.True(File.GetLastWriteTime(Path.Combine(Application.StartupPath, sFile)) > Now.AddMinutes(-1), sFile)
        Next
        ' The flows balance at the recovery set, and the permeate is far less salty than the feed.
        With Sys()
            Assert.Equal(100.0, .feed_stream.Flow.Value, 1)
            Assert.Equal(.feed_stream.Flow.Value, .permeate_stream.Flow.Value + .Concentrate_Stream.Flow.Value, 2)
            ' The run meets the 75 % recovery to three decimals, and stage 1's concentrate is
            ' stage 2's whole feed.
            Assert.Equal(0.75, .permeate_stream.Flow.Value / .feed_stream.Flow.Value, 3)
            Assert.True(.permeate_stream.TDS.Value < 0.1 * .feed_stream.TDS.Value)
            Assert.Equal(.Passes(1).Stages(1).Concentrate_Stream.Flow.Value, .Passes(1).Stages(2).feed_stream.Flow.Value, 6)
        End With
        Link(Form(Of frmReport)(), "lnkClose")
        Assert.Equal(0, EH.colMsg.Count)
    End Sub

    <Fact>
    Public Sub ReportWindowPrintsAndOpensTheOverviewInASecondWindow()
        OnePassTwoStages()
        Tab(4, True)
        Dim oReport As frmReport = Form(Of frmReport)()
        ' The print links are only required to run without error here.
        Link(oReport, "lnkPrint")
        Link(oReport, "lnkPrintSetup")
        Link(oReport, "lnkNewWindow")
        Dim oReport2 As frmReport2 = Form(Of frmReport2)()
        Assert.StartsWith("Overview report - MyProject", Text(oReport2.AxWebBrowser1))
        Link(oReport2, "lnkPrint")
        Link(oReport2, "lnkPrintSetup")
        Link(oReport2, "lnkClose")
        Assert.Null(Form(Of frmReport2)())
        ' The second window is opened again so that closing the report can be shown to close it
        ' too.
        Link(oReport, "lnkNewWindow")
        ' Closing the report also closes its second window.
        Link(oReport, "lnkClose")
        Assert.Null(Form(Of frmReport)())
        Assert.Null(Form(Of frmReport2)())
    End Sub

    <Fact>
    Public Sub FeedPressurePumpEfficiencyAndBackPressureGoToTheRun()
        OnePassTwoStages()
        ' After OnePassTwoStages stage 2 is selected, yet the back pressure reaches both stages;
        ' stage 1 is then selected for the feed pressure.
        Type(oStart.Form.txtBackPress, "10")
        Answering(Sub() oStart.Form.cboStageInPass.SelectedIndex = 0)
        Type(oStart.Form.txtFeedPress, "150")
        Type(oStart.Form.txtPumpEff, "85")
        ' A pump efficiency typed as 85 is kept as the fraction 0.85.
        Assert.Equal({10.0, 10.0, 150.0, 0.85}, {Sys().Passes(1).Stages(1).BackPressure.Value, Sys().Passes(1).Stages(2).BackPressure.Value,
                                                 Sys().Passes(1).Stages(1).BoosterPump.Pressure.Value, Sys().Passes(1).Pump.Efficiency})
        Assert.Equal({"The requested applied pressure was substantially higher than maximum recommended operating pressure."}, Type(oStart.Form.txtFeedPress, "2500"))
        ' 2500 was refused, so 150 is typed again to leave a valid pressure for the run.
        Type(oStart.Form.txtFeedPress, "150")
        Assert.Empty(Tab(4))
        With Sys().Passes(1).Stages(1)
            ' The vessel's feed pressure plus the plumbing drop gives back the 150 the pump
            ' applies, and the stage permeate sits at the 10 of back pressure.
            Assert.Equal(150.0, .PressureVessels(1).feed_stream.Pressure.Value + .PressDropInPlumbing.Value, 1)
            Assert.Equal(10.0, .permeate_stream.Pressure.Value, 1)
        End With
        ' In bar the limit stays the same pressure: 150 bar is about 2175 psi, refused and not kept.
        Answering(Sub() oStart.Form.cboUnits.SelectedIndex = 2)
        ' Read after the switch to bar, so it is the already converted value the refused entry
        ' must leave unchanged.
        Dim dPress As Double = Sys().Passes(1).Stages(1).BoosterPump.Pressure.Value
        Assert.Equal({"The requested applied pressure was substantially higher than maximum recommended operating pressure."}, Type(oStart.Form.txtFeedPress, "150"))
        Assert.Equal(dPress, Sys().Passes(1).Stages(1).BoosterPump.Pressure.Value)
        ' Restores the first unit set.
        Answering(Sub() oStart.Form.cboUnits.SelectedIndex = 0)
        Assert.Equal(0, EH.colMsg.Count)
    End Sub

    <Fact>
    Public Sub BlendingAddsItsFlowToTheProductAndStageRecirculationToTheStageFeed()
        OnePassTwoStages()
        Click(oStart.Form.chkBlendPerm)
        Type(oStart.Form.txtBlendPermFlow, "15")
        ' The blended 15 is added on both sides: system feed 100 + 15 = 115 and product 75 + 15 =
        ' 90.
        Assert.Equal({115.0, 90.0}, {Sys().feed_stream.Flow.Value, Sys().permeate_stream.Flow.Value})
        Answering(Sub() oStart.Form.cboStageInPass.SelectedIndex = 0)
        Click(oStart.Form.chkRecirc1)
        Type(oStart.Form.txtPass1ConcFlow, "20")
        ' Recirculation is set with stage 1 selected; the recirculated stream holds 20, with 2
        ' kept as RecircleFrom.
        Assert.Equal({20.0, 2.0}, {Sys().Passes(1).Stages(1).RecircleStream.Flow.Value, CDbl(Sys().Passes(1).Stages(1).RecircleFrom)})
        AssertStreamsLinked()
        Assert.Empty(Tab(4))
        With Sys()
            Assert.Equal(.Passes(1).permeate_stream.Flow.Value + 15, .permeate_stream.Flow.Value, 2)
            Assert.Equal(.feed_stream.Flow.Value, .permeate_stream.Flow.Value + .Concentrate_Stream.Flow.Value, 2)
            ' The stage 1 feed is the pass feed plus the recirculated flow, 100 + 20 = 120.
            Assert.Equal(120.0, .Passes(1).Stages(1).feed_stream.Flow.Value, 1)
        End With
        Assert.Equal(0, EH.colMsg.Count)
    End Sub

    <Fact>
    Public Sub TwoPassesWithPhAdjustmentDegassingAndConcentrateRecycleConverge()
        OnePassTwoStages()
        Click(oStart.Form.rb2Pass)
        ' Adding pass 2 makes it current, so the recovery, stage 1 layout, dosing and degassing
        ' set next all apply to pass 2.
        Type(oStart.Form.txtConfigRecovery, "85")
        Stage(1, "2", "6")
        Choose(oStart.Form.cboDosingChem, "NaOH")
        Type(oStart.Form.txtAdjPh, "8")
        Click(oStart.Form.rbPctCarbonRem)
        Type(oStart.Form.txtPctDegas, "90")
        With Sys().Passes(2).SideFeed
            ' The 90 % typed for degassing is stored as 0.9, and the percent option chosen stores
            ' degas option 1.
            Assert.Equal({"NaOH", "8", "1", "0.9"}, {.Dosing_Chem.RName, CStr(.PH), CStr(.DegasOption), CStr(.DegasData)})
        End With
        Click(oStart.Form.rbCurrentPass1)
        Click(oStart.Form.chkRecirc2)
        ' This procedure sets pass 1's side stream to pass 2's concentrate flow, closing the
        ' concentrate recycle loop the check box opened.
        Answering(Sub() GetType(frmMain).GetMethod("CommandSetMaxPassRecycle_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oStart.Form, {Nothing, EventArgs.Empty}))
        Assert.Equal(Sys().Passes(2).Concentrate_Stream.Flow.Value, Sys().Passes(1).SideStream, 6)
        AssertStreamsLinked()
        Assert.Empty(Tab(4))
        With Sys()
            ' The recycle loop closes within the engine's tolerance, 0.1 %.
            For Each aPair As Double() In {New Double() {.feed_stream.Flow.Value, .permeate_stream.Flow.Value + .Concentrate_Stream.Flow.Value},
                                            New Double() {.Passes(1).permeate_stream.Flow.Value, .Passes(2).feed_stream.Flow.Value},
                                            New Double() {.Passes(1).SideStream, .Passes(2).Concentrate_Stream.Flow.Value}}
                ' Each pair must agree within ±0.1 %: 100 against 99.9 to 100.1.
                Assert.InRange(aPair(1), aPair(0) * 0.999, aPair(0) * 1.001)
            Next
            ' The NaOH dosing brings pass 2's stage 1 feed to the pH 8 set.
            Assert.Equal(8.0, .Passes(2).Stages(1).feed_stream.pH, 1)
        End With
        ' Pass 2 still offers the elements after the run.
        Click(oStart.Form.rbCurrentPass2)
        Assert.Equal("GB-8040", oStart.Form.cboElements.Text)
        Assert.Equal(0, EH.colMsg.Count)
    End Sub

    <Fact>
    Public Sub DiagramShowsEachStageAndAClickOnOneSelectsIt()
        Tab(3)
        Answering(Sub() oStart.Form.udStagesInPass.Value = 2)
        Click(oStart.Form.rb2Pass)
        ' Like's # matches one digit, so only the diagram's pass and stage boxes are taken, sorted
        ' by name.
        Dim aBoxes() As Control = oStart.Form.Panel1.Controls.Cast(Of Control).Where(Function(c) c.Name Like "P#S#").OrderBy(Function(c) c.Name).ToArray()
        Assert.Equal({"P1S1", "P1S2", "P2S1"}, aBoxes.Select(Function(c) c.Name))
        ' Control.OnClick raises the box's Click event as a mouse click would; index 1 is P1S2.
        Answering(Sub() GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(aBoxes(1), {EventArgs.Empty}))
        ' P1S2 selects pass 1, stage 2, so the stage combo moves to index 1 and only that box
        ' takes the active color.
        Assert.Equal({1, 2, 1}, {CInt(cState.nCurrentPass), CInt(cState.nCurrentStage), oStart.Form.cboStageInPass.SelectedIndex})
        Assert.Equal({cState.rgbInActiveColor, cState.rgbActiveColor, cState.rgbInActiveColor}, aBoxes.Select(Function(c) c.BackColor))
        Assert.Equal(0, EH.colMsg.Count)
    End Sub

End Class
