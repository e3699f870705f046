''' <summary>
''' Reads an XML description of a membrane separation system, builds an ROSystem object graph from
''' it, runs the calculation and writes the computed streams and units into a new result document.
''' RunSystem walks the root's direct children in document order and hands each known element to a
''' Parse routine. These routines resolve references by id through the system's stream, membrane and
''' element-type lists, so referenced items must appear earlier in the document. After parsing,
''' SetCalcOrder and DoCalc run, then ExportResults and ExportStream serialize the outcome. Each
''' helper traps its own exceptions into the shared EH.colMsg collection, which RunSystem logs and
''' returns.
''' </summary>
Public Class XMLEngine
    ''' <summary>
    ''' Counts ExportStream calls; RunSystem never resets it, so on a reused instance it keeps
    ''' growing across runs.
    ''' </summary>
    Dim nStreams As Integer
    ''' <summary>
    ''' Returns the collection of error and warning messages gathered during parsing, calculation
    ''' and export; an empty collection means nothing was reported. ResultDoc and dCompA are outputs
    ''' passed back through ByRef.
    ''' </summary>
    Public Function RunSystem(ByRef SysDoc As System.Xml.XmlDocument, ByRef ResultDoc As System.Xml.XmlDocument, _
            ByVal sStartup As String, ByVal bHysteresis As Boolean, ByVal dMaxTemp As Double, ByVal bUseNewVals As Boolean, _
            ByVal nRunNo As Int16, ByRef dCompA As Double) As Collection
        On Error GoTo ErrorHandler
        ' The arguments are copied into shared variables declared outside this class so that later
        ' steps can read them without extra parameters; ParseSystemFeed reads bHysteresisON,
        ' nRunNumber and dHysteresisMaxTemp from here.
        sStartPath = sStartup
        bHysteresisON = bHysteresis
        bUseNewValues = bUseNewVals
        dHysteresisMaxTemp = dMaxTemp
        nRunNumber = nRunNo
        ' The caller's value is seeded into the shared variable before the calculation and copied
        ' back into dCompA after it, so whatever value the run leaves there reaches the caller.
        dStoredCompositeAval = dCompA
        Dim sLogName As String = sStartup & "\CalcEngine.Log"
        ' FreeFile hands out an unused file number. OpenMode.Output creates or truncates the file,
        ' so each run replaces the previous CalcEngine.Log in the startup folder.
        LogFile = FreeFile()
        FileOpen(LogFile, sLogName, OpenMode.Output)
        PrintLine(LogFile, "ROSA.NET CalcEngine DLL Logfile")
        PrintLine(LogFile, Now)
        PrintLine(LogFile, "-------------------------------------")
        PrintLine(LogFile, "XMLEngine:RunSystem")

        ' Both shared objects are recreated on every run, so messages and solutes from an earlier
        ' run on the same process do not carry over.
        EH = New clsErrors
        SysSoluteList = New colComponents

        Dim currentnode As Xml.XmlNode
        Dim childnode As Xml.XmlNode
        Dim Sys As New ROSystem
        Dim nodename, ngxName As String
        Dim i As Int16
        'Step through XML Document and construct system object:
        childnode = SysDoc.DocumentElement()
        Sys.SystemName = GetNamedAttribute(childnode, "Name")

        ' Only direct children of the root are scanned. Element names not listed below, such as
        ' comments or unknown tags, fall through the Select and are skipped without any message.
        currentnode = childnode.FirstChild
        Do While Not currentnode Is Nothing
            nodename = currentnode.Name
            Select Case nodename
                ' Dispatch follows document order, and lookups only see items already parsed. A
                ' stage must therefore come after the stream, membrane and elementConstruction
                ' elements it names, and the solute vector must come before the feed that sets
                ' concentrations.
                Case "soluteVector" : ParseSoluteVector(currentnode, Sys)
                Case "membrane" : ParseMembrane(currentnode, Sys)
                Case "elementConstruction" : ParseElementType(currentnode, Sys)
                Case "stream" : ParseStream(currentnode, Sys)
                Case "stage" : ParseStage(currentnode, Sys)
                Case "convergence" : ParseConvergence(currentnode, Sys)
                Case "divergence" : ParseDivergence(currentnode, Sys)
                Case "feed" : ParseSystemFeed(currentnode, Sys)
                Case "permeate" : ParseSystemPermeate(currentnode, Sys)
                Case "concentrate" : ParseSystemConcentrate(currentnode, Sys)
                Case "pHadjust" : ParsepHadjust(currentnode, Sys)
            End Select
            currentnode = currentnode.NextSibling
        Loop

        'Perform DFS to set calculation order of unit objects in the system:
        Sys.SetCalcOrder()
        ' SetCalcOrder must run first, because DoCalc and ExportResults both work from the order
        ' it builds in SysObj.CalcOrder.
        Sys.DoCalc()

        ' A fresh document replaces whatever the caller passed in; because the parameter is ByRef,
        ' the caller receives this new object.
        ResultDoc = New Xml.XmlDocument
        ExportResults(Sys, ResultDoc)
        dCompA = dStoredCompositeAval
        PrintLine(LogFile, "--------------------------------")
        PrintLine(LogFile, "Exit CalcEngine DLL.")
        'Print warnings and errors to log.txt:
        If EH.colMsg.Count = 0 Then
            PrintLine(LogFile, "0 errors.")
        Else
            For i = 1 To EH.colMsg.Count
                PrintLine(LogFile, EH.colMsg.Item(i))
            Next
        End If
        PrintLine(LogFile, "--------------------------------")
        PrintLine(LogFile, "Closing file.")
        FileClose(LogFile)
        ' The Return sits before the label, so the handler is reached only when an exception
        ' escapes RunSystem's own statements.
        Return EH.colMsg 'return any errors
ErrorHandler:
        EH.colMsg.Add("*Exception in XMLEngine:RunSystem: " & Err.Description)
        FileClose(LogFile)
        Return EH.colMsg
    End Function
    ''' <summary>
    ''' Adds one solute per solute child, in document order, to the system's solute list. Any other
    ''' child name is skipped by the name test.
    ''' </summary>
    Private Sub ParseSoluteVector(ByRef xNode As System.Xml.XmlNode, ByRef SysObj As ROSystem)
        On Error GoTo ErrorHandler
        Dim subNode As System.Xml.XmlNode
        Dim sName As String
        Dim nCharge As Int16
        Dim dWeight, dDiffusionConstant As Double
        For Each subNode In xNode.ChildNodes 'from top of solutes to bottom
            If subNode.Name = "solute" Then
                sName = GetNamedAttribute(subNode, "name")
                ' Unlike Val, CType from a String throws on non-numeric text. The handler then
                ' records the message and skips all remaining solutes in the vector.
                nCharge = CType(GetNamedAttribute(subNode, "ionicCharge"), Int16)
                ' Val reads leading numeric text with a period as the decimal sign, skipping
                ' spaces, and yields 0 for Nothing or non-numeric text. For example, "58.44 g"
                ' gives 58.44.
                dWeight = Val(GetNamedAttribute(subNode, "molecularWeight"))
                dDiffusionConstant = Val(GetNamedAttribute(subNode, "diffusionConstant"))
                SysObj.SoluteList.Add(sName, nCharge, dWeight, dDiffusionConstant)
            End If
        Next
        ' Publishes the system's solute list through the shared variable once all solutes are
        ' added.
        SysSoluteList = SysObj.SoluteList
        Exit Sub
ErrorHandler:
        EH.colMsg.Add("*Exception in XMLEngine:ParseSoluteVector: " & Err.Description)
    End Sub
    ''' <summary>
    ''' Registers a named membrane and fills its coefficients from child elements; children with
    ''' other names are ignored. An exception stops reading the remaining children, but the membrane
    ''' stays in the list with whatever values were already set.
    ''' </summary>
    Private Sub ParseMembrane(ByRef xNode As System.Xml.XmlNode, ByRef SysObj As ROSystem)
        On Error GoTo ErrorHandler

        Dim subNode, internalNode As System.Xml.XmlNode
        Dim nodename As String
        Dim sName As String
        Dim M As New Membrane

        ' The membrane comes from MembraneList.Add, keyed by its name attribute, so that
        ' ParseStage can later resolve it with MembraneList.Item.
        M = SysObj.MembraneList.Add(GetNamedAttribute(xNode, "name"))

        For Each subNode In xNode.ChildNodes 'from top of membrane to bottom

            nodename = subNode.Name
            Select Case nodename
                Case "initialPerformanceFactor"
                    M.Initial_Performance_Factor = Val(subNode.InnerText)
                Case "Avalue"
                    M.A_value = Val(subNode.InnerText)
                Case "BforNa"
                    ' Each child inside BforNa carries a solute name and a value. The name indexes
                    ' the membrane's per-solute B value, and only the listed solutes are updated.
                    For Each internalNode In subNode.ChildNodes
                        sName = GetNamedAttribute(internalNode, "name")
                        M.B_value_Na_stream(sName).Value = Val(GetNamedAttribute(internalNode, "value"))
                    Next
                Case "BforMg"
                    For Each internalNode In subNode.ChildNodes
                        sName = GetNamedAttribute(internalNode, "name")
                        M.B_value_Mg_stream(sName).Value = Val(GetNamedAttribute(internalNode, "value"))
                    Next
                Case "BforCa"
                    For Each internalNode In subNode.ChildNodes
                        sName = GetNamedAttribute(internalNode, "name")
                        M.B_value_Ca_stream(sName).Value = Val(GetNamedAttribute(internalNode, "value"))
                    Next
                Case "foulingFactor"
                    M.Fouling_Factor = Val(subNode.InnerText)
                Case "leakageFactor"
                    M.leakage_factor = Val(subNode.InnerText)
                Case "percentPolysulfoneSolids"
                    M.PercentPolysulfoneSolids = Val(subNode.InnerText)
                Case "Bval_pH_CO_A"
                    M.pH_A = Val(subNode.InnerText)
                Case "Bval_pH_CO_B"
                    M.pH_B = Val(subNode.InnerText)
                Case "Bval_pH_CO_C"
                    M.pH_C = Val(subNode.InnerText)
                Case "Bval_pH_CO_D"
                    M.pH_D = Val(subNode.InnerText)
                Case "Bval_pH_CO_E"
                    M.pH_E = Val(subNode.InnerText)
                Case "Bval_pH_CO_F"
                    M.pH_F = Val(subNode.InnerText)
                Case "Bval_pH_CO_G"
                    M.pH_G = Val(subNode.InnerText)
                Case "Bval_pH_CO_CalcType"
                    ' CInt rounds the Val result to the nearest integer, with halves going to the
                    ' even number. For example, "2.6" gives 3 and "2.5" gives 2.
                    M.pH_CalcType = CInt(Val(subNode.InnerText))
                Case "A_TCF_Factor_Lo"
                    M.A_TCF_Factor_Lo = Val(subNode.InnerText)
                Case "A_TCF_Factor_Hi"
                    M.A_TCF_Factor_Hi = Val(subNode.InnerText)
                Case "B_TCF_Factor_Lo"
                    M.B_TCF_Factor_Lo = Val(subNode.InnerText)
                Case "B_TCF_Factor_Hi"
                    M.B_TCF_Factor_Hi = Val(subNode.InnerText)
            End Select
        Next
        Exit Sub

