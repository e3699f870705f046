' Translates an in-memory reverse-osmosis system model (cROSASys with passes, stages, convergences
' and divergences) into an XML input document for the ROSA runtime, and reads the runtime's XML
' results back into the same model. FillSystemXML writes the solutes, element constructions,
' membranes, streams and unit elements, and fills a StreamMap that links the model's stream IDs to
' the runtime's stream numbers. LoadResultsXML must be given that same StreamMap, because it uses
' it to route each result stream back to every model stream that the result stands for.
' FindSystemStream and FindPassStream turn an (index, type code) pair stored on a model object
' into a model stream ID, using the private type constants below. Every routine traps errors with
' On Error, hands them to EH.LogError with its own label and returns early rather than raising to
' the caller.
Option Strict Off
Option Explicit On
Module ROSAruntime
    ''' <summary>
    ''' Source and destination type codes stored on passes, stages, convergences and divergences.
    ''' FindSystemStream and FindPassStream compare against them in Select Case, and a code that a
    ''' function does not list leaves its result at 0.
    ''' </summary>
    Private Const SYSTEM_PERMEATE_OUTPUT As Short = 101
    Private Const SYSTEM_CONCENTRATE_OUTPUT As Short = 102
    Private Const PASS_PERMEATE_OUTPUT As Short = 111
    Private Const PASS_CONCENTRATE_OUTPUT As Short = 121
    Private Const STAGE_FEED As Short = 200
    Private Const STAGE_PERMEATE_OUTPUT As Short = 201
    Private Const STAGE_CONCENTRATE_OUTPUT As Short = 202
    Private Const PASS_FEED As Short = 211
    ''' <summary>
    ''' TANK_FEED is resolved to the fixed model ID -1, the same ID LoadResultsXML gives the system
    ''' feed stream.
    ''' </summary>
    Private Const TANK_FEED As Short = 212
    Private Const CONVERGENCE_FEED1 As Short = 300
    Private Const CONVERGENCE_FEED2 As Short = 301
    Private Const CONVERGENCE_OUTPUT As Short = 302
    Private Const DIVERGENCE_FEED As Short = 400
    Private Const DIVERGENCE_OUTPUT1 As Short = 401
    Private Const DIVERGENCE_OUTPUT2 As Short = 402
    Dim nCount As Short

    ''----------------------------------------------------------------------------
    '' FillSystemXML
    ''
    '' This procedure traverses the passed system data structure and creates
    '' an xml document for the ROSA runtime module.
    ''----------------------------------------------------------------------------
    Public Sub FillSystemXML(ByRef oROSASys As cROSASys, ByRef oSystem As Xml.XmlDocument, ByRef Smap As StreamMap)
        ' On any error control jumps to ErrHandler and the sub ends. In that case the closing
        ' AppendChild is skipped, so oSystem gets no system element, and Smap may hold only part
        ' of the mapping.
        On Error GoTo ErrHandler
        Dim oSolute As cSolute
        Dim Idx As Short
        Dim strMemb As String
        Dim strRO As String
        Dim strName As String
        Dim strMembrane As String
        Dim intSourceID As Short
        Dim oBvalue As cBValue
        Dim oConvergence As cConvergence
        Dim oDivergence As cDivergence
        Dim oElement As cElement
        Dim oList, oElemList As Xml.XmlElement
        Dim oPass As cSystemPass
        Dim oStage As cStage
        Dim oNode, oChild As Xml.XmlElement

        Dim skipPump As Boolean

        ' define stream mapping system->ROSA for output
        '  solutes ->ROSA            solutes<-ROSA
        '  system->  passes       passes ->system
        '     passes-> feed       pass feeds-> stage feeds
        '     stages-> flows
        '     stages -> permeate convergence fees

        'start with the system object
        Dim oSystem2 As Xml.XmlElement = oSystem.CreateElement("system")
        ' The root element takes the system's SName; every other element built below hangs under
        ' this node until it is attached to the document at the end.
        oSystem2.SetAttribute("Name", oROSASys.SName)
        ' The iteration cap sent to the runtime is a fixed value and is not read from the model.
        oSystem2.SetAttribute("MaxIterations", "100")
        Dim xComp As Xml.XmlElement
        'create solute element
        oList = oSystem.CreateElement("soluteVector")

        ' The solute vector follows the order of the system feed's impurities. The same short
        ' names identify solutes in the feed element below and are matched again by name when
        ' LoadStream reads results.
        For Each oSolute In oROSASys.feed_stream.Impurities
            xComp = oSystem.CreateElement("solute")
            xComp.SetAttribute("name", oSolute.Component.Short_Name)
            xComp.SetAttribute("ionicCharge", CStr(oSolute.Component.Charge))
            ' Str always uses a period as decimal separator regardless of locale and puts a
            ' leading space before non-negative numbers, so Str(18.5) gives " 18.5". Every numeric
            ' value in this document is formatted this way, which keeps it independent of regional
            ' settings.
            xComp.SetAttribute("molecularWeight", Str(oSolute.Component.WM.Value))
            xComp.SetAttribute("diffusionConstant", Str(oSolute.Component.DiffusionCnst))
            oList.AppendChild(xComp)
        Next
        oSystem2.AppendChild(oList)

        ' strMemb and strRO are comma-delimited lists of names already written. They make each
        ' element construction and each membrane appear only once in the document, however many
        ' passes, stages or elements share it.
        strMemb = ""
        strRO = ""
        ' for each pass and stage
        For Each oPass In oROSASys.Passes
            For Each oStage In oPass.Stages
                '   for each element
                For Each oElement In oStage.PressureVessels("1").Elements
                    'if this element construction has not been written yet
                    strName = "," & oElement.Ele_Type & ","
                    ' Wrapping the name in commas makes InStr match whole entries only. After
                    ' types "A" and "B" are written strMemb is ",A,,B,", so ",A," is found while a
                    ' later type "AB" searches for ",AB," and is not.
                    If InStr(strMemb, strName) = 0 Then
                        '     write this element construction
                        oList = oSystem.CreateElement("elementConstruction")
                        ' Because each construction is written once, the geometry values come from
                        ' the first element met with this Ele_Type; later elements of the same
                        ' type contribute nothing here.
                        oList.SetAttribute("name", oElement.Ele_Type)
                        xComp = oSystem.CreateElement("effectiveSurfaceArea")
                        xComp.InnerText = Str(oElement.Effective_Surface_Area.Value)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("hydraulicDiameter")
                        xComp.InnerText = Str(oElement.Hydraulic_Diameter.Value)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("brineThickness")
                        xComp.InnerText = Str(oElement.brineThickness.Value)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("leafLength")
                        xComp.InnerText = Str(oElement.Leaf_Length.Value)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("pathLength")
                        xComp.InnerText = Str(oElement.pathLength.Value)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("pressureDropCoefficient")
                        xComp.InnerText = Str(oElement.PressDropCoefficient)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("pressureDropExponent")
                        xComp.InnerText = Str(oElement.PressDropExponent)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("polarizationCoefficient")
                        xComp.InnerText = Str(oElement.PolarizationCoefficient)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("polarizationExponent")
                        xComp.InnerText = Str(oElement.PolarizationExponent)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("bypassFlowFactor")
                        xComp.InnerText = Str(oElement.ByPassFlowFactor)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("PWTID")
                        xComp.InnerText = Str(oElement.PWTID)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("PWTLength")
                        xComp.InnerText = Str(oElement.PWTLength)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("interConnID")
                        xComp.InnerText = Str(oElement.InterConnID)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("interConnLength")
                        xComp.InnerText = Str(oElement.InterConnLength)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("adapterID")
                        xComp.InnerText = Str(oElement.AdapterID)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("adapterLength")
                        xComp.InnerText = Str(oElement.AdapterLength)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("permOutletID")
                        xComp.InnerText = Str(oElement.PermOutletID)
                        oList.AppendChild(xComp)
                        xComp = oSystem.CreateElement("avgLengthFactor")
                        ' When EnablePWTdP is off the average length factor is sent as zero
                        ' instead of the element's own value.
                        If oROSASys.EnablePWTdP Then
                            xComp.InnerText = Str(oElement.AvgLengthFactor)
                        Else
                            xComp.InnerText = Str(0.0)
                        End If
                        oList.AppendChild(xComp)
                        ' The construction is attached before its name is added to strMemb, so the
                        ' list only ever names constructions that were actually written.
                        oSystem2.AppendChild(oList)

                        strMemb &= strName
                    End If

                    '   for each membrane
                    With oElement.Membrane
                        ' if this membrane has not been written yet
                        strMembrane = .MTypeCode & " -ff:" & Str(.fouling_factor)
                        strName = "," & strMembrane & ","
                        ' Same whole-entry test as for constructions, applied to the membrane key
                        ' list strRO.
                        If InStr(strRO, strName) = 0 Then
                            'write the membrane element
                            oList = oSystem.CreateElement("membrane")
                            oList.SetAttribute("name", strMembrane)
                            xComp = oSystem.CreateElement("initialPerformanceFactor")
                            xComp.InnerText = Str(.initial_performance_factor)
                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("Avalue")
                            xComp.InnerText = Str(.A_value.Value)
                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("foulingFactor")
                            xComp.InnerText = Str(.fouling_factor)
                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("leakageFactor")
                            xComp.InnerText = Str(.leakage_factor)
                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("percentPolysulfoneSolids")
                            xComp.InnerText = Str(.dPercentPolySulfoneSolids)
                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("A_TCF_Factor_Lo")
                            xComp.InnerText = Str(.A_TCF_Factor_Lo)
                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("A_TCF_Factor_Hi")
                            xComp.InnerText = Str(.A_TCF_Factor_Hi)
                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("B_TCF_Factor_Lo")
                            xComp.InnerText = Str(.B_TCF_Factor_Lo)
                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("B_TCF_Factor_Hi")
                            xComp.InnerText = Str(.B_TCF_Factor_Hi)
                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("BforNa")
                            ' Each of the three B-value groups lists one Bvalue child per entry of
                            ' the membrane's matching collection, named by component short name.
                            For Each oBvalue In .B_value_Na_stream
                                oChild = oSystem.CreateElement("Bvalue")
                                oChild.SetAttribute("name", oBvalue.Component.Short_Name)
                                oChild.SetAttribute("value", Str(oBvalue.Qty.Value))
                                xComp.AppendChild(oChild)
                            Next oBvalue

                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("BforMg")
                            For Each oBvalue In .B_value_Mg_stream
                                oChild = oSystem.CreateElement("Bvalue")
                                oChild.SetAttribute("name", oBvalue.Component.Short_Name)
                                oChild.SetAttribute("value", Str(oBvalue.Qty.Value))
                                xComp.AppendChild(oChild)
                            Next oBvalue
                            oList.AppendChild(xComp)

                            xComp = oSystem.CreateElement("BforCa")
                            For Each oBvalue In .B_value_Ca_stream
                                oChild = oSystem.CreateElement("Bvalue")
                                oChild.SetAttribute("name", oBvalue.Component.Short_Name)
                                oChild.SetAttribute("value", Str(oBvalue.Qty.Value))
                                xComp.AppendChild(oChild)
                            Next oBvalue
                            oList.AppendChild(xComp)

                            ' The seven Bval_pH_CO coefficients and the calculation type are
                            ' copied unchanged from the membrane.
                            xComp = oSystem.CreateElement("Bval_pH_CO_A")
                            xComp.InnerText = Str(.BVal_pH_CO_A)
                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("Bval_pH_CO_B")
                            xComp.InnerText = Str(.BVal_pH_CO_B)
                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("Bval_pH_CO_C")
                            xComp.InnerText = Str(.BVal_pH_CO_C)
                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("Bval_pH_CO_D")
                            xComp.InnerText = Str(.BVal_pH_CO_D)
                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("Bval_pH_CO_E")
                            xComp.InnerText = Str(.BVal_pH_CO_E)
                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("Bval_pH_CO_F")
                            xComp.InnerText = Str(.BVal_pH_CO_F)
                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("Bval_pH_CO_G")
                            xComp.InnerText = Str(.BVal_pH_CO_G)
                            oList.AppendChild(xComp)
                            xComp = oSystem.CreateElement("Bval_pH_CO_CalcType")
                            xComp.InnerText = Str(.BVal_pH_CO_CalcType)
                            oList.AppendChild(xComp)


                            '   write the membrane element definition
                            oSystem2.AppendChild(oList)

                            '   add this membrane to the list of written membranes
                            strRO &= strName
                        End If
                    End With

                Next oElement
            Next oStage
        Next oPass


        'define stream mapping system->ROSA for output
        '  solutes ->ROSA            solutes<-ROSA
        '  system->  passes       passes ->system
        '     passes-> feed       pass feeds-> stage feeds
        '     stages-> flows
        '     stages -> permeate convergence fees

        '  system->  passes       passes ->system
        '  map the system feed and output streams
        Smap = New StreamMap
        ' Smap was just replaced by a new StreamMap, so the ByRef argument comes back holding only
        ' this system's links. AddFlow is given the upstream ID first and the downstream ID
        ' second. Each system-level convergence links both feed sources into its feed streams and
        ' its output into its destination, with ends resolved by FindSystemStream.
        For Each oConvergence In oROSASys.Convergences
            'in
            Smap.AddFlow(FindSystemStream(oROSASys, oConvergence.Feed1_source_Idx, oConvergence.Feed1_source_type), oConvergence.Feed1_Stream.ID, "modRosaRuntime:FillSystemXML")
            'in
            Smap.AddFlow(FindSystemStream(oROSASys, oConvergence.Feed2_source_Idx, oConvergence.Feed2_source_type), oConvergence.Feed2_Stream.ID, "modRosaRuntime:FillSystemXML")
            'out
            Smap.AddFlow(oConvergence.Out_Stream.ID, FindSystemStream(oROSASys, oConvergence.Out_Destination_Idx, oConvergence.Out_Destination_type), "modRosaRuntime:FillSystemXML")
        Next
        ' A divergence has one inlet and two outlets, so it adds three links: source to feed, then
        ' each output to its own destination.
        For Each oDivergence In oROSASys.Divergences
            'in
            Smap.AddFlow(FindSystemStream(oROSASys, oDivergence.Feed_source_Idx, oDivergence.Feed_source_type), oDivergence.feed_stream.ID, "modRosaRuntime:FillSystemXML")
            'out
            Smap.AddFlow(oDivergence.Out1_Stream.ID, FindSystemStream(oROSASys, oDivergence.Out1_Destination_Idx, oDivergence.Out1_Destination_type), "modRosaRuntime:FillSystemXML")
            Smap.AddFlow(oDivergence.Out2_Stream.ID, FindSystemStream(oROSASys, oDivergence.Out2_Destination_Idx, oDivergence.Out2_Destination_type), "modRosaRuntime:FillSystemXML")
        Next
        For Each oPass In oROSASys.Passes
            ' The source ID is kept in a variable because the pH-adjust case below needs it a
            ' second time.
            intSourceID = FindSystemStream(oROSASys, oPass.Feed_source_Idx, oPass.Feed_source_type)
            Smap.AddFlow(intSourceID, oPass.feed_stream.ID, "modRosaRuntime:FillSystemXML")
            If oPass.SideFeed.PH > 0 Or oPass.SideFeed.DegasOption > 0 Then 'its a pH adjust point
                Smap.SplitFlow(intSourceID, oPass.feed_stream.ID)
            End If
            ' Pass permeate and concentrate are linked to whatever system-level target the pass
            ' names, which may be a convergence, divergence, another pass or a system output.
            Smap.AddFlow(oPass.permeate_stream.ID, FindSystemStream(oROSASys, oPass.Permeate_Target_Idx, oPass.Permeate_Target_Type), "modRosaRuntime:FillSystemXML")
            Smap.AddFlow(oPass.Concentrate_Stream.ID, FindSystemStream(oROSASys, oPass.Concentrate_Target_Idx, oPass.Concentrate_Target_type), "modRosaRuntime:FillSystemXML")
        Next

        ' define stream mapping system->ROSA for output
        '  solutes ->ROSA            solutes<-ROSA
        '  system->  passes       passes ->system
        '     passes-> feed       pass feeds-> stage feeds
        '     stages-> flows
        '     stages -> permeate convergence fees
        '...then for each pass's resources
        '  for each pass
        '     store the pass feeds -> stage feeds
        '.   store stage flows
        '.   store recirc flows
        '.   store the permeate output -> resource
        '.   store the concentrate output -> resource
        For Each oPass In oROSASys.Passes
            ' Pass-level units are resolved with FindPassStream, which looks up indices inside
            ' this pass and is the only resolver that understands stage type codes.
            For Each oConvergence In oPass.Convergences
                '    for each convergence
                Smap.AddFlow(FindPassStream(oPass, oConvergence.Feed1_source_Idx, oConvergence.Feed1_source_type), oConvergence.Feed1_Stream.ID, "modRosaRuntime:FillSystemXML")
                Smap.AddFlow(FindPassStream(oPass, oConvergence.Feed2_source_Idx, oConvergence.Feed2_source_type), oConvergence.Feed2_Stream.ID, "modRosaRuntime:FillSystemXML")
                Smap.AddFlow(oConvergence.Out_Stream.ID, FindPassStream(oPass, oConvergence.Out_Destination_Idx, oConvergence.Out_Destination_type), "modRosaRuntime:FillSystemXML")

            Next oConvergence
            For Each oDivergence In oPass.Divergences
                '    for each divergence
                Smap.AddFlow(FindPassStream(oPass, oDivergence.Feed_source_Idx, oDivergence.Feed_source_type), oDivergence.feed_stream.ID, "modRosaRuntime:FillSystemXML")
                Smap.AddFlow(oDivergence.Out1_Stream.ID, FindPassStream(oPass, oDivergence.Out1_Destination_Idx, oDivergence.Out1_Destination_type), "modRosaRuntime:FillSystemXML")
                Smap.AddFlow(oDivergence.Out2_Stream.ID, FindPassStream(oPass, oDivergence.Out2_Destination_Idx, oDivergence.Out2_Destination_type), "modRosaRuntime:FillSystemXML")
            Next oDivergence
            ' Each stage links its feed source to its feed stream and its permeate and concentrate
            ' to their destinations inside the pass.
            For Each oStage In oPass.Stages
                '             for each stage
                Smap.AddFlow(FindPassStream(oPass, oStage.Feed_source_Idx, oStage.Feed_source_type), oStage.feed_stream.ID, "modRosaRuntime:FillSystemXML")
                '   target stream
                Smap.AddFlow(oStage.permeate_stream.ID, FindPassStream(oPass, oStage.Permeate_Destination_Idx, oStage.permeate_destination_type), "modRosaRuntime:FillSystemXML")
                Smap.AddFlow(oStage.Concentrate_Stream.ID, FindPassStream(oPass, oStage.Concentrate_Destination_Idx, oStage.Concentrate_destination_type), "modRosaRuntime:FillSystemXML")
            Next oStage
        Next oPass

        '------------------------ now map the streams object to ID's
        '...lastly write out the modified streammap object
        For Idx = 1 To Smap.MaxID
            ' oList1 is a late-bound Object enumerated with For Each, with each entry converted to
            ' Short.
            Dim oList1 As Object, oID As Short
            oList1 = Smap.StreamList(Idx, "modRosaRuntime:FillSystemXML")
            strName = "streams "
            For Each oID In oList1
                strName &= CStr(oID) & ","
            Next oID
            strName = Left(strName, Len(strName) - 1)
            'add the name to the XML 
            oList = oSystem.CreateElement("stream")
            oList.SetAttribute("id", CStr(Idx))
            oList.SetAttribute("name", strName)

            oSystem2.AppendChild(oList)
        Next

        'create the other system elements
        oList = oSystem.CreateElement("feed")
        ' The feed refers to the runtime number that MapID gives for model ID -1, the code
        ' FindSystemStream uses for the tank feed.
        oList.SetAttribute("stream", CStr(Smap.MapID(-1, "modRosaRuntime:FillSystemXML")))

        xComp = oSystem.CreateElement("flow")
        xComp.InnerText = Str(oROSASys.feed_stream.Flow.Value)
        oList.AppendChild(xComp)
        xComp = oSystem.CreateElement("temperature")
        ' The model's feed temperature is overwritten with cState.dRunTempC before it is written,
        ' so the model keeps this temperature after the call.
        oROSASys.feed_stream.Temperature.Value = cState.dRunTempC
        xComp.InnerText = Str(oROSASys.feed_stream.Temperature.Value)
        oList.AppendChild(xComp)
        xComp = oSystem.CreateElement("pH")
        xComp.InnerText = Str(oROSASys.feed_stream.pH)
        oList.AppendChild(xComp)
        xComp = oSystem.CreateElement("pressure")
        xComp.InnerText = Str(oROSASys.feed_stream.Pressure.Value)
        oList.AppendChild(xComp)
        xComp = oSystem.CreateElement("solutes")
        ' Feed concentrations are listed by solute short name, matching the names declared in the
        ' solute vector.
        For Each oSolute In oROSASys.feed_stream.Impurities
            oChild = oSystem.CreateElement("solute")
            oChild.SetAttribute("name", oSolute.Component.Short_Name)
            oChild.SetAttribute("concentration", Str(oSolute.Concentration.Value))
            xComp.AppendChild(oChild)
        Next oSolute

        oList.AppendChild(xComp)
        oSystem2.AppendChild(oList)


        oSystem2.AppendChild(oList)
        oList = oSystem.CreateElement("permeate")
        ' The system permeate and concentrate use model IDs -2 and -3, matching FindSystemStream's
        ' codes for the system outputs.
        oList.SetAttribute("stream", CStr(Smap.MapID(-2, "modRosaRuntime:FillSystemXML")))
        oSystem2.AppendChild(oList)
        oList = oSystem.CreateElement("concentrate")
        oList.SetAttribute("stream", CStr(Smap.MapID(-3, "modRosaRuntime:FillSystemXML")))
        oSystem2.AppendChild(oList)

        For Each oConvergence In oROSASys.Convergences
            oList = oSystem.CreateElement("convergence")
            ' System-level units get ids of the form "S1 C<ID>", while pass-level ones below use
            ' "P<pass> C<ID>". LoadResultsXML does not read convergence or divergence elements
            ' back.
            oList.SetAttribute("id", "S1 C" & CStr(oConvergence.ID))
            oNode = oSystem.CreateElement("feed1")
            oNode.SetAttribute("stream", CStr(Smap.MapID(oConvergence.Feed1_Stream.ID, "modRosaRuntime:FillSystemXML")))
            oList.AppendChild(oNode)
            oNode = oSystem.CreateElement("feed2")
            oNode.SetAttribute("stream", CStr(Smap.MapID(oConvergence.Feed2_Stream.ID, "modRosaRuntime:FillSystemXML")))
            oList.AppendChild(oNode)
            oNode = oSystem.CreateElement("output")
            oNode.SetAttribute("stream", CStr(Smap.MapID(oConvergence.Out_Stream.ID, "modRosaRuntime:FillSystemXML")))
            oList.AppendChild(oNode)
            oSystem2.AppendChild(oList)
        Next
        For Each oDivergence In oROSASys.Divergences
            oList = oSystem.CreateElement("divergence")
            oList.SetAttribute("id", "S1 D" & CStr(oDivergence.ID))
            oNode = oSystem.CreateElement("feed")
            oNode.SetAttribute("stream", CStr(Smap.MapID(oDivergence.feed_stream.ID, "modRosaRuntime:FillSystemXML")))
            oList.AppendChild(oNode)
            oNode = oSystem.CreateElement("output1")
            oNode.SetAttribute("stream", CStr(Smap.MapID(oDivergence.Out1_Stream.ID, "modRosaRuntime:FillSystemXML")))
            oList.AppendChild(oNode)
            oNode = oSystem.CreateElement("output2")
            oNode.SetAttribute("stream", CStr(Smap.MapID(oDivergence.Out2_Stream.ID, "modRosaRuntime:FillSystemXML")))
            ' Only the second output carries a flow attribute, taken from the model's Out2 stream;
            ' output1 is written without one.
            oNode.SetAttribute("flow", Str(oDivergence.Out2_Stream.Flow.Value))
            oList.AppendChild(oNode)
            oSystem2.AppendChild(oList)
        Next


        'And write out the pass data
        For Each oPass In oROSASys.Passes
            If oPass.SideFeed.PH > 0 Or oPass.SideFeed.DegasOption > 0 Then 'add a pH adjust
                oList = oSystem.CreateElement("pHadjust")
                oList.SetAttribute("id", "P" & CStr(oPass.ID) & " pH")
                oNode = oSystem.CreateElement("feed")
                ' The adjuster's feed is the pass's source stream, and its output is the pass
                ' feed, the two ends SplitFlow was called on.
                oNode.SetAttribute("stream", CStr(Smap.MapID(FindSystemStream(oROSASys, oPass.Feed_source_Idx, oPass.Feed_source_type), "modRosaRuntime:FillSystemXML")))
                oList.AppendChild(oNode)
                oNode = oSystem.CreateElement("output")
                oNode.SetAttribute("stream", CStr(Smap.MapID(oPass.feed_stream.ID, "modRosaRuntime:FillSystemXML")))
                oList.AppendChild(oNode)
                oNode = oSystem.CreateElement("adjustment")
                oNode.SetAttribute("pH", Str(oPass.SideFeed.PH))
                oNode.SetAttribute("DosingChem", oPass.SideFeed.Dosing_Chem.RName)
                oList.AppendChild(oNode)
                oNode = oSystem.CreateElement("degasifier")
                ' The degasifier child is written whenever this block runs, even when only pH is
                ' set and DegasOption is 0.
                oNode.SetAttribute("DegasType", CStr(oPass.SideFeed.DegasOption))
                oNode.SetAttribute("DegasAmount", Str(oPass.SideFeed.DegasData))
                oList.AppendChild(oNode)
                oSystem2.AppendChild(oList)
            End If

            For Each oConvergence In oPass.Convergences
                oList = oSystem.CreateElement("convergence")
                ' Pass-level convergence ids include the pass ID so they stay distinct from other
                ' passes and from the "S1" system units.
                oList.SetAttribute("id", "P" & CStr(oPass.ID) & " C" & CStr(oConvergence.ID))
                oNode = oSystem.CreateElement("feed1")
                oNode.SetAttribute("stream", CStr(Smap.MapID(oConvergence.Feed1_Stream.ID, "modRosaRuntime:FillSystemXML")))
                oList.AppendChild(oNode)
                oNode = oSystem.CreateElement("feed2")
                oNode.SetAttribute("stream", CStr(Smap.MapID(oConvergence.Feed2_Stream.ID, "modRosaRuntime:FillSystemXML")))
                oList.AppendChild(oNode)
                oNode = oSystem.CreateElement("output")
                oNode.SetAttribute("stream", CStr(Smap.MapID(oConvergence.Out_Stream.ID, "modRosaRuntime:FillSystemXML")))
                oList.AppendChild(oNode)
                oSystem2.AppendChild(oList)
            Next
            For Each oDivergence In oPass.Divergences
                oList = oSystem.CreateElement("divergence")
                oList.SetAttribute("id", "P" & CStr(oPass.ID) & " D" & CStr(oDivergence.ID))
                oNode = oSystem.CreateElement("feed")
                oNode.SetAttribute("stream", CStr(Smap.MapID(oDivergence.feed_stream.ID, "modRosaRuntime:FillSystemXML")))
                oList.AppendChild(oNode)
                oNode = oSystem.CreateElement("output1")
                oNode.SetAttribute("stream", CStr(Smap.MapID(oDivergence.Out1_Stream.ID, "modRosaRuntime:FillSystemXML")))
                oList.AppendChild(oNode)
                oNode = oSystem.CreateElement("output2")
                oNode.SetAttribute("stream", CStr(Smap.MapID(oDivergence.Out2_Stream.ID, "modRosaRuntime:FillSystemXML")))
                oNode.SetAttribute("flow", Str(oDivergence.Out2_Stream.Flow.Value))
                oList.AppendChild(oNode)
                oSystem2.AppendChild(oList)
            Next
            For Each oStage In oPass.Stages
                oList = oSystem.CreateElement("stage")
                ' The stage id has the form "P<pass> S<stage>". ParseStage reads characters 2 and
                ' 5 back, so this layout must not change and each ID must be a single digit.
                oList.SetAttribute("id", "P" & CStr(oPass.ID) & " S" & CStr(oStage.ID))
                oNode = oSystem.CreateElement("feed")
                oNode.SetAttribute("stream", CStr(Smap.MapID(oStage.feed_stream.ID, "modRosaRuntime:FillSystemXML")))
                oList.AppendChild(oNode)
                oNode = oSystem.CreateElement("permeate")
                oNode.SetAttribute("stream", CStr(Smap.MapID(oStage.permeate_stream.ID, "modRosaRuntime:FillSystemXML")))
                oList.AppendChild(oNode)
                oNode = oSystem.CreateElement("concentrate")
                oNode.SetAttribute("stream", CStr(Smap.MapID(oStage.Concentrate_Stream.ID, "modRosaRuntime:FillSystemXML")))
                oList.AppendChild(oNode)
                oNode = oSystem.CreateElement("pressureDropInPlumbing")
                oNode.InnerText = Str(oStage.PressDropInPlumbing.Value)
                oList.AppendChild(oNode)
                oNode = oSystem.CreateElement("permeateBackPressure")
                oNode.InnerText = Str(oStage.BackPressure.Value)
                oList.AppendChild(oNode)

                ' The flag is reset for each stage so that a variable pump on stage 1 does not
                ' suppress booster pumps on later stages.
                skipPump = False

                ' The first stage of a pass whose pump pressure is positive gets a variable pump.
                ' It is tied to the pass permeate stream with the pump's setpoint, and the
                ' tolerance sent is a fixed 0.01.
                If (oStage.ID = 1 AndAlso oPass.Pump.Pressure.Value > 0) Then
                    'it's the variable pump
                    skipPump = True
                    oNode = oSystem.CreateElement("variablePump")
                    oNode.SetAttribute("stream", CStr(Smap.MapID(oPass.permeate_stream.ID, "modRosaRuntime:FillSystemXML")))
                    oNode.SetAttribute("setpoint", Str(oPass.Pump.Set_Point.Value))
                    oNode.SetAttribute("tolerance", "0.01")
                    oNode.SetAttribute("efficiency", Str(oPass.Pump.Efficiency))
                    oList.AppendChild(oNode)
                End If
                ' When a variable pump was written, no fixed pump is added to the same stage even
                ' if the stage's booster pressure is also positive.
                If Not skipPump Then 'write the booster pump data
                    ' A fixed booster is written only for positive boost; zero or negative boost
                    ' leaves the stage with no pump element.
                    If (oStage.BoosterPump.Pressure.Value > 0) Then
                        oNode = oSystem.CreateElement("fixedPump")
                        oNode.SetAttribute("boost", Str(oStage.BoosterPump.Pressure.Value))
                        oNode.SetAttribute("efficiency", Str(oStage.BoosterPump.Efficiency))
                        oList.AppendChild(oNode)
                    End If
                End If
                ' The vessel count is written, but a single pressureVessel element is built from
                ' the elements of the vessel keyed "1".
                oNode = oSystem.CreateElement("numberOfPressureVessels")
                oNode.InnerText = Str(oStage.Num_PVs)
                oList.AppendChild(oNode)
                oNode = oSystem.CreateElement("pressureVessel")

                For Each oElement In oStage.PressureVessels("1").Elements
                    oElemList = oSystem.CreateElement("element")
                    ' These attribute values must equal the names used for the elementConstruction
                    ' and membrane entries above, or the runtime cannot match them.
                    oElemList.SetAttribute("elementConstruction", oElement.Ele_Type)
                    oElemList.SetAttribute("membrane", oElement.Membrane.MTypeCode & " -ff:" & Str(oElement.Membrane.fouling_factor))
                    oElemList.SetAttribute("elementProduct", oElement.ProdName)
                    oNode.AppendChild(oElemList)
                Next
                oList.AppendChild(oNode)
                oSystem2.AppendChild(oList)
            Next
        Next

        ' The system element is attached to the document only when every step above succeeded.
        oSystem.AppendChild(oSystem2)
        Exit Sub

' After logging, the sub ends with whatever has been built so far left out of oSystem.
ErrHandler:
        EH.LogError(Err, "modRosaRuntime:FillSystemXML")
    End Sub
    ''' <summary>
    ''' Adds a stream element with the given id and name under xroot. It obtains createElement from
    ''' xroot's parent node through late binding, which Option Strict Off allows.
    ''' </summary>
    Private Sub AppendStream(ByRef ID As String, ByRef name As String, ByRef xroot As Xml.XmlElement)
        On Error GoTo ErrHandler
        Dim xmldoc As Object
        Dim xStream As Xml.XmlElement
        xmldoc = xroot.ParentNode
        xStream = xmldoc.createElement("stream")
        xStream.SetAttribute("id", ID)
        xStream.SetAttribute("name", name)
        xroot.AppendChild(xStream)
        Exit Sub
ErrHandler:
        EH.LogError(Err, "modRosaRuntime:AppendStream")
    End Sub
    '----------------------------------------------------------------------------
    ' LoadResultsXML
    '
    ' This procedure traverses the passed xml document and parses the data
    ' to the passed system object based on the stream mapping parameter.
    '----------------------------------------------------------------------------
    Public Sub LoadResultsXML(ByRef oResults As Xml.XmlDocument, ByRef oROSASys As cROSASys, ByRef Smap As StreamMap)
        ' On error the results read so far stay in the model and the rest of the document is
        ' skipped.
        On Error GoTo ErrHandler
        Dim SysStreams As SystemStreams
        Dim oNode As Xml.XmlNode
        Dim oName As String, oList As Xml.XmlNode

        ' SysStreams gathers every model stream keyed by model ID, so that ParseStream can turn
        ' each ID from Smap.StreamList into the stream object to fill. It must be complete before
        ' any result node is parsed.
        SysStreams = New SystemStreams
        With SysStreams
            ' create the list of streams that exist in the solution
            Dim oConvergence As cConvergence
            Dim oDivergence As cDivergence
            Dim oPass As cSystemPass
            Dim oStage As cStage

            'system streams
            .AddStream(oROSASys.feed_stream, -1)
            .AddStream(oROSASys.permeate_stream, -2)
            .AddStream(oROSASys.Concentrate_Stream, -3)

            ' pass streams
            For Each oConvergence In oROSASys.Convergences
                .AddStream(oConvergence.Feed1_Stream, oConvergence.Feed1_Stream.ID)
                .AddStream(oConvergence.Feed2_Stream, oConvergence.Feed2_Stream.ID)
                .AddStream(oConvergence.Out_Stream, oConvergence.Out_Stream.ID)
            Next

            For Each oDivergence In oROSASys.Divergences
                .AddStream(oDivergence.feed_stream, oDivergence.feed_stream.ID)
                .AddStream(oDivergence.Out1_Stream, oDivergence.Out1_Stream.ID)
                .AddStream(oDivergence.Out2_Stream, oDivergence.Out2_Stream.ID)
            Next

            For Each oPass In oROSASys.Passes
                .AddStream(oPass.feed_stream, oPass.feed_stream.ID)
                .AddStream(oPass.permeate_stream, oPass.permeate_stream.ID)
                .AddStream(oPass.Concentrate_Stream, oPass.Concentrate_Stream.ID)
            Next

            ' stage streams
            For Each oPass In oROSASys.Passes
                For Each oConvergence In oPass.Convergences
                    .AddStream(oConvergence.Feed1_Stream, oConvergence.Feed1_Stream.ID)
                    .AddStream(oConvergence.Feed2_Stream, oConvergence.Feed2_Stream.ID)
                    .AddStream(oConvergence.Out_Stream, oConvergence.Out_Stream.ID)
                Next
                For Each oDivergence In oPass.Divergences
                    .AddStream(oDivergence.feed_stream, oDivergence.feed_stream.ID)
                    .AddStream(oDivergence.Out1_Stream, oDivergence.Out1_Stream.ID)
                    .AddStream(oDivergence.Out2_Stream, oDivergence.Out2_Stream.ID)
                Next

                For Each oStage In oPass.Stages
                    .AddStream(oStage.feed_stream, oStage.feed_stream.ID)
                    .AddStream(oStage.permeate_stream, oStage.permeate_stream.ID)
                    .AddStream(oStage.Concentrate_Stream, oStage.Concentrate_Stream.ID)
                Next oStage
            Next oPass
        End With

        ' for each node in the xml
        oList = oResults.DocumentElement
        oNode = oList.FirstChild
        Do While Not oNode Is Nothing
            ' check the kind of this node
            oName = oNode.Name
            If oName = "stream" Then
                ' The runtime's stream number is turned back into model streams through Smap,
                ' which must be the map FillSystemXML built for this same oROSASys.
                ParseStream(oNode, oROSASys, Smap, SysStreams)
            ElseIf oName = "stage" Then
                ' Stage nodes carry pump results and per-element streams for the stage named in
                ' their id.
                ParseStage(oNode, oROSASys)
            ElseIf oName = "pHadjust" Then
                ' pH adjust nodes return the dosing amount to the pass named in their id.
                ParsepHadjust(oNode, oROSASys)
            End If
            oNode = oNode.NextSibling
        Loop

        Exit Sub
ErrHandler:
        EH.LogError(Err, "modRosaRuntime:LoadResultsXML")
    End Sub

    ''' <summary>
    ''' Returns the model stream ID for a system-level reference. The tank feed and the system
    ''' outputs are the fixed IDs -1, -2 and -3; pass, convergence and divergence codes read the ID
    ''' of the stream picked by oIDX. Stage codes and unknown codes fall through and give 0, and a
    ''' failed lookup is logged and also returns 0.
    ''' </summary>
    Public Function FindSystemStream(ByRef ROSASys As cROSASys, ByRef oIDX As Short, ByRef oTYPE As Short) As Short
        On Error GoTo ErrHandler
        Select Case oTYPE
            Case Is = TANK_FEED
                FindSystemStream = -1
            Case Is = SYSTEM_PERMEATE_OUTPUT
                FindSystemStream = -2
            Case Is = SYSTEM_CONCENTRATE_OUTPUT
                FindSystemStream = -3
            Case Is = PASS_FEED
                ' Passes, convergences and divergences are looked up here by numeric index.
                FindSystemStream = ROSASys.Passes(oIDX).feed_stream.ID
            Case Is = PASS_PERMEATE_OUTPUT
                FindSystemStream = ROSASys.Passes(oIDX).permeate_stream.ID
            Case Is = PASS_CONCENTRATE_OUTPUT
                FindSystemStream = ROSASys.Passes(oIDX).Concentrate_Stream.ID
            Case Is = CONVERGENCE_FEED1
                FindSystemStream = ROSASys.Convergences(oIDX).Feed1_Stream.ID
            Case Is = CONVERGENCE_FEED2
                FindSystemStream = ROSASys.Convergences(oIDX).Feed2_Stream.ID
            Case Is = CONVERGENCE_OUTPUT
                FindSystemStream = ROSASys.Convergences(oIDX).Out_Stream.ID
            Case Is = DIVERGENCE_FEED
                FindSystemStream = ROSASys.Divergences(oIDX).feed_stream.ID
            Case Is = DIVERGENCE_OUTPUT1
                FindSystemStream = ROSASys.Divergences(oIDX).Out1_Stream.ID
            Case Is = DIVERGENCE_OUTPUT2
                FindSystemStream = ROSASys.Divergences(oIDX).Out2_Stream.ID
        End Select

        Exit Function

ErrHandler:
        EH.LogError(Err, "modRosaRuntime:FindSystemStream")
    End Function

    ''' <summary>
    ''' Resolves a stream reference inside one pass. Unlike FindSystemStream it handles stage codes,
    ''' but not the tank feed or system outputs, which give 0 here, as does any error after it is
    ''' logged.
    ''' </summary>
    Public Function FindPassStream(ByRef Pass As cSystemPass, ByRef oIDX As Short, ByRef oTYPE As Short) As Short
        On Error GoTo ErrHandler
        Select Case oTYPE
            Case Is = PASS_FEED
                FindPassStream = Pass.feed_stream.ID
            Case Is = PASS_PERMEATE_OUTPUT
                FindPassStream = Pass.permeate_stream.ID
            Case Is = PASS_CONCENTRATE_OUTPUT
                FindPassStream = Pass.Concentrate_Stream.ID
            Case Is = STAGE_FEED
                ' Stages are looked up by the string form of the index, while convergences and
                ' divergences below use the numeric index.
                FindPassStream = Pass.Stages(CStr(oIDX)).feed_stream.ID
            Case Is = STAGE_PERMEATE_OUTPUT
                FindPassStream = Pass.Stages(CStr(oIDX)).permeate_stream.ID
            Case Is = STAGE_CONCENTRATE_OUTPUT
                FindPassStream = Pass.Stages(CStr(oIDX)).Concentrate_Stream.ID
            Case Is = CONVERGENCE_FEED1
                FindPassStream = Pass.Convergences(oIDX).Feed1_Stream.ID
            Case Is = CONVERGENCE_FEED2
                FindPassStream = Pass.Convergences(oIDX).Feed2_Stream.ID
            Case Is = CONVERGENCE_OUTPUT
                FindPassStream = Pass.Convergences(oIDX).Out_Stream.ID
            Case Is = DIVERGENCE_FEED
                FindPassStream = Pass.Divergences(oIDX).feed_stream.ID
            Case Is = DIVERGENCE_OUTPUT1
                FindPassStream = Pass.Divergences(oIDX).Out1_Stream.ID
            Case Is = DIVERGENCE_OUTPUT2
                FindPassStream = Pass.Divergences(oIDX).Out2_Stream.ID
        End Select
        Exit Function
