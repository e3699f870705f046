Imports System.Xml
Imports System.Xml.Linq
Imports Xunit

''' <summary>
''' Runs systems through XMLEngine.RunSystem, the way the program calls the engine.
''' </summary>
Public Class XMLEngineTests

    ' name, charge, molecular weight, diffusion constant, feed mg/l
    Private Shared ReadOnly Ions As Object(,) = {
        {"NH4", 1, 18.04, 1.957, 0}, {"K", 1, 39.1, 1.957, 10}, {"NA", 1, 22.99, 1.334, 900},
        {"MG", 2, 24.305, 0.706, 20}, {"CA", 2, 40.08, 0.792, 60}, {"SR", 2, 87.62, 0.791, 0},
        {"BA", 2, 137.33, 0.847, 0}, {"CO3", -2, 60.01, 0.923, 0.5}, {"HCO3", -1, 61.02, 1.185, 150},
        {"NO3", -1, 62.0, 1.902, 0}, {"CL", -1, 35.45, 2.032, 1300}, {"F", -1, 19.0, 1.475, 0},
        {"SO4", -2, 96.06, 1.065, 200}, {"SIO2", 0, 60.08, 1.0, 10}, {"H3BO3", 0, 61.83, 1.07, 0},
        {"H2BO3", -1, 60.83, 0.9, 0}, {"OH", -1, 17.01, 5.273, 0}, {"H2CO3", 0, 62.03, 1.92, 20}}

    ''' <summary>
    ''' Builds one element per row of Ions, in table order. "vector" gives the solute definitions
    ''' (charge, molecular weight, diffusion constant), and "feed" gives the feed concentrations.
    ''' Any other form gives the membrane B values, so "B" is only a label here.
    ''' </summary>
    Private Shared Function Solutes(ByVal sForm As String) As IEnumerable(Of XElement)
        Dim lst As New List(Of XElement)
        For i As Integer = 0 To Ions.GetUpperBound(0)
            Select Case sForm
                Case "vector" : lst.Add(<solute name=<%= Ions(i, 0) %> ionicCharge=<%= Ions(i, 1) %> molecularWeight=<%= Ions(i, 2) %> diffusionConstant=<%= Ions(i, 3) %>/>)
                Case "feed" : lst.Add(<solute name=<%= Ions(i, 0) %> concentration=<%= Ions(i, 4) %>/>)
                ' Uncharged solutes (SIO2, H3BO3, H2CO3) get a B value of 0.0005 and every charged
                ' ion gets 0.00001.
                Case Else : lst.Add(<Bvalue name=<%= Ions(i, 0) %> value=<%= If(Ions(i, 1) = 0, "0.0005", "0.00001") %>/>)
            End Select
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Each stage has zero plumbing drop and back pressure, and two vessels of nElements elements,
    ''' all of construction E8 and membrane M1. A Nothing pump adds no pump element, as the second
    ''' stage in the permeate convergence test needs.
    ''' </summary>
    Private Shared Function Stage(ByVal sID As String, ByVal nFeed As Integer, ByVal nPerm As Integer, ByVal nConc As Integer, ByVal oPump As XElement, Optional ByVal nElements As Integer = 6) As XElement
        Return <stage id=<%= sID %>><feed stream=<%= nFeed %>/><permeate stream=<%= nPerm %>/><concentrate stream=<%= nConc %>/>
                   <pressureDropInPlumbing>0</pressureDropInPlumbing><permeateBackPressure>0</permeateBackPressure><%= oPump %>
                   <numberOfPressureVessels>2</numberOfPressureVessels>
                   <pressureVessel><%= From i In Enumerable.Range(1, nElements) Select <element elementConstruction="E8" membrane="M1"/> %></pressureVessel>
               </stage>
    End Function

    ''' <summary>
    ''' A brackish feed of 60 gpm into the given units, with streams 1 to nStreams.
    ''' </summary>
    Private Shared Function RunSystem(ByVal nStreams As Integer, ByVal nPerm As Integer, ByVal nConc As Integer, ByVal oUnits As XElement(), ByRef Result As XmlDocument, Optional ByVal oPermeateTube As XElement() = Nothing) As Collection
        ' Streams 1 to nStreams are declared empty, stream 1 carries the feed, and the units
        ' follow in the order the caller gives. oPermeateTube, when given, becomes extra children
        ' of the E8 construction. Na, Mg and Ca all share the same B values.
        Dim x = <system Name="Test">
                    <soluteVector><%= Solutes("vector") %></soluteVector>
                    <elementConstruction name="E8"><effectiveSurfaceArea>37</effectiveSurfaceArea><brineThickness>0.0007</brineThickness>
                        <leafLength>0.9</leafLength><pathLength>0.9</pathLength><pressureDropCoefficient>1</pressureDropCoefficient>
                        <pressureDropExponent>-0.5</pressureDropExponent><polarizationCoefficient>1</polarizationCoefficient>
                        <polarizationExponent>0.5</polarizationExponent><%= oPermeateTube %></elementConstruction>
                    <membrane name="M1"><Avalue>0.00007</Avalue><foulingFactor>1</foulingFactor><percentPolysulfoneSolids>15</percentPolysulfoneSolids>
                        <BforNa><%= Solutes("B") %></BforNa><BforMg><%= Solutes("B") %></BforMg><BforCa><%= Solutes("B") %></BforCa></membrane>
                    <%= From i In Enumerable.Range(1, nStreams) Select <stream id=<%= i %>/> %>
                    <feed stream="1"><flow>60</flow><temperature>25</temperature><pH>7.5</pH><pressure>0</pressure>
                        <solutes><%= Solutes("feed") %></solutes></feed>
                    <permeate stream=<%= nPerm %>/><concentrate stream=<%= nConc %>/>
                    <%= oUnits %>
                </system>
        ' The literal is built with LINQ to XML, but the engine takes an XmlDocument, so it is
        ' reparsed from text.
        Dim oSys As New XmlDocument
        oSys.LoadXml(x.ToString())
        Dim dCompA As Double
        ' Result receives the solved system and the returned Collection holds the engine's
        ' messages. dCompA is passed but no test reads it.
        Return New RosaCalcEngine.XMLEngine().RunSystem(oSys, Result, IO.Path.GetTempPath(), False, 25, False, 1, dCompA)
    End Function

    ''' <summary>
    ''' A stream without a flow node throws here, because SelectSingleNode gives Nothing. Val turns
    ''' empty text into 0.
    ''' </summary>
    Private Shared Function Flow(ByVal oDoc As XmlDocument, ByVal nStream As Integer) As Double
        Return Val(oDoc.SelectSingleNode("/system/stream[@id='" & nStream & "']/flow").InnerText)
    End Function

    ''' <summary>
    ''' Reads the concentration attribute of one solute in one stream of the result, with the same
    ''' throw on a missing node.
    ''' </summary>
    Private Shared Function Conc(ByVal oDoc As XmlDocument, ByVal nStream As Integer, ByVal sIon As String) As Double
        Return Val(oDoc.SelectSingleNode("/system/stream[@id='" & nStream & "']/solutes/solute[@name='" & sIon & "']/@concentration").Value)
    End Function

    ''' <summary>
    ''' Lists the id of each direct child of system that has an id and is not a stream, in document
    ''' order, each followed by ";". The tests expect this order to differ from the input order, for
    ''' example "S1 C1;P1 S1;P1 D1;" for the recycle loop.
    ''' </summary>
    Private Shared Function UnitOrder(ByVal oDoc As XmlDocument) As String
        Dim s As String = ""
        For Each n As XmlNode In oDoc.SelectNodes("/system/*[@id and name()!='stream']")
            s &= n.Attributes("id").Value & ";"
        Next
        Return s
    End Function

    ''' <summary>
    ''' Any message starting with "*" fails the test and shows that message.
    ''' </summary>
    Private Shared Sub AssertNoFailure(ByVal colMsg As Collection)
        For Each sMsg As String In colMsg
            Assert.False(sMsg.StartsWith("*"), sMsg)
        Next
        ' Collection is 1-based, so colMsg(colMsg.Count) is the last message, and an empty
        ' collection throws here.
        Assert.StartsWith("Converged", CStr(colMsg(colMsg.Count)))
    End Sub

    <Fact>
    Public Sub OneStageSplitsFeedIntoPermeateAndConcentrate()
        Dim oResult As XmlDocument = Nothing
        ' The pump holds permeate stream 2 at 30 of the 60 feed, so recovery is 50% and
        ' concentrate stream 3 should carry the other 30.
        Dim colMsg = RunSystem(3, 2, 3, {Stage("P1 S1", 1, 2, 3, <variablePump stream="2" setpoint="30" tolerance="0.01" efficiency="0.8"/>)}, oResult)
        AssertNoFailure(colMsg)
        Assert.Equal(60, Flow(oResult, 2) + Flow(oResult, 3), 3)
        Assert.Equal(30, Flow(oResult, 2), 1)
        ' The permeate must keep under 5% of the feed's sodium, and the concentrate must hold more
        ' than the feed.
        Assert.True(Conc(oResult, 2, "NA") < 0.05 * Conc(oResult, 1, "NA"))
        Assert.True(Conc(oResult, 3, "NA") > Conc(oResult, 1, "NA"))
    End Sub

    <Fact>
    Public Sub OneElementVesselsTakeThePermeateThroughTheAdapterOnEveryStage()
        ' With one element per vessel that element is the permeate outlet on odd and even stages
        ' alike, so the stage number changes nothing.
        Dim dPressure(1) As Double
        For Each nStage As Integer In {1, 2}
            Dim oResult As XmlDocument = Nothing
            ' The permeate tube sizes give the element an adapter and outlet, so this exercises
            ' the permeate pressure path.
            AssertNoFailure(RunSystem(3, 2, 3, {Stage("P1 S" & nStage, 1, 2, 3, <variablePump stream="2" setpoint="5" tolerance="0.01" efficiency="0.8"/>, 1)}, oResult,
                                      {<PWTID>0.5</PWTID>, <PWTLength>40</PWTLength>, <interConnID>0.5</interConnID>, <interConnLength>6</interConnLength>,
                                       <adapterID>1</adapterID>, <adapterLength>4</adapterLength>, <permOutletID>1</permOutletID>, <avgLengthFactor>0.5</avgLengthFactor>}))
            ' The boost pressure of each run is compared to 6 decimals after the loop.
            dPressure(nStage - 1) = Val(oResult.SelectSingleNode("/system/stage/boostPressure").InnerText)
        Next
        Assert.Equal(dPressure(0), dPressure(1), 6)
    End Sub

    <Fact>
    Public Sub ConcentrateRecycleConvergesInLoopOrder()
        ' 1 feed -> C1 -> 2 -> S1 -> 3 permeate, 4 -> D1 -> 5 concentrate, 6 recycled to C1
        Dim oResult As XmlDocument = Nothing
        ' The units are given as C1, D1, S1 but must be solved in loop order C1, S1, D1. Stream 2
        ' is 60 feed plus 10 recycled, so 70. The pump fixes permeate stream 3 at 40, and stream 5
        ' leaves 20.
        Dim colMsg = RunSystem(6, 3, 5, {
            <convergence id="S1 C1"><feed1 stream="1"/><feed2 stream="6"/><output stream="2"/></convergence>,
            <divergence id="P1 D1"><feed stream="4"/><output1 stream="5"/><output2 stream="6" flow="10"/></divergence>,
            Stage("P1 S1", 2, 3, 4, <variablePump stream="3" setpoint="40" tolerance="0.01" efficiency="0.8"/>)}, oResult)
        AssertNoFailure(colMsg)
        Assert.Equal("S1 C1;P1 S1;P1 D1;", UnitOrder(oResult))
        Assert.Equal(70, Flow(oResult, 2), 1)
        Assert.Equal(10, Flow(oResult, 6), 3)
        ' Mass balance: what leaves as permeate and concentrate equals the 60 feed, since the
        ' recycle stays inside the loop.
        Assert.Equal(60, Flow(oResult, 3) + Flow(oResult, 5), 1)
        ' The recycled concentrate raises the salt that the stage sees above the raw feed's.
        Assert.True(Conc(oResult, 2, "NA") > Conc(oResult, 1, "NA"))
    End Sub

    <Fact>
    Public Sub PermeateConvergenceWaitsForTheSecondStage()
        ' 1 feed -> S1 -> 2 permeate, 3 concentrate -> S2 -> 4 permeate, 5 concentrate; C1 joins 2 and 4 into 6
        Dim oResult As XmlDocument = Nothing
        ' C1 is listed first but needs stream 4 from S2, so it must be solved last. The only pump
        ' sits on S1 and controls the combined permeate stream 6 at 40.
        Dim colMsg = RunSystem(6, 6, 5, {
            <convergence id="P1 C1"><feed1 stream="2"/><feed2 stream="4"/><output stream="6"/></convergence>,
            Stage("P1 S1", 1, 2, 3, <variablePump stream="6" setpoint="40" tolerance="0.01" efficiency="0.8"/>),
            Stage("P1 S2", 3, 4, 5, Nothing)}, oResult)
        AssertNoFailure(colMsg)
        Assert.Equal("P1 S1;P1 S2;P1 C1;", UnitOrder(oResult))
        Assert.Equal(40, Flow(oResult, 6), 1)
        ' The joined stream must equal the sum of both stages' permeate, and with concentrate
        ' stream 5 it must account for the 60 feed.
        Assert.Equal(Flow(oResult, 2) + Flow(oResult, 4), Flow(oResult, 6), 3)
        Assert.Equal(60, Flow(oResult, 5) + Flow(oResult, 6), 1)
    End Sub

End Class