ErrorHandler:
        EH.colMsg.Add("*Exception in XMLEngine:ParseMembrane: " & Err.Description)
    End Sub
    ''' <summary>
    ''' Registers a named element construction in ElementTypeList and copies its geometric and
    ''' hydraulic parameters from child elements. Every value goes through Val, so malformed text
    ''' becomes 0 rather than raising an error.
    ''' </summary>
    Private Sub ParseElementType(ByRef xNode As System.Xml.XmlNode, ByRef SysObj As ROSystem)
        On Error GoTo ErrorHandler
        Dim sName As String
        Dim subNode As System.Xml.XmlNode
        Dim nodename As String
        Dim ElType As ElementType

        ElType = SysObj.ElementTypeList.Add(GetNamedAttribute(xNode, "name"))

        For Each subNode In xNode.ChildNodes

            nodename = subNode.Name
            Select Case nodename
                Case "effectiveSurfaceArea"
                    ElType.Effective_Surface_Area = Val(subNode.InnerText)
                Case "hydraulicDiameter"
                    ElType.Hydraulic_Diameter = Val(subNode.InnerText)
                Case "brineThickness"
                    ElType.Brine_Thickness = Val(subNode.InnerText)
                Case "leafLength"
                    ElType.Leaf_Length = Val(subNode.InnerText)
                Case "pathLength"
                    ElType.Path_Length = Val(subNode.InnerText)
                Case "pressureDropCoefficient"
                    ElType.Pressure_Drop_Coefficient = Val(subNode.InnerText)
                Case "pressureDropExponent"
                    ElType.Pressure_Drop_Exponent = Val(subNode.InnerText)
                Case "polarizationCoefficient"
                    ElType.Polarization_Coefficient = Val(subNode.InnerText)
                Case "polarizationExponent"
                    ElType.Polarization_Exponent = Val(subNode.InnerText)
                Case "bypassFlowFactor"
                    ElType.Bypass_Flow_Factor = Val(subNode.InnerText)
                Case "PWTID"
                    ' The ID and length fields are numeric too: "PWTID" text such as "0.75" is
                    ' stored as 0.75.
                    ElType.PWTID = Val(subNode.InnerText)
                Case "PWTLength"
                    ElType.PWTLength = Val(subNode.InnerText)
                Case "interConnID"
                    ElType.InterConnID = Val(subNode.InnerText)
                Case "interConnLength"
                    ElType.InterConnLength = Val(subNode.InnerText)
                Case "adapterID"
                    ElType.AdapterID = Val(subNode.InnerText)
                Case "adapterLength"
                    ElType.AdapterLength = Val(subNode.InnerText)
                Case "permOutletID"
                    ElType.PermOutletID = Val(subNode.InnerText)
                Case "avgLengthFactor"
                    ElType.AvgLengthFactor = Val(subNode.InnerText)

            End Select
        Next
        Exit Sub

ErrorHandler:
        EH.colMsg.Add("*Exception in XMLEngine:ParseElementType: " & Err.Description)
    End Sub
    ''' <summary>
    ''' Streams are created only here, by id and with no properties. Their flow, pressure and
    ''' solutes are filled later by ParseSystemFeed or by the calculation, and every unit parser
    ''' looks them up through this list.
    ''' </summary>
    Private Sub ParseStream(ByRef xNode As System.Xml.XmlNode, ByRef SysObj As ROSystem)
        On Error GoTo ErrorHandler
        Dim sName As String
        sName = GetNamedAttribute(xNode, "id")
        SysObj.StreamList.Add(sName)
        Exit Sub
