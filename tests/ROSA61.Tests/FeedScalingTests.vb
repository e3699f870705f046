Imports System.Reflection
Imports C1.Win.C1TrueDBGrid
Imports Xunit

''' <summary>
''' The feed water and scaling jobs through the main window's own procedures, on
''' a brackish well water typed into the ion grid as a user does.
''' </summary>
<Collection("Program")>
Public Class FeedScalingTests
    Implements IDisposable

    ' The ion grid's columns: mg/l, ppm as CaCO3 and meq/l.
    Private Const MGL As Integer = 3, CACO3 As Integer = 4, MEQ As Integer = 6

    Private ReadOnly oStart As ProgramStart

    Public Sub New(ByVal oFixture As ProgramStart)
        oStart = oFixture
        ' Work handed to the program's thread runs in the caller's culture; the program's own
        ' culture is the one Main sets from the settings, en-US by default.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        oStart.CallAnswering({DialogResult.OK}, "mnuNew_Click", Nothing, EventArgs.Empty)
    End Sub

    ' Each test starts and leaves a new default project.
    Public Sub Dispose() Implements IDisposable.Dispose
        oStart.CallAnswering({DialogResult.OK}, "mnuNew_Click", Nothing, EventArgs.Empty)
    End Sub

    Private Function Case1() As cROSAProjItem
        Return oStart.Project()(1)
    End Function

    Private Shared Function Conc(ByVal oW As cWater, ByVal sIon As String) As Double
        Return oW.Impurities(oW.fdSoluteIndex(sIon)).Concentration.Value
    End Function

    ''' <summary>
    ''' Types a value into the ion's row of a column of the ion grid: the grid writes it to the bound
    ''' row and then raises AfterColUpdate with the column's index.
    ''' </summary>
    Private Sub TypeIn(ByVal nCol As Integer, ByVal sIon As String, ByVal sValue As String)
        oStart.Run(Sub()
                       Dim oIons As clsIonTable = CType(GetType(frmMain).GetField("IonT", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oStart.Form), clsIonTable)
                       oIons.IonTable.Rows(Case1().WaterFed.fdSoluteIndex(sIon) - 1)(nCol) = sValue
                   End Sub)
        oStart.Call("TDBGridIons_AfterColUpdate", Nothing, New ColEventArgs(nCol))
    End Sub

    ''' <summary>
    ''' Ticks "Specify individual solutes" and types the well water in mg/l (cations exceed anions by
    ''' about 0.3 meq/l).
    ''' </summary>
    Private Sub EnterWater()
        oStart.Run(Sub() oStart.Form.chkEnterSolutes.Checked = True)
        For Each s As String In {"NA=150", "MG=20", "CA=80", "HCO3=250", "CL=200", "SO4=100", "SIO2=15", "H3BO3=0.5"}
            TypeIn(MGL, s.Split("="c)(0), s.Split("="c)(1))
        Next
    End Sub

    ''' <summary>
    ''' Sets a text box as a user types into it, then runs its Leave handler, answering any message.
    ''' </summary>
    Private Function Enter(ByVal oBox As TextBox, ByVal sText As String) As List(Of String)
        oStart.Run(Sub() oBox.Text = sText)
        Return oStart.CallAnswering({DialogResult.OK}, oBox.Name & "_Leave", Nothing, EventArgs.Empty)
    End Function

    Private Function ScalingCell(ByVal sRow As String, ByVal sCol As String) As String
        Return CType(oStart.Form.TDBGridScaling.DataSource, DataTable).Select("COL_SCALE_HEADER = '" & sRow & "'")(0)(sCol).ToString()
    End Function

    <Fact>
    Public Sub FeedTdsIsSplitIntoBalancedSodiumAndChloride()
        Enter(oStart.Form.txtFeedTDS, "1000")
        Dim oW As cWater = Case1().WaterFed
        Assert.Equal(1000, Conc(oW, "NA") + Conc(oW, "CL"), 3)
        Assert.Equal(Conc(oW, "NA") / 22.99, Conc(oW, "CL") / 35.453, 3)
    End Sub

    <Fact>
    Public Sub IonsTypedInEachColumnReachTheFeedAndLeaveTheOtherIons()
        EnterWater()
        TypeIn(CACO3, "SO4", "104.2")
        TypeIn(MEQ, "K", "0.5")
        Dim oW As cWater = Case1().WaterFeeds(1)
        Assert.Equal(104.2 * 96.06 / 100, Conc(oW, "SO4"), 2)
        Assert.Equal(0.5 * 39.098, Conc(oW, "K"), 3)
        ' An edit in one row leaves the other rows as entered, not recomputed from their rounded figures.
        Assert.Equal({150.0, 20.0, 80.0, 200.0}, {Conc(oW, "NA"), Conc(oW, "MG"), Conc(oW, "CA"), Conc(oW, "CL")})
        ' HCO3 at pH 7.6 brings its CO3, and the TDS box shows the sum.
        Assert.InRange(Conc(oW, "CO3"), 0.5, 1.5)
        Assert.Equal(CDbl(oStart.Form.txtFeedTDS.Text), Case1().WaterFed.TDS.Value, 1)
    End Sub

    <Fact>
    Public Sub EachChargeBalanceButtonLeavesNoImbalance()
        For Each sButton As String In {"btnAdjNaOrCl_Click", "btnAdjCaOrSO4_Click", "btnAdjCations_Click", "btnAdjAnions_Click", "btnAdjBoth_Click"}
            oStart.CallAnswering({DialogResult.OK}, "mnuNew_Click", Nothing, EventArgs.Empty)
            EnterWater()
            Dim oW As cWater = Case1().WaterFeeds(1)
            Assert.InRange(oW.TotalCations - oW.TotalAnions, 0.2, 0.4)
            oStart.Call(sButton, Nothing, EventArgs.Empty)
            Assert.Equal(0, oW.TotalCations - oW.TotalAnions, 3)
            ' Silica carries no charge and is left as it is.
            Assert.Equal(15, Conc(oW, "SIO2"), 4)
        Next
        Assert.Equal("0.00", oStart.Form.lblBalanceVal.Text)
    End Sub

    <Fact>
    Public Sub FeedPhMovesCarbonateAndTemperatureWarns()
        EnterWater()
        Dim oW As cWater = Case1().WaterFeeds(1)
        oStart.Run(Sub() oStart.Form.TabControl1.SelectedIndex = 2)
        oStart.Call("TabControl1_Click", Nothing, EventArgs.Empty)
        Dim dCO3 As Double = Conc(oW, "CO3"), dCO2 As Double = Case1().WaterFed.Equi_CO2

        Enter(oStart.Form.txtFeedPh, "6.5")
        oStart.Call("TabControl1_Click", Nothing, EventArgs.Empty)
        Assert.Equal(6.5, Case1().WaterFed.pH)
        Assert.Equal(250, Conc(oW, "HCO3"), 3)
        Assert.True(Conc(oW, "CO3") < dCO3 / 10)
        Assert.True(Case1().WaterFed.Equi_CO2 > dCO2 * 5)
        ' A pH outside 0 to 14 is refused and the box shows the feed's pH again.
        Enter(oStart.Form.txtFeedPh, "15")
        Assert.Equal({"6.5", 6.5}, {oStart.Form.txtFeedPh.Text, oW.pH})

        Assert.Equal({"TempHigh"}, Enter(oStart.Form.txtFeedTemp, "50"))
        Assert.Equal(50, oW.Temperature.Value)
        Assert.Equal({"TempBeyondLimit"}, Enter(oStart.Form.txtFeedTemp, "70"))
        Assert.Equal({"45", 50.0}, {oStart.Form.txtFeedTemp.Text, oW.Temperature.Value})
    End Sub

    <Fact>
    Public Sub SecondFeedStreamMixesByItsShareAndIsRemovedWithTheSpinner()
        EnterWater()
        ' Cancelling the share's InputBox adds no stream and puts the spinner back.
        oStart.Answering({DialogResult.Yes}, Sub() oStart.Form.udFeedStreams.Value = 2, Sub(f) f.DialogResult = DialogResult.Cancel)
        Assert.Equal({1, 1}, {Case1().WaterFeeds.Count, CInt(oStart.Form.udFeedStreams.Value)})
        ' After its message and its InputBox for the share (30%), the spinner's add path adds the
        ' stream and shares out the rest.
        Assert.Equal(2S, oStart.Call("AddWater2Feeds", "", 0.3))
        oStart.Call("RecalcFeedPct", 30.0, 2S)
        oStart.Run(Sub() oStart.Form.udFeedStreams.Value = 2)
        oStart.Call("DisplayFeedPct", 2S, "")
        TypeIn(MGL, "NA", "100")
        Enter(oStart.Form.txtFeedPct, "50")
        Assert.Equal({0.5, 0.5}, {Case1().WaterFeeds(1).Feeding_Fraction, Case1().WaterFeeds(2).Feeding_Fraction})
        Assert.Equal(125, Conc(Case1().WaterFed, "NA"), 3)

        oStart.Run(Sub() oStart.Form.udFeedStreams.Value = 1)
        Assert.Equal(1, Case1().WaterFeeds.Count)
        Assert.Equal(1, Case1().WaterFeeds(1).Feeding_Fraction)
        Assert.Equal(150, Conc(Case1().WaterFed, "NA"), 3)
    End Sub

    <Fact>
    Public Sub WaterTypeAndSmallCommercialFlagChangeTheLists()
        oStart.Run(Sub() oStart.Form.cboWater.SelectedIndex = 5)
        Assert.Equal(6S, Case1().WaterFeeds(1).WaterType_ID)
        Assert.Equal({"GS-4040", "GS-8040"}, oStart.Form.cboElements.Items.Cast(Of Object).Select(Function(o) oStart.Form.cboElements.GetItemText(o)))
        oStart.Run(Sub() oStart.Form.chkSmallComm.Checked = True)
        Assert.Equal(2, oStart.Form.cboWater.Items.Count)
        ' Seawater is not in the small-commercial list: the list's first type is chosen, and the
        ' feed keeps its name.
        Assert.Equal("Surface Water (SDI < 5)", Case1().WaterFeeds(1).Water_Type)
        oStart.Run(Sub() oStart.Form.cboWater.SelectedIndex = 0)
        Assert.Equal({"GB-2540", "GB-4040"}, oStart.Form.cboElements.Items.Cast(Of Object).Select(Function(o) oStart.Form.cboElements.GetItemText(o)))
        oStart.Run(Sub() oStart.Form.chkSmallComm.Checked = False)
    End Sub

    ''' <summary>
    ''' Clicks a water library button and, in the library window it opens, picks or names the water
    ''' and presses the window's Load or Save button.
    ''' </summary>
    Private Sub UseWaterLibrary(ByVal sButton As String, ByVal sWater As String)
        Dim bDone As Boolean
        oStart.Form.BeginInvoke(Sub()
                                    oStart.Form.GetType().GetMethod(sButton, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oStart.Form, {Nothing, EventArgs.Empty})
                                    bDone = True
                                End Sub)
        Dim dtEnd As Date = Now.AddSeconds(30)
        Do Until bDone Or Now > dtEnd
            Threading.Thread.Sleep(100)
            For Each f As frmWaterLib In Application.OpenForms.OfType(Of frmWaterLib).ToArray()
                If f.Visible Then f.Invoke(Sub()
                                               If f.txtName.Enabled Then f.txtName.Text = sWater Else f.lstWaters.SelectedItem = sWater
                                               f.btnOK.PerformClick()
                                           End Sub)
            Next
        Loop
        Assert.True(bDone)
    End Sub

    <Fact>
    Public Sub FeedSavedToTheWaterLibraryLoadsBackIntoTheFeed()
        Dim sFile As String = IO.Path.Combine(Application.StartupPath, "WaterLibrary", "FeedScalingTests.xml")
        EnterWater()
        Enter(oStart.Form.txtFeedPh, "8.8")
        Enter(oStart.Form.txtFeedTemp, "20")
        Dim oW As cWater = Case1().WaterFeeds(1)
        Dim aBefore = oW.Impurities.Cast(Of cSolute).Take(15).Select(Function(o) o.Concentration.Value).ToArray()
        UseWaterLibrary("btnSaveWaterProfile_Click", "FeedScalingTests")

        TypeIn(MGL, "NA", "10")
        TypeIn(MGL, "H3BO3", "3")
        Enter(oStart.Form.txtFeedPh, "7")
        Enter(oStart.Form.txtFeedTemp, "30")
        UseWaterLibrary("btnWaterLib_Click", "FeedScalingTests")
        IO.File.Delete(sFile)

        Assert.Equal({8.8, 20.0}, {oW.pH, oW.Temperature.Value})
        Dim aAfter = oW.Impurities.Cast(Of cSolute).Take(15).Select(Function(o) o.Concentration.Value).ToArray()
        For i As Integer = 0 To 14
            Assert.Equal(aBefore(i), aAfter(i), 0.02)
        Next
    End Sub

    ''' <summary>
    ''' Opens the Scaling tab as a user does and returns the messages it shows.
    ''' </summary>
    Private Function ScalingTab() As List(Of String)
        oStart.Run(Sub() oStart.Form.TabControl1.SelectedIndex = 2)
        Return oStart.CallAnswering({DialogResult.OK}, "TabControl1_Click", Nothing, EventArgs.Empty)
    End Function

    <Fact>
    Public Sub ScalingTableShowsTheConcentrateAtTheRecoveryAndTemperature()
        ' Without an ion analysis the tab asks for one and goes back to the feed tab.
        Assert.Equal({"A complete feed water analysis is required for scaling calculation." & vbNewLine & "'Specify Individual Solutes' must be selected in the 'Feed Data' tab."}, ScalingTab())
        Assert.Equal(1, oStart.Form.TabControl1.SelectedIndex)
        EnterWater()
        ScalingTab()
        Assert.Equal({"Recovery can not be greater than 100%."}, Enter(oStart.Form.txtScalingRecovery, "120"))
        Enter(oStart.Form.txtScalingRecovery, "75")
        Dim o As cROSAProjItem = Case1()
        Assert.Equal(4 * Conc(o.WaterFed, "HCO3"), Conc(o.Fed_Rejected, "HCO3"), 3)
        Assert.Equal(o.WaterFed.pH + Math.Log10(4), o.Fed_Rejected.pH, 3)
        ' By hand: Ca 320, HCO3 1000, TDS 4 x 818.8 and pH 7.6 + log 4 give, at 25 °C,
        ' LSI = pH - (2.268 - 0.183 + 0.05 log TDS - log(Ca/40000) - log(HCO3/61000)) = 2.059.
        Assert.Equal(2.059, o.Fed_Rejected.Lsi, 3)
        Assert.Equal({"Feed", "Adj. Feed", "Concentrate"}, {oStart.Form.TDBGridScaling.Columns(1).Caption, oStart.Form.TDBGridScaling.Columns(2).Caption, oStart.Form.TDBGridScaling.Columns(3).Caption})
        Assert.Equal(o.Fed_Rejected.Lsi.ToString("0.000"), ScalingCell("LSI", "COL_SCALE_REJECT"))
        Assert.StartsWith("Antiscalants are required.", oStart.Form.txtScaleInfo.Text)
        ' Warmer water scales more.
        Enter(oStart.Form.txtScalingTemp, "35")
        Assert.True(o.Fed_Rejected.Lsi > 2.159)
    End Sub

    <Fact>
    Public Sub TargetPhDoseRaisesThePhWithBaseAndLowersItWithAcidOrToATargetLsi()
        EnterWater()
        ScalingTab()
        Dim o As cROSAProjItem = Case1()
        ' The chemical is picked before pH adjustment is chosen, as a user may.
        oStart.Run(Sub() oStart.Form.cboScalingDosingChem.SelectedIndex = 2)      ' NaOH
        oStart.Run(Sub() oStart.Form.rbUserAdjPh.Checked = True)
        Enter(oStart.Form.txtScalePh, "8.5")
        oStart.Call("btnCalScalePh_Click", Nothing, EventArgs.Empty)
        Assert.Equal(8.5, o.Fed_Adjusted.pH)
        Assert.True(Conc(o.Fed_Adjusted, "NA") > Conc(o.WaterFed, "NA") AndAlso Conc(o.Fed_Adjusted, "CO3") > Conc(o.WaterFed, "CO3"))
        Assert.True(o.Fed_Adjusted.Equi_CO2 < o.WaterFed.Equi_CO2)
        ' An acid can't hold the raised pH: the box says so, and the acid is taken with its ID.
        Assert.StartsWith("pH value cannot be higher", oStart.Answering({DialogResult.OK}, Sub() oStart.Form.cboScalingDosingChem.SelectedIndex = 0)(0))
        Assert.Equal(goRosa.GetDescID(goDosingChems, "H2SO4"), o.Dosing_Chem.ID)

        oStart.Run(Sub() oStart.Form.rbNoChem.Checked = True)
        oStart.Run(Sub() oStart.Form.cboScalingDosingChem.SelectedIndex = 0)      ' H2SO4
        oStart.Run(Sub() oStart.Form.rbUserAdjPh.Checked = True)
        Enter(oStart.Form.txtScalePh, "6.5")
        oStart.Call("btnCalScalePh_Click", Nothing, EventArgs.Empty)
        Assert.Equal(6.5, o.Fed_Adjusted.pH)
        Assert.True(Conc(o.Fed_Adjusted, "HCO3") < Conc(o.WaterFed, "HCO3") AndAlso Conc(o.Fed_Adjusted, "SO4") > Conc(o.WaterFed, "SO4"))
        Assert.True(o.AcidAdded.Value > 0)

        oStart.Run(Sub() oStart.Form.txtScaleConc.Text = "0")
        oStart.Call("btnCalScaleConc_Click", Nothing, EventArgs.Empty)
        Assert.InRange(o.Fed_Adjusted.pH, 5.0, 7.5)
        Assert.Equal("0.000", ScalingCell("LSI", "COL_SCALE_REJECT"))
        ' The search for the target works on water of its own: the feed keeps what was entered.
        Assert.Equal(7.6, o.WaterFeeds(1).pH)
        Assert.Equal(250, Conc(o.WaterFeeds(1), "HCO3"), 3)
    End Sub

    <Fact>
    Public Sub DosingChemicalMovesThePhOneWayOnly()
        EnterWater()
        ScalingTab()
        oStart.Run(Sub() oStart.Form.rbUserAdjPh.Checked = True)                  ' H2SO4, the first chemical
        Enter(oStart.Form.txtScalePh, "8.5")
        Assert.Equal({"pH value cannot be higher than the pH of the original feed when adjusting pH with H2SO4."},
                     oStart.CallAnswering({DialogResult.OK}, "btnCalScalePh_Click", Nothing, EventArgs.Empty))
        Assert.Equal("pH value cannot be lower than the pH of the original feed when adjusting pH with NaOH.", oStart.Call("ChkpHOnDosing", 6.5, "NaOH", ""))
        Assert.Equal({"", ""}, {oStart.Call("ChkpHOnDosing", 6.5, "HCl", ""), oStart.Call("ChkpHOnDosing", 7.6, "NaOH", "")})
    End Sub

    <Fact>
    Public Sub SofteningLeavesTheSetCalciumAndMagnesiumLeakage()
        EnterWater()
        ScalingTab()
        oStart.Run(Sub() oStart.Form.rbIonExch.Checked = True)
        Enter(oStart.Form.txtCaLeak, "2")
        Enter(oStart.Form.txtMgLeak, "1")
        Dim o As cROSAProjItem = Case1()
        Assert.Equal({2.0, 1.0}, {Conc(o.Fed_Adjusted, "CA"), Conc(o.Fed_Adjusted, "MG")})
        ' The hardness taken out comes back as sodium, equivalent for equivalent.
        Assert.Equal(150 + (78 * 2 / 40.078 + 19 * 2 / 24.305) * 22.99, Conc(o.Fed_Adjusted, "NA"), 3)
        Assert.True(o.Fed_Rejected.Lsi < o.WaterFed.Lsi)
    End Sub

    <Fact>
    Public Sub ConcentrateOfTwoPassesWithRecycleTakesItsFactorFromThePassFlows()
        oStart.Run(Sub() oStart.Form.rb2Pass.Checked = True)
        oStart.Call("rb2Pass_Click", Nothing, EventArgs.Empty)
        oStart.Run(Sub() oStart.Form.rbCurrentPass1.Checked = True)
        oStart.Call("rbCurrentPass1_Click", Nothing, EventArgs.Empty)
        Enter(oStart.Form.txtPass2ConcFlow, "0.1")
        EnterWater()
        ScalingTab()
        ' The concentrate is pass 1's: the factor is the system feed over pass 1's concentrate flow,
        ' not the one from the scaling recovery.
        With Case1()
            Assert.Equal(.RO_System.feed_stream.Flow.Value / .RO_System.Passes(1).Concentrate_Stream.Flow.Value, Conc(.Fed_Rejected, "HCO3") / Conc(.Fed_Adjusted, "HCO3"), 6)
            Assert.NotEqual(1 / (1 - .ScalingRecovery), Conc(.Fed_Rejected, "HCO3") / Conc(.Fed_Adjusted, "HCO3"), 3)
        End With
    End Sub
End Class