ErrHandler:
        EH.LogError(Err, "modRosaRuntime:FindPassStream")
    End Function

    ''' <summary>
    ''' Returns the named attribute's value. If the attribute is missing, Attributes(name) yields
    ''' Nothing and reading Value raises an error; the handler logs it and the result stays Nothing,
    ''' as set just before.
    ''' </summary>
    Public Function GetNamedAttribute(ByRef xNode As Xml.XmlNode, ByRef strAttribName As String) As String
        On Error GoTo ErrHandler

        GetNamedAttribute = Nothing
        GetNamedAttribute = xNode.Attributes(strAttribName).Value

        Exit Function
ErrHandler:
        EH.LogError(Err, "modRosaRuntime:GetNamedAttribute")
    End Function

    ''' <summary>
    ''' Returns the inner text of the first node matching strChildName as an XPath from xNode. It
    ''' returns DBNull.Value when there is no match or the text is empty, so callers can tell that
    ''' case apart from a real value.
    ''' </summary>
    Public Function GetNamedChild(ByRef xNode As Xml.XmlNode, ByRef strChildName As String) As Object
        On Error GoTo ErrHandler
        GetNamedChild = DBNull.Value
        Dim xChild As Xml.XmlNode

        xChild = xNode.SelectSingleNode(strChildName)
        If Not xChild Is Nothing Then
            GetNamedChild = xChild.InnerText
            If GetNamedChild = vbNullString Then
                GetNamedChild = DBNull.Value
            End If
        End If
        Exit Function