ErrorHandler:
        EH.colMsg.Add("*Exception in XMLEngine:ParseStream: " & Err.Description)
    End Sub
    ''' <summary>
    ''' Builds a Stage from its feed, permeate and concentrate stream references, pump settings and
    ''' pressure vessel layout. Stream ids must already exist in StreamList.
    ''' </summary>
    Private Sub ParseStage(ByRef xNode As System.Xml.XmlNode, ByRef SysObj As ROSystem)
        On Error GoTo ErrorHandler

        Dim subnode, internalNode As System.Xml.XmlNode
        Dim nodename, ElTypeName, MembraneName As String
        Dim ElType As ElementType
        Dim M As Membrane
        Dim FeedStrmName As String
        Dim FeedStream, PermStream, CnctStream As Stream
        Dim VarPump As Pump
        Dim Sname As String = GetNamedAttribute(xNode, "id")
        Dim stg As New Stage
        stg.ID = Sname

        For Each subnode In xNode.ChildNodes
            nodename = subnode.Name
            Select Case nodename
                Case "feed"
                    FeedStrmName = GetNamedAttribute(subnode, "stream")
                    FeedStream = SysObj.StreamList.Item(FeedStrmName)
                    ' Setting FlowsTo on the feed stream links the stream to the stage that
                    ' consumes it; the permeate and concentrate streams get no back link.
                    FeedStream.FlowsTo = stg
                    stg.Feed_Stream = FeedStream
                Case "permeate"
                    FeedStrmName = GetNamedAttribute(subnode, "stream")
                    PermStream = SysObj.StreamList.Item(FeedStrmName)
                    stg.Permeate_Stream = PermStream
                Case "concentrate"
                    FeedStrmName = GetNamedAttribute(subnode, "stream")
                    CnctStream = SysObj.StreamList.Item(FeedStrmName)
                    stg.Concentrate_Stream = CnctStream
                Case "fixedPump"
                    ' A fixed pump only sets a boost pressure and an efficiency on the stage; no
                    ' Pump object is created, so stg.Pump stays unset and ExportResults writes no
                    ' variablePump element.
                    stg.Booster_Pump_Pressure = Val(GetNamedAttribute(subnode, "boost"))
                    stg.PumpEfficiency = Val(GetNamedAttribute(subnode, "efficiency"))
                Case "variablePump"
                    VarPump = New Pump
                    FeedStrmName = GetNamedAttribute(subnode, "stream")
                    FeedStream = SysObj.StreamList.Item(FeedStrmName)
                    VarPump.ControlStream = FeedStream
                    ' The variable pump's control stream gets a LoopsTo link back to this stage,
                    ' alongside the pump's setpoint and tolerance.
                    FeedStream.LoopsTo = stg
                    VarPump.Setpoint = Val(GetNamedAttribute(subnode, "setpoint"))
                    VarPump.Tolerance = Val(GetNamedAttribute(subnode, "tolerance"))
                    stg.Pump = VarPump
                    ' Both pump kinds write PumpEfficiency, so if a stage lists both, the later
                    ' child in the document wins.
                    stg.PumpEfficiency = Val(GetNamedAttribute(subnode, "efficiency"))
                Case "permeateBackPressure"
                    stg.Permeate_Backpressure = Val(subnode.InnerText)
                Case "numberOfPressureVessels"
                    ' The Val result is rounded when converted to Int16, with halves going to
                    ' even. For example, "3.7" gives 4 and "4.5" gives 4.
                    stg.Number_of_Pressure_Vessels = CType(Val(subnode.InnerText), Int16)
                Case "pressureVessel"
                    For Each internalNode In subnode.ChildNodes
                        ElTypeName = GetNamedAttribute(internalNode, "elementConstruction")
                        MembraneName = GetNamedAttribute(internalNode, "membrane")
                        ' Each child names an element construction and a membrane that must
                        ' already be registered. Element order in the vessel follows document
                        ' order.
                        stg.Pressure_Vessel.Element.Add(SysObj.ElementTypeList.Item(ElTypeName), SysObj.MembraneList.Item(MembraneName))
                    Next
                    ' The Element collection is 1-based: the vessel's feed is the first element's
                    ' feed and its concentrate is the last element's concentrate. With no child
                    ' elements, Item(1) raises an error and the handler skips the stage's
                    ' remaining children.
                    stg.Pressure_Vessel.Feed_Stream = stg.Pressure_Vessel.Element.Item(1).Feed_Stream
                    stg.Pressure_Vessel.Concentrate_Stream = stg.Pressure_Vessel.Element.Item(stg.Pressure_Vessel.Element.Count).Concentrate_Stream
                Case "pressureDropInPlumbing"
                    stg.Pressure_Drop_In_Plumbing = Val(subnode.InnerText)
            End Select
        Next

        ' No statement here adds stg to SysObj; the only links to it are FlowsTo on its feed
        ' stream and LoopsTo on a variable pump's control stream.
        Exit Sub

ErrorHandler:
        EH.colMsg.Add("*Exception in XMLEngine:ParseStage: " & Err.Description)
    End Sub
    ''' <summary>
    ''' Builds a Convergence joining two feed streams into one output. Both feeds get FlowsTo
    ''' pointing at it, while the output stream gets no link.
    ''' </summary>
    Private Sub ParseConvergence(ByRef xNode As System.Xml.XmlNode, ByRef SysObj As ROSystem)
        On Error GoTo ErrorHandler
        Dim subnode As System.Xml.XmlNode
        Dim nodename, FeedStrmName As String
        Dim FeedStream As Stream
        Dim SName As String = GetNamedAttribute(xNode, "id")
        Dim C As New Convergence
        C.ID = SName
        For Each subnode In xNode.ChildNodes
            nodename = subnode.Name
            Select Case nodename
                Case "feed1"
                    FeedStrmName = GetNamedAttribute(subnode, "stream")
                    FeedStream = SysObj.StreamList.Item(FeedStrmName)
                    FeedStream.FlowsTo = C
                    C.Feed1 = FeedStream
                Case "feed2"
                    FeedStrmName = GetNamedAttribute(subnode, "stream")
                    FeedStream = SysObj.StreamList.Item(FeedStrmName)
                    FeedStream.FlowsTo = C
                    C.Feed2 = FeedStream
                Case "output"
                    FeedStrmName = GetNamedAttribute(subnode, "stream")
                    FeedStream = SysObj.StreamList.Item(FeedStrmName)
                    C.OutFlow = FeedStream
            End Select
        Next

        Exit Sub