ErrHandler:
        EH.LogError(Err, "modRosaRuntime:GetNamedChild")
    End Function
    ''' <summary>
    ''' One runtime stream result is copied into every model stream that Smap merged into that
    ''' runtime number, so all of them get the same flow, pressure and solute values.
    ''' </summary>
    Private Sub ParseStream(ByRef xNode As Xml.XmlNode, ByRef oROSASys As cROSASys, ByRef Smap As StreamMap, ByRef SysStreams As SystemStreams)
        '----------------------------------------------------------------------------
        ' ParseStream
        ' This procedure loads the stream information from the xNode Xml element to 
        '  the passed stream
        '----------------------------------------------------------------------------
        On Error GoTo ErrHandler
        Dim strattrib As String
        Dim oName As Object
        Dim oID As Short
        Dim oList As Object
        'given a ROSA stream number find its corresponding streams in the system
        'get the ID 
        strattrib = "id"
        ' The id attribute is converted with CShort; a missing or non-numeric id raises an error
        ' that ends this parse after logging.
        oID = CShort(GetNamedAttribute(xNode, strattrib))
        oList = Smap.StreamList(oID, "modROSAruntime:ParseStream")
        'for each stream in oList
        For Each oName In oList
            ' Each entry from StreamList is a model stream ID used as the key into SysStreams.
            LoadStream(SysStreams(oName), xNode, oROSASys)
        Next
        Exit Sub