ErrorHandler:
        EH.colMsg.Add("*Exception in XMLEngine:ParseConvergence: " & Err.Description)
    End Sub
    ''' <summary>
    ''' Builds a Divergence splitting one feed into two outputs. Only output2 carries a flow
    ''' attribute, which is stored as FixedFlow.
    ''' </summary>
    Private Sub ParseDivergence(ByRef xNode As System.Xml.XmlNode, ByRef SysObj As ROSystem)
        On Error GoTo ErrorHandler
        Dim subnode As System.Xml.XmlNode
        Dim nodename, FeedStrmName As String
        Dim FeedStream As Stream
        Dim SName As String = GetNamedAttribute(xNode, "id")
        Dim Div As New Divergence
        Div.ID = SName

        For Each subnode In xNode.ChildNodes
            nodename = subnode.Name
            Select Case nodename
                Case "feed"
                    FeedStrmName = GetNamedAttribute(subnode, "stream")
                    FeedStream = SysObj.StreamList.Item(FeedStrmName)
                    FeedStream.FlowsTo = Div
                    Div.Feed = FeedStream
                Case "output1"
                    FeedStrmName = GetNamedAttribute(subnode, "stream")
                    FeedStream = SysObj.StreamList.Item(FeedStrmName)
                    Div.OutFlow1 = FeedStream
                Case "output2"
                    FeedStrmName = GetNamedAttribute(subnode, "stream")
                    FeedStream = SysObj.StreamList.Item(FeedStrmName)
                    Div.OutFlow2 = FeedStream
                    Div.FixedFlow = Val(GetNamedAttribute(subnode, "flow"))
            End Select
        Next
        Exit Sub
ErrorHandler:
        EH.colMsg.Add("*Exception in XMLEngine:ParseDivergence: " & Err.Description)
    End Sub
    ''' <summary>
    ''' Marks the referenced stream as the system feed and sets its flow, temperature, pH, pressure
    ''' and solute concentrations from the child elements.
    ''' </summary>
    Private Sub ParseSystemFeed(ByRef xNode As System.Xml.XmlNode, ByRef SysObj As ROSystem)
        On Error GoTo ErrorHandler
        Dim subnode As System.Xml.XmlNode
        Dim nodename, sName, SoluteName As String
        Dim Solutes As System.Xml.XmlNode
        Dim dConcentration As Double
        Dim FeedStream As Stream = SysObj.StreamList.Item(GetNamedAttribute(xNode, "stream"))
        SysObj.Feed = FeedStream
        For Each subnode In xNode.ChildNodes
            nodename = subnode.Name
            Select Case nodename
                Case "flow"
                    FeedStream.flow = Val(subnode.InnerText)
                Case "temperature"
                    FeedStream.temperature = Val(subnode.InnerText)
                    ' When hysteresis is on, the first run replaces the document temperature with
                    ' the maximum temperature. Because the check follows the read directly, the
                    ' override wins no matter what value the document gives.
                    If bHysteresisON And nRunNumber = 1 Then FeedStream.temperature = dHysteresisMaxTemp
                Case "pH"
                    FeedStream.pH = Val(subnode.InnerText)
                Case "pressure"
                    FeedStream.Pressure = Val(subnode.InnerText)
                Case "solutes"
                    For Each Solutes In subnode.ChildNodes
                        If Solutes.Name = "solute" Then
                            SoluteName = GetNamedAttribute(Solutes, "name")
                            dConcentration = Val(GetNamedAttribute(Solutes, "concentration"))
                            ' Concentrations are set by solute name on the feed stream; solutes
                            ' not listed keep whatever value the stream already had.
                            FeedStream.Solute(SoluteName).Concentration = dConcentration
                        End If
                    Next
            End Select
        Next
        Exit Sub
ErrorHandler:
        EH.colMsg.Add("*Exception in XMLEngine:ParseSystemFeed: " & Err.Description)
    End Sub
    ''' <summary>
    ''' Points the system permeate at an already registered stream; nothing else is read.
    ''' </summary>
    Private Sub ParseSystemPermeate(ByRef xNode As System.Xml.XmlNode, ByRef SysObj As ROSystem)
        On Error GoTo ErrorHandler
        Dim sName As String
        Dim PermStream As Stream
        sName = GetNamedAttribute(xNode, "stream")
        PermStream = SysObj.StreamList.Item(sName)
        SysObj.Permeate = PermStream
        Exit Sub
ErrorHandler:
        EH.colMsg.Add("*Exception in XMLEngine:ParseSystemPermeate: " & Err.Description)
    End Sub
    ''' <summary>
    ''' Points the system concentrate at an already registered stream; nothing else is read.
    ''' </summary>
    Private Sub ParseSystemConcentrate(ByRef xNode As System.Xml.XmlNode, ByRef SysObj As ROSystem)
        On Error GoTo ErrorHandler
        Dim sName As String
        Dim ConcentrateStream As Stream
        sName = GetNamedAttribute(xNode, "stream")
        ConcentrateStream = SysObj.StreamList.Item(sName)
        SysObj.Concentrate = ConcentrateStream
        Exit Sub