ErrHandler:
        EH.LogError(Err, "modRosaRuntime:ParseStream")
    End Sub
    ''' <summary>
    ''' Copies one stream's result values from the node's children into Stream, matched by child
    ''' name. Val reads the leading number with a period decimal and gives 0 for non-numeric text.
    ''' Children not listed are ignored, and properties whose child is absent keep their previous
    ''' values.
    ''' </summary>
    Private Sub LoadStream(ByRef Stream As cWater, ByRef xNode As Xml.XmlNode, ByRef oROSASys As cROSASys)

        On Error GoTo ErrHandler
        Dim colNames As Microsoft.VisualBasic.Collection
        Dim xSoluteChild As Xml.XmlNode
        Dim xSolute As Xml.XmlNode
        Dim oSolute As cSolute
        Dim Idx As Short, Idx1 As Short
        Dim strName As String
        Dim sngConc As Double, sngBalance As Double, sngEquiv As Double

        For Each xSolute In xNode.ChildNodes
            Select Case xSolute.Name
                Case Is = "flow"
                    Stream.Flow.Value = Val(xSolute.InnerText)
                Case Is = "pH"
                    Stream.pH = Val(xSolute.InnerText)
                Case Is = "pressure"
                    Stream.Pressure.Value = Val(xSolute.InnerText)
                Case Is = "temperature"
                    Stream.Temperature.Value = Val(xSolute.InnerText)
                Case Is = "osmoticPressure"
                    Stream.OsmoticPressure.Value = Val(xSolute.InnerText)
                Case Is = "solutes"
                    colNames = New Microsoft.VisualBasic.Collection
                    ' A stream with no solutes yet is filled from the system feed's components, in
                    ' feed order and keyed by position, so that result concentrations have
                    ' somewhere to go.
                    If Stream.Impurities.Count = 0 Then 'create the solutes for an empty stream
                        'store the extra outputs in the blank stream
                        For Idx1 = 1 To oROSASys.feed_stream.Impurities.Count
                            oSolute = oROSASys.feed_stream.Impurities.Solute
                            oSolute.Component = oROSASys.feed_stream.Impurities(Idx1).Component
                            Stream.Impurities.Add(oSolute, CStr(Idx1), "modRosaRuntime:LoadStream")
                            ' colNames maps each solute short name to its position in
                            ' Stream.Impurities. A duplicate short name makes Collection.Add raise
                            ' an error, which ends the load after logging.
                            colNames.Add(Idx1, Stream.Impurities(Idx1).Component.Short_Name)
                        Next Idx1
                    Else
                        ' For a stream that already has solutes, the name map is built from its
                        ' existing order.
                        For Idx1 = 1 To Stream.Impurities.Count
                            colNames.Add(Idx1, Stream.Impurities(Idx1).Component.Short_Name)
                            strName = Stream.Impurities(Idx1).Component.Short_Name
                            sngConc = Stream.Impurities(Idx1).Concentration.Value
                            sngBalance = Stream.Impurities(Idx1).Balance_Conc.Value
                            sngEquiv = Stream.Impurities(Idx1).Equiv_Conc.Value
                        Next Idx1
                    End If
                    'element -> name attribute
                    For Each xSoluteChild In xSolute.ChildNodes
                        'get the index from its stream name
                        Idx = colNames(ROSAruntime.GetNamedAttribute(xSoluteChild, "name"))
                        ' Only the concentration of each solute is taken from the result; other
                        ' solute properties are left as they were.
                        Stream.Impurities(Idx).Concentration.Value = Val(ROSAruntime.GetNamedAttribute(xSoluteChild, "concentration"))
                    Next

            End Select
        Next
        Exit Sub