ErrorHandler:
        EH.colMsg.Add("*Exception in XMLEngine:ParseSystemConcentrate: " & Err.Description)
    End Sub
    ''' <summary>
    ''' Builds a pHadjust unit from its feed and output streams, a target pH with its dosing
    ''' chemical, and degasifier settings.
    ''' </summary>
    Private Sub ParsepHadjust(ByRef xNode As System.Xml.XmlNode, ByRef SysObj As ROSystem)
        On Error GoTo ErrorHandler
        Dim subnode As System.Xml.XmlNode
        Dim nodename, FeedStrmName As String
        Dim FeedStream As Stream
        Dim SName As String = GetNamedAttribute(xNode, "id")
        Dim ph As New pHadjust
        ph.ID = SName

        For Each subnode In xNode.ChildNodes
            nodename = subnode.Name
            Select Case nodename
                Case "feed"
                    FeedStrmName = GetNamedAttribute(subnode, "stream")
                    FeedStream = SysObj.StreamList.Item(FeedStrmName)
                    FeedStream.FlowsTo = ph
                    ph.Feed = FeedStream
                Case "output"
                    FeedStrmName = GetNamedAttribute(subnode, "stream")
                    FeedStream = SysObj.StreamList.Item(FeedStrmName)
                    ph.OutFlow = FeedStream
                Case "adjustment"
                    ph.pH = Val(GetNamedAttribute(subnode, "pH"))
                    ph.DosingChem = GetNamedAttribute(subnode, "DosingChem")
                Case "degasifier"
                    ' CShort rounds the Val result, so a DegasType of "1.6" becomes 2.
                    ph.DegasType = CShort(Val(GetNamedAttribute(subnode, "DegasType")))
                    ph.DegasAmount = Val(GetNamedAttribute(subnode, "DegasAmount"))
            End Select
        Next
        Exit Sub
ErrorHandler:
        EH.colMsg.Add("*Exception in XMLEngine:ParsepHadjust: " & Err.Description)
    End Sub

    ''' <summary>
    ''' A missing attribute makes Attributes(name) return Nothing, and reading .Value on it raises
    ''' an error. The handler records a message and the function returns Nothing, so callers
    ''' continue with Nothing, which Val turns into 0.
    ''' </summary>
    Private Function GetNamedAttribute(ByRef xNode As System.Xml.XmlNode, ByRef strAttribName As String) As String
        On Error GoTo ErrorHandler
        ' The result is preset so that the error path, which has no Return of its own, yields
        ' Nothing.
        GetNamedAttribute = Nothing 'clean return
        Return xNode.Attributes(strAttribName).Value
ErrorHandler:
        EH.colMsg.Add("*Exception in XMLEngine:GetNamedAttribute: " & Err.Description)
    End Function
    ''' <summary>
    ''' Evaluates strChildName as an XPath relative to xNode and returns the first match's Value, or
    ''' DBNull.Value when nothing matches. Element nodes have a Value of Nothing in System.Xml, so
    ''' an element match also yields DBNull.Value.
    ''' </summary>
    Private Function GetNamedChild(ByRef xNode As System.Xml.XmlNode, ByRef strChildName As String)
        On Error GoTo ErrorHandler
        GetNamedChild = DBNull.Value ''clean return
        Dim xChild As System.Xml.XmlNode
        xChild = xNode.SelectSingleNode(strChildName)
        If Not xChild Is Nothing Then
            GetNamedChild = xChild.Value
            If GetNamedChild = Nothing Then GetNamedChild = DBNull.Value
        End If
        Exit Function