ErrHandler:
        EH.LogError(Err, "modRosaRuntime:LoadStream")
    End Sub

    ''' <summary>
    ''' Reads pump results and vessel streams for one stage. For the id "P1 S2", Mid at position 2
    ''' gives pass "1" and Mid at position 5 gives stage "2", so only single-digit pass and stage
    ''' IDs are parsed correctly.
    ''' </summary>
    Private Sub ParseStage(ByRef xNode As Xml.XmlNode, ByRef oROSASys As cROSASys)
        '----------------------------------------------------------------------------
        ' ParseStage
        ' This procedure loads the stage information from the xNode Xml element to 
        '  the passed stage
        '----------------------------------------------------------------------------
        On Error GoTo ErrHandler
        Dim strattrib As String, strstage As String, sngBoost As Double
        Dim oPass As cSystemPass, oStage As cStage, sngEff As Double, sngPwr As Double
        Dim intPV As Short, intStg As Short, blnVariable As Boolean
        Dim xParent As Xml.XmlNode

        ' determine the stage
        strattrib = "id"
        strstage = ROSAruntime.GetNamedAttribute(xNode, strattrib)
        intPV = CShort(Mid(strstage, 2, 1))
        intStg = CShort(Mid(strstage, 5, 1))
        ' The pass is looked up by numeric index and the stage by string key, the same forms
        ' FindPassStream uses.
        oPass = oROSASys.Passes(intPV)
        oStage = oPass.Stages(CStr(intStg))
        ' blnVariable stays True until a variablePump child is met in this stage.
        blnVariable = True
        '----------------------------------------------------------------------------
        For Each xParent In xNode.ChildNodes
            Select Case xParent.Name
                ' Boost, efficiency and power are only collected here. They are applied when a
                ' later variablePump or pressureVessel child arrives, so in the document they must
                ' come before those children.
                Case Is = "boostPressure"
                    sngBoost = Val(xParent.InnerText)
                Case Is = "pumpEfficiency"
                    sngEff = Val(xParent.InnerText)
                Case Is = "pumpPower"
                    sngPwr = Val(xParent.InnerText)
                Case Is = "variablePump"
                    ' A variable pump's collected values go to the pass pump, and the flag is
                    ' cleared so they are not also copied into the stage booster.
                    oPass.Pump.Pressure.Value = sngBoost
                    oPass.Pump.Efficiency = sngEff
                    oPass.Pump.PumpPower.Value = sngPwr
                    blnVariable = False
                Case Is = "pressureVessel"
                    ' set the fixed pump data
                    If blnVariable And sngBoost > 0 Then
                        oStage.BoosterPump.Pressure.Value = sngBoost
                        oStage.BoosterPump.Efficiency = sngEff
                        oStage.BoosterPump.PumpPower.Value = sngPwr
                    End If
                    ' Vessel results go into vessel "1" only, matching the single vessel written
                    ' by FillSystemXML.
                    LoadPV(oStage.PressureVessels(CStr(1)), xParent, oROSASys)
            End Select
        Next
        Exit Sub

ErrHandler:
        EH.LogError(Err, "modRosaRuntime:ParseStage")
    End Sub
    ''' <summary>
    ''' Loads a vessel's feed, permeate and concentrate, then each element's streams in document
    ''' order. Elements are matched to oPV.Elements by position, counting from 1.
    ''' </summary>
    Private Sub LoadPV(ByRef oPV As cPV, ByRef xNode As Xml.XmlNode, ByRef oROSASys As cROSASys)
        '----------------------------------------------------------------------------
        ' LoadPV
        ' This procedure loads the pressure vessel information from the pressureVessel
        '  Xml element (xNode) to the passed pressure vessel object
        '----------------------------------------------------------------------------
        On Error GoTo ErrHandler
        Dim intElemCount As Short, LastFeedNode As Xml.XmlNode
        Dim strNode As String
        Dim oChild, oParent As Xml.XmlNode

        intElemCount = 0
        For Each oParent In xNode.ChildNodes
            Select Case oParent.Name
                Case Is = "feed"
                    LoadStream(oPV.feed_stream, oParent, oROSASys)
                    ' LastFeedNode carries the feed for the next element. With three elements,
                    ' element 1 takes the vessel feed, element 2 takes element 1's concentrate and
                    ' element 3 takes element 2's concentrate.
                    LastFeedNode = oParent
                Case Is = "permeate"
                    LoadStream(oPV.permeate_stream, oParent, oROSASys)
                Case Is = "concentrate"
                    LoadStream(oPV.Concentrate_Stream, oParent, oROSASys)
                Case Is = "element"
                    ' The element count is the numeric index into oPV.Elements, so the document's
                    ' element order must match the vessel's element order.
                    intElemCount += 1
                    'load the element feed stream
                    LoadStream(oPV.Elements(intElemCount).feed_stream, LastFeedNode, oROSASys)
                    For Each oChild In oParent.ChildNodes
                        strNode = oChild.Name
                        If strNode = "permeate" Then
                            LoadStream(oPV.Elements(intElemCount).permeate_stream, oChild, oROSASys)
                        ElseIf strNode = "concentrate" Then
                            LoadStream(oPV.Elements(intElemCount).Concentrate_Stream, oChild, oROSASys)
                            ' Only the concentrate becomes the next element's feed; the permeate
                            ' node is loaded but not chained.
                            LastFeedNode = oChild
                        End If
                    Next
            End Select
        Next

        Exit Sub

ErrHandler:
        EH.LogError(Err, "modRosaRuntime:LoadPV")
    End Sub

    ''' <summary>
    ''' Returns the dosing amount computed by the runtime to the pass's side feed. For the id "P2
    ''' pH", Mid at position 2 gives "2", so only single-digit pass IDs resolve, and only the
    ''' DosingAmount attribute of the adjustment child is read.
    ''' </summary>
    Private Sub ParsepHadjust(ByRef xNode As Xml.XmlNode, ByRef oROSASys As cROSASys)
        '----------------------------------------------------------------------------
        ' ParsepHadjust
        ' This procedure loads the adjustment information from the xNode Xml element
        '  back to the passed pass object
        '----------------------------------------------------------------------------
        On Error GoTo ErrHandler
        Dim strattrib As String, strpass As String
        Dim oPass As cSystemPass
        Dim oChild As Xml.XmlNode

        ' determine the pass
        strattrib = "id"
        strpass = ROSAruntime.GetNamedAttribute(xNode, strattrib)
        oPass = oROSASys.Passes(CShort(Mid(strpass, 2, 1)))
        '----------------------------------------------------------------------------
        For Each oChild In xNode.ChildNodes
            If oChild.Name = "adjustment" Then
                ' A missing DosingAmount attribute makes GetNamedAttribute log an error and return
                ' Nothing, which is then passed to Val.
                oPass.SideFeed.Dosing_Amt.Value = Val(GetNamedAttribute(oChild, "DosingAmount"))
            End If
        Next

        Exit Sub
ErrHandler:
        EH.LogError(Err, "modRosaRuntime:ParsepHadjust")
    End Sub

End Module