ErrorHandler:
        EH.colMsg.Add("*Exception in XMLEngine:GetNamedChild: " & Err.Description)
    End Function
    ''' <summary>
    ''' Writes every stream, then each calculated unit in calculation order, then the system feed,
    ''' permeate and concentrate references, all under one system element.
    ''' </summary>
    Private Sub ExportResults(ByRef SysObj As ROSystem, ByRef SysDoc As System.Xml.XmlDocument)
        On Error GoTo ErrorHandler
        Dim strmNode, stageNode, subNode, internalNode As System.Xml.XmlElement
        Dim Cunit As CalcUnit
        ' The root element is attached to the document only at the end. An exception anywhere in
        ' between leaves SysDoc with no root element, only the handler's message.
        Dim sysNode As System.Xml.XmlElement = SysDoc.CreateElement("system")
        sysNode.SetAttribute("Name", SysObj.SystemName)
        Dim strm As New Stream("XMLEngine.ExportResults")
        Dim el As New Element

        ' Export all Stream Properties
        For Each strm In SysObj.StreamList
            strmNode = SysDoc.CreateElement("stream")
            strmNode.SetAttribute("id", strm.ID)
            ExportStream(strm, strmNode, SysDoc)
            sysNode.AppendChild(strmNode)
        Next
        ' Export Calculated Stage Properties
        Dim stg As Stage
        Dim rv As pHadjust
        Dim Conv As Convergence
        Dim Div As Divergence
        Dim Unit As New CalcUnit
        For Each Unit In SysObj.CalcOrder
            ' TypeName gives the runtime class name of the unit. Only the four names below are
            ' exported, and units of any other class are left out.
            Select Case TypeName(Unit.Cobject)
                Case "Stage"
                    stg = CType(Unit.Cobject, Stage)
                    stageNode = SysDoc.CreateElement("stage")
                    stageNode.SetAttribute("id", stg.ID)
                    subNode = SysDoc.CreateElement("feed")
                    subNode.SetAttribute("stream", stg.Feed_Stream.ID)
                    stageNode.AppendChild(subNode)
                    subNode = SysDoc.CreateElement("permeate")
                    subNode.SetAttribute("stream", stg.Permeate_Stream.ID)
                    stageNode.AppendChild(subNode)
                    subNode = SysDoc.CreateElement("concentrate")
                    subNode.SetAttribute("stream", stg.Concentrate_Stream.ID)
                    stageNode.AppendChild(subNode)
                    subNode = SysDoc.CreateElement("pressureDropInPlumbing")
                    ' Str writes numbers with a period decimal sign and a leading space for
                    ' non-negative values. For example, 1.5 becomes " 1.5" and -2 becomes "-2".
                    subNode.InnerText = Str(stg.Pressure_Drop_In_Plumbing)
                    stageNode.AppendChild(subNode)
                    subNode = SysDoc.CreateElement("permeateBackPressure")
                    subNode.InnerText = Str(stg.Permeate_Backpressure)
                    stageNode.AppendChild(subNode)
                    subNode = SysDoc.CreateElement("numberOfPressureVessels")
                    subNode.InnerText = Str(stg.Number_of_Pressure_Vessels)
                    stageNode.AppendChild(subNode)
                    subNode = SysDoc.CreateElement("boostPressure")
                    subNode.InnerText = Str(stg.Booster_Pump_Pressure)
                    stageNode.AppendChild(subNode)
                    subNode = SysDoc.CreateElement("pumpEfficiency")
                    subNode.InnerText = Str(stg.PumpEfficiency)
                    stageNode.AppendChild(subNode)
                    subNode = SysDoc.CreateElement("pumpPower")
                    subNode.InnerText = Str(stg.PumpPower)
                    stageNode.AppendChild(subNode)
                    If Not stg.Pump Is Nothing Then
                        subNode = SysDoc.CreateElement("variablePump")
                        subNode.SetAttribute("stream", stg.Pump.ControlStream.ID)
                        subNode.SetAttribute("setpoint", Str(stg.Pump.Setpoint))
                        subNode.SetAttribute("tolerance", Str(stg.Pump.Tolerance))
                        subNode.SetAttribute("p", Str(stg.Pump.P))
                        subNode.SetAttribute("i", Str(stg.Pump.I))
                        subNode.SetAttribute("d", Str(stg.Pump.D))
                        stageNode.AppendChild(subNode)
                    End If
                    ' The pressure vessel element nests full stream states: the vessel feed, a
                    ' permeate and concentrate for each element in order, then the vessel permeate
                    ' and concentrate.
                    subNode = SysDoc.CreateElement("pressureVessel")
                    internalNode = SysDoc.CreateElement("feed")

                    ExportStream(stg.Pressure_Vessel.Feed_Stream, internalNode, SysDoc)

                    subNode.AppendChild(internalNode)
                    For Each el In stg.Pressure_Vessel.Element
                        internalNode = SysDoc.CreateElement("element")
                        internalNode.SetAttribute("elementConstruction", el.ElementType.ID)
                        internalNode.SetAttribute("membrane", el.Membrane.ID)
                        strmNode = SysDoc.CreateElement("permeate")

                        ExportStream(el.Permeate_Stream, strmNode, SysDoc)

                        internalNode.AppendChild(strmNode)
                        strmNode = SysDoc.CreateElement("concentrate")

                        ExportStream(el.Concentrate_Stream, strmNode, SysDoc)

                        internalNode.AppendChild(strmNode)
                        subNode.AppendChild(internalNode)
                    Next
                    internalNode = SysDoc.CreateElement("permeate")

                    ExportStream(stg.Pressure_Vessel.Permeate_Stream, internalNode, SysDoc)

                    subNode.AppendChild(internalNode)
                    internalNode = SysDoc.CreateElement("concentrate")

                    ExportStream(stg.Pressure_Vessel.Concentrate_Stream, internalNode, SysDoc)

                    subNode.AppendChild(internalNode)
                    stageNode.AppendChild(subNode)
                    sysNode.AppendChild(stageNode)
                Case "Convergence"
                    Conv = CType(Unit.Cobject, Convergence)
                    stageNode = SysDoc.CreateElement("convergence")
                    stageNode.SetAttribute("id", Conv.ID)
                    subNode = SysDoc.CreateElement("feed1")
                    subNode.SetAttribute("stream", Conv.Feed1.ID)
                    stageNode.AppendChild(subNode)
                    subNode = SysDoc.CreateElement("feed2")
                    subNode.SetAttribute("stream", Conv.Feed2.ID)
                    stageNode.AppendChild(subNode)
                    subNode = SysDoc.CreateElement("output")
                    subNode.SetAttribute("stream", Conv.OutFlow.ID)
                    stageNode.AppendChild(subNode)
                    sysNode.AppendChild(stageNode)
                Case "Divergence"
                    Div = CType(Unit.Cobject, Divergence)
                    stageNode = SysDoc.CreateElement("divergence")
                    stageNode.SetAttribute("id", Div.ID)
                    subNode = SysDoc.CreateElement("feed")
                    subNode.SetAttribute("stream", Div.Feed.ID)
                    stageNode.AppendChild(subNode)
                    subNode = SysDoc.CreateElement("output1")
                    subNode.SetAttribute("stream", Div.OutFlow1.ID)
                    stageNode.AppendChild(subNode)
                    subNode = SysDoc.CreateElement("output2")
                    subNode.SetAttribute("stream", Div.OutFlow2.ID)
                    subNode.SetAttribute("flow", Str(Div.FixedFlow))
                    stageNode.AppendChild(subNode)
                    sysNode.AppendChild(stageNode)
                Case "pHadjust"
                    rv = CType(Unit.Cobject, pHadjust)
                    stageNode = SysDoc.CreateElement("pHadjust")
                    stageNode.SetAttribute("id", rv.ID)
                    subNode = SysDoc.CreateElement("feed")
                    subNode.SetAttribute("stream", rv.Feed.ID)
                    stageNode.AppendChild(subNode)
                    subNode = SysDoc.CreateElement("output")
                    subNode.SetAttribute("stream", rv.OutFlow.ID)
                    stageNode.AppendChild(subNode)
                    subNode = SysDoc.CreateElement("adjustment")
                    subNode.SetAttribute("pH", Str(rv.pH))
                    subNode.SetAttribute("DosingChem", rv.DosingChem)
                    ' DosingAmount is an output only; ParsepHadjust reads no such attribute. The
                    ' degasifier settings are not exported.
                    subNode.SetAttribute("DosingAmount", Str(rv.DosingAmount))
                    stageNode.AppendChild(subNode)
                    sysNode.AppendChild(stageNode)
            End Select

        Next
        ' Export System Feed, Permeate, and Concentrate
        subNode = SysDoc.CreateElement("feed")
        ' These three references require the document to have contained feed, permeate and
        ' concentrate elements. Otherwise the .ID access raises an error and the root is never
        ' attached.
        subNode.SetAttribute("stream", SysObj.Feed.ID)
        sysNode.AppendChild(subNode)
        subNode = SysDoc.CreateElement("permeate")
        subNode.SetAttribute("stream", SysObj.Permeate.ID)
        sysNode.AppendChild(subNode)
        subNode = SysDoc.CreateElement("concentrate")
        subNode.SetAttribute("stream", SysObj.Concentrate.ID)
        sysNode.AppendChild(subNode)
        SysDoc.AppendChild(sysNode)

        Exit Sub
ErrorHandler:
        EH.colMsg.Add("*Exception in XMLEngine:ExportResults: " & Err.Description)
    End Sub
    ''' <summary>
    ''' Appends to xNode the stream's flow, pH, pressure, temperature, osmotic pressure and a
    ''' solutes list, in that order, all as Str-formatted text.
    ''' </summary>
    Private Sub ExportStream(ByRef strm As Stream, ByRef xNode As System.Xml.XmlElement, ByRef SysDoc As System.Xml.XmlDocument)
        On Error GoTo ErrorHandler
        nStreams = nStreams + 1
        Dim subNode As System.Xml.XmlElement
        Dim internalNode As System.Xml.XmlElement
        Dim SoluteNode As System.Xml.XmlElement
        Dim s As New Solute
        subNode = SysDoc.CreateElement("flow")
        subNode.InnerText = Str(strm.flow)
        xNode.AppendChild(subNode)

        subNode = SysDoc.CreateElement("pH")
        subNode.InnerText = Str(strm.pH)
        xNode.AppendChild(subNode)

        subNode = SysDoc.CreateElement("pressure")
        subNode.InnerText = Str(strm.Pressure)
        xNode.AppendChild(subNode)

        subNode = SysDoc.CreateElement("temperature")
        subNode.InnerText = Str(strm.temperature)
        xNode.AppendChild(subNode)

        subNode = SysDoc.CreateElement("osmoticPressure")
        subNode.InnerText = Str(strm.osmotic_pressure)
        xNode.AppendChild(subNode)

        subNode = SysDoc.CreateElement("solutes")
        ' One solute element is written per entry in the stream's solute collection, each with its
        ' name and concentration.
        For Each s In strm.Solute
            internalNode = SysDoc.CreateElement("solute")
            internalNode.SetAttribute("name", s.ID)
            internalNode.SetAttribute("concentration", Str(s.Concentration))
            subNode.AppendChild(internalNode)
        Next
        xNode.AppendChild(subNode)
        Exit Sub
ErrorHandler:
        EH.colMsg.Add("*Exception in XMLEngine:ExportStream: " & Err.Description)
    End Sub
End Class
