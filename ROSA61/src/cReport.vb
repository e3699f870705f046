' Builds an XML results document for one case of a reverse-osmosis project and turns it into a
' styled report file. GenResults walks the case's passes, stages and elements. It writes a case
' header, per-pass summaries, stage tables, a numbered stream table, warnings, optional scaling
' data and a raw per-element section, all under one ROSAresult root that is appended last.
' AddStream and FindStream resolve numbered streams through the system's divergence and
' convergence links, while AddImpurityToStage and repeated inline loops write solute attributes
' with derived Boron and CO2. CreateReport must run after GenResults, applying an XSLT from the
' startup folder to that filled document.
Option Strict Off
Option Explicit On 

Imports System.Xml

''' <summary>
''' Holds no instance fields: every member works only on its arguments, the shared cState settings
''' and RosaMain.EH, so one instance can serve any number of cases. Option Strict Off lets numbers
''' such as iCase, nCartridgePerStage and Num_PVs go straight into InnerText and SetAttribute as
''' text, and lets the file-system object in SupportedLanguages be late bound.
''' </summary>
Public Class cReport
    ''' <summary>
    ''' Node-type codes grouped by hundreds: 1xx for system and pass outputs, 2xx for stage, pass
    ''' and tank connections, 3xx for convergence ports and 4xx for divergence ports. FindStream
    ''' compares them with the Destination_type and source_type values stored on divergences and
    ''' convergences, so a stream is found only when those stored values use these same numbers.
    ''' </summary>
    Private Const SYSTEM_PERMEATE_OUTPUT As Short = 101
    Private Const SYSTEM_CONCENTRATE_OUTPUT As Short = 102
    Private Const PASS_PERMEATE_OUTPUT As Short = 111
    Private Const PASS_CONCENTRATE_OUTPUT As Short = 121
    Private Const STAGE_FEED As Short = 200
    Private Const STAGE_PERMEATE_OUTPUT As Short = 201
    Private Const STAGE_CONCENTRATE_OUTPUT As Short = 202
    Private Const PASS_FEED As Short = 211
    Private Const TANK_FEED As Short = 212
    Private Const CONVERGENCE_FEED1 As Short = 300
    Private Const CONVERGENCE_FEED2 As Short = 301
    Private Const CONVERGENCE_OUTPUT As Short = 302
    Private Const DIVERGENCE_FEED As Short = 400
    Private Const DIVERGENCE_OUTPUT1 As Short = 401
    Private Const DIVERGENCE_OUTPUT2 As Short = 402


    ''' <summary>
    ''' Transforms an already filled Results document with the stylesheet named by strStyleSheet,
    ''' looked up in the application's startup folder, and writes the output to sReportFile in
    ''' UTF-8. Results is read through an XPathNavigator, so the stylesheet sees exactly what
    ''' GenResults appended. An existing file at sReportFile is replaced.
    ''' </summary>
    Public Sub CreateReport(ByRef Results As XmlDocument, ByRef sReportFile As String, Optional ByRef sROSAversion As String = "ROSA v6.1", Optional ByRef strStyleSheet As String = "ROSADetailedEN.xslt", Optional ByRef sLangCode As String = "EN")
        Dim enc As System.Text.Encoding
        Dim LStylesheet As XmlDocument = New XmlDocument
        Dim LResults As XmlDocument = New XmlDocument
        Dim XnavDoc As XPath.XPathNavigator
        Dim strErrString As String
        Dim xwriter As XmlTextWriter

        On Error GoTo ErrHandler

        ' Loading the stylesheet as a plain document first means a missing or malformed file
        ' raises before the output writer exists, so ErrHandler runs with xwriter still Nothing
        ' and no report file has been created.
        LStylesheet.Load(Application.StartupPath & "\" & strStyleSheet)

        XnavDoc = Results.CreateNavigator

        Dim xTrans As New System.Xml.Xsl.XslTransform
        xTrans.Load(Application.StartupPath & "\" & strStyleSheet)

        enc = System.Text.Encoding.UTF8
        ' Creating the writer opens sReportFile for writing; path and permission failures surface
        ' here and go to ErrHandler.
        xwriter = New System.Xml.XmlTextWriter(sReportFile, enc)

        ' No argument list is passed, so the stylesheet gets no parameters from this call; the
        ' writer must be closed afterwards so the report is flushed to disk.
        xTrans.Transform(XnavDoc, Nothing, xwriter, Nothing)
        xwriter.Close()

        Exit Sub

ErrHandler:

        ' Closing the writer in the handler releases the file handle after a failed transform; the
        ' Nothing check covers errors raised before the writer was created.
        If Not xwriter Is Nothing Then xwriter.Close()

        ' Errors are sorted by the text of their description: a 'bad file name' or 'is denied'
        ' phrase appearing after the start of the description gets a message box about the target,
        ' and everything else goes to the shared error log. No branch raises the error back, so
        ' the caller cannot tell from this method whether a report was written.
        If Err.Description.IndexOf("bad file name") > 0 Then
            strErrString = Err.Description & vbCrLf & "An error occurred attempting to write an output file to " & sReportFile
            MessageBox.Show(strErrString, "ROSA File Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf Err.Description.IndexOf("is denied") > 0 Then
            strErrString = Err.Description & vbCrLf & "Change your target folder or contact your system administrator."
            MessageBox.Show(strErrString, "ROSA File Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            RosaMain.EH.LogError(Err, "cReport:CreateReport")
        End If
    End Sub

    ''' <summary>
    ''' Builds one ROSAresult element describing case iCase of oProject and appends it to Results.
    ''' Nodes are created unattached and joined to Results only at the very end, so any runtime
    ''' error sends control to ErrHandler, which logs it and leaves Results without the new root.
    ''' Results must not already have a root element, since an XmlDocument accepts only one. ROSAVer
    ''' is copied into the header as text.
    ''' </summary>
    Public Sub GenResults(ByVal oProject As cROSAProject, ByRef iCase As Short, ByRef ROSAVer As String, ByRef Results As XmlDocument)

        On Error GoTo ErrHandler
        Dim pass As cSystemPass     'looping var
        Dim Prev_Pass As cSystemPass    'looping var
        Dim stage As cStage     'looping var
        Dim element As cElement     'looping var
        Dim BoronConc As Double         'boron conc = conc/MW
        Dim SysRawWaterProdConc As cWater       'stream used for specific energy of blended permeate
        Dim SpecEnergyVal As Double
        Dim SpecEnergyUnits As String
        Dim PassSum As Double
        Dim TotalSum As Double
        Dim iStageCount As Integer  'looping var
        Dim RecircPresent As Boolean
        Dim LArray() As String
        Dim solute As cSolute           'looping var
        Dim myNewNode As XmlElement        'new XML node, values inserted through SetAttribute
        Dim xobj As Object
        Dim LInt As Short

        Dim LCaseNode As XmlElement
        Dim ldlRFeed As Double
        Dim ldlAverage As Double
        Dim ldlFeed As Double
        Dim ldlConc As Double
        Dim ldlConcOsm As Double
        Dim ldlOsm As Double
        Dim sReportName As String
        Dim ElementNode As XmlElement
        Dim ElementStageNode As XmlElement
        Dim nCartridgePerStage As Integer

        ' Prev_Pass stays Nothing until the first pass finishes and afterwards holds the pass
        ' handled just before. Every branch for a pass other than the first reads it, so reaching
        ' such a branch on the first iteration would raise and end the method through ErrHandler.
        Prev_Pass = Nothing

        ' ROSAresult is the single root for the case; sections are appended to it in order:
        ' header, one Pass node per pass, scaling, then one PassElements node per pass.
        Dim ROSAresult As XmlElement = Results.CreateElement("ROSAresult")

        ' In hysteresis mode both the report name and the project information carry the maximum
        ' temperature from cState, e.g. 'Plant A (HYSTERESIS RUN - MAX TEMP = 35°C)'; the
        ' ProjectName header keeps the plain name.
        If cState.bHysteresisMode = True Then
            sReportName = oProject.Proj_Name & " (HYSTERESIS RUN - MAX TEMP = " & cState.dHysteresisMaxTemp & "°C)"
        Else
            sReportName = oProject.Proj_Name
        End If
        ROSAresult.SetAttribute("Name", sReportName)

        LCaseNode = Results.CreateElement("CaseHeader")
        Dim LROSAVerNode = Results.CreateElement("ROSAVersion")
        LROSAVerNode.InnerText = ROSAVer
        LCaseNode.AppendChild(LROSAVerNode)

        Dim LProjName = Results.CreateElement("ProjectName")
        LProjName.InnerText = oProject.Proj_Name
        LCaseNode.AppendChild(LProjName)

        Dim LAnalysisBy = Results.CreateElement("AnalysisBy")
        LAnalysisBy.InnerText = oProject.Analyzer.PersonName
        LCaseNode.AppendChild(LAnalysisBy)

        Dim LCompany = Results.CreateElement("Company")
        LCompany.InnerText = oProject.Analyzer.Company
        LCaseNode.AppendChild(LCompany)

        Dim LCase = Results.CreateElement("Case")
        ' iCase is a Short that is converted to text here, so case 2 is written as '2'.
        LCase.InnerText = iCase
        LCaseNode.AppendChild(LCase)

        Dim LAnalysisDate = Results.CreateElement("AnalysisDate")
        LAnalysisDate.InnerText = oProject.Item(iCase).DateLastUpdated
        LCaseNode.AppendChild(LAnalysisDate)

        Dim PassNode As XmlElement
        Dim StageNode As XmlElement

        ' The pass count for the diagram comes from cState.nPasses, not from the Passes collection
        ' used everywhere else below. Any value other than 1 uses the two-pass diagram, which
        ' reads the side-feed dosing chemical of pass 2, so a second pass must exist in that
        ' branch.
        If cState.nPasses = 1 Then
            Dim oneProcess As c1PD
            oneProcess = New c1PD
            oneProcess.DrawP1(oProject(iCase).RO_System.bBlendPermeate, cState.bP1C_P1F, _
                                            oProject(iCase).ScalingType, oProject(iCase).Dosing_Chem.RName)
        Else
            Dim twoProcess As c2PD
            twoProcess = New c2PD
            twoProcess.DrawP2(oProject(iCase).RO_System.bBlendPermeate, cState.bP1C_P1F, cState.bP2C_P1F, _
                              cState.bP2C_P2F, oProject(iCase).ScalingType, oProject(iCase).Dosing_Chem.RName, _
                              oProject(iCase).RO_System.Passes.ITem(2).SideFeed.Dosing_Chem.RName)
        End If


        '*************************CASE HEADER NODE

        Dim LImagePath = Results.CreateElement("ImagePath")
        ' ImagePath is an absolute path built from the startup folder, so the report refers to
        ' img.gif where the program runs rather than next to the report file.
        LImagePath.InnerText = Application.StartupPath & "\img.gif"
        LCaseNode.AppendChild(LImagePath)

        'PROJECT INFO
        Dim LProjInfo = Results.CreateElement("ProjectInformation")

        If cState.bHysteresisMode = True Then
            LProjInfo.InnerText = oProject.Proj_Info & " (HYSTERESIS RUN - MAX TEMP = " & cState.dHysteresisMaxTemp & "°C)"
        Else
            LProjInfo.InnerText = oProject.Proj_Info
        End If
        LCaseNode.AppendChild(LProjInfo)

        ROSAresult.AppendChild(LCaseNode)


        'ADD DATA CONTAINERS FOR PASS SUMMARY, STAGE SUMMARY AND PASS ELEMENTS FOR EACH PASS
        For Each pass In oProject(iCase).RO_System.Passes
            ' Both accumulators restart for every pass: PassSum collects pump power and TotalSum
            ' the element-weighted net driving pressure used after the stage loop.
            PassSum = 0
            TotalSum = 0
            PassNode = Results.CreateElement("Pass")

            PassNode.SetAttribute("Name", pass.ID)
            ' Flags are written only when true and never as '0', so a one-pass case whose pass has
            ' ID 1 gets FirstPass and LastPass on the same node and no MultiPass.
            If oProject(iCase).RO_System.Passes.Count > 1 Then PassNode.SetAttribute("MultiPass", "1")
            If pass.ID = 1 Then PassNode.SetAttribute("FirstPass", "1")


            If pass.ID = 2 Then PassNode.SetAttribute("SecondPass", "1")
            If pass.ID = oProject(iCase).RO_System.Passes.Count Then PassNode.SetAttribute("LastPass", "1")
            ' Recycle counts as present when the pass recirculates within its stages, or when the
            ' first pass has a RecircOption above 1; RecircPresent then decides whether an
            ' InitialAdjustedFeed row is written to the stream table.
            If pass.StageRecirc Or (pass.PassNum = 1 And pass.RecircOption > 1) Then
                PassNode.SetAttribute("HaveRecycle", "1")
                RecircPresent = True
            Else
                RecircPresent = False
            End If
            '************************************Pass Summary NODE*********************************************
            Dim LPassSummary = Results.CreateElement("PassSummary")
            Dim LHPPump = Results.CreateElement("HPPumpFlow")
            ' High-pressure pump flow is taken as the first stage's feed flow, while FeedFlow
            ' below is always the project's raw water flow, repeated unchanged under every pass.
            LHPPump.SetAttribute("Value", FormatThis(pass.Stages(1).feed_stream.Flow.Value))
            LHPPump.SetAttribute("Units", pass.Stages(1).feed_stream.Flow.Unit)
            LPassSummary.AppendChild(LHPPump)

            Dim LFeedFlow = Results.CreateElement("FeedFlow")
            LFeedFlow.SetAttribute("Value", FormatThis(oProject(iCase).WaterFed.Flow.Value))
            LFeedFlow.SetAttribute("Units", oProject(iCase).WaterFed.Flow.Unit)
            LPassSummary.AppendChild(LFeedFlow)

            Dim LFeedPressure = Results.CreateElement("FeedPressure")
            ' Reported feed pressure adds the first stage's plumbing pressure drop to the first
            ' vessel's feed pressure, e.g. 14.5 + 0.3 gives 14.80; the AdjustedFeed stream row
            ' repeats this same sum.
            LFeedPressure.SetAttribute("Value", FormatThis(pass.Stages(1).PressureVessels(1).feed_stream.Pressure.Value + pass.Stages(1).PressDropInPlumbing.Value))
            LFeedPressure.SetAttribute("Units", pass.Stages(1).PressureVessels(1).feed_stream.Pressure.Unit)
            LPassSummary.AppendChild(LFeedPressure)

            'WRITE INFO BACK FOR FOULING FACTOR
            Dim LFoulingFactor = Results.CreateElement("FoulingFactor")
            LFoulingFactor.SetAttribute("Value", FormatThis(pass.fouling_factor))

            LPassSummary.AppendChild(LFoulingFactor)


            'WRITE INFO BACK TO XML FOR Chemical Dosing
            'Side feed dosing is reported in <Else>.
            Dim LChemDose = Results.CreateElement("ChemDose")
            ' The first pass reports the case-level acid dose and its chemical; later passes
            ' report their own side-feed dosing amount and chemical.
            If pass.ID = 1 Then
                LChemDose.SetAttribute("Value", FormatThis(oProject(iCase).AcidAdded.Value))
                LChemDose.SetAttribute("Units", oProject(iCase).AcidAdded.Unit)
                LChemDose.SetAttribute("ChemName", oProject(iCase).Dosing_Chem.RName)
            Else
                LChemDose.SetAttribute("Value", FormatThis(pass.SideFeed.Dosing_Amt.Value))
                LChemDose.SetAttribute("Units", pass.SideFeed.Dosing_Amt.Unit)
                LChemDose.SetAttribute("ChemName", pass.SideFeed.Dosing_Chem.RName)
            End If
            LPassSummary.AppendChild(LChemDose)

            Dim LWaterType = Results.CreateElement("WaterType")
            LWaterType.SetAttribute("Value", pass.feed_stream.Water_Type)
            LPassSummary.AppendChild(LWaterType)
            'WRITE INFO BACK TO XML FOR TotalActiveArea
            Dim LTotalActiveArea = Results.CreateElement("TotalActiveArea")
            LTotalActiveArea.SetAttribute("Value", FormatThis(pass.TotalArea.Value))
            LTotalActiveArea.SetAttribute("Units", pass.TotalArea.Unit)
            LPassSummary.AppendChild(LTotalActiveArea)

            'WRITE INFO BACK TO XML FOR Number of elements
            Dim LNumberElements = Results.CreateElement("NumberElements")
            ' The element count multiplies each stage's vessel count by the elements in its first
            ' vessel, e.g. 4 vessels of 6 plus 2 vessels of 6 gives 36. Every vessel of a stage is
            ' counted as holding as many elements as vessel 1, and this total later divides
            ' TotalSum.
            nCartridgePerStage = 0

            For Each stage In pass.Stages
                nCartridgePerStage = nCartridgePerStage + (stage.Num_PVs * stage.PressureVessels(1).Elements.Count)
            Next

            LNumberElements.SetAttribute("Value", nCartridgePerStage)
            LPassSummary.AppendChild(LNumberElements)

            Dim LPermeateFlow = Results.CreateElement("PermeateFlow")
            LPermeateFlow.SetAttribute("Value", FormatThis(pass.permeate_stream.Flow.Value))
            LPermeateFlow.SetAttribute("Units", pass.permeate_stream.Flow.Unit)
            LPassSummary.AppendChild(LPermeateFlow)

            Dim LBlendPermeateFlow = Results.CreateElement("BlendedPermeateFlow")
            LBlendPermeateFlow.SetAttribute("Value", FormatThis(oProject(iCase).RO_System.permeate_stream.Flow.Value))
            LBlendPermeateFlow.SetAttribute("Units", oProject(iCase).RO_System.permeate_stream.Flow.Unit)
            LPassSummary.AppendChild(LBlendPermeateFlow)
            'WRITE INFO BACK TO XML FOR Pass Summary
            Dim LRecovery = Results.CreateElement("Recovery")
            ' Pass recovery is a percentage, e.g. 75 permeate over 100 feed gives 75.00 with units
            ' '%'; the per-element Recovery in the stage rows is a plain ratio without the factor
            ' 100.
            LRecovery.SetAttribute("Value", FormatThis((100 * (pass.permeate_stream.Flow.Value / pass.feed_stream.Flow.Value))))
            LRecovery.SetAttribute("Units", "%")
            LPassSummary.AppendChild(LRecovery)
            Dim LSystemRecovery = Results.CreateElement("SystemRecovery")
            ' System recovery uses the whole system's permeate and feed flows, so every pass node
            ' carries the same value.
            LSystemRecovery.SetAttribute("Value", FormatThis(100 * (oProject(iCase).RO_System.permeate_stream.Flow.Value / oProject(iCase).RO_System.feed_stream.Flow.Value)))
            LSystemRecovery.SetAttribute("Units", "%")
            LPassSummary.AppendChild(LSystemRecovery)
            Dim LFeedTemperature = Results.CreateElement("FeedTemperature")
            ' Temperature comes from the shared cState value with one decimal, e.g. 25 becomes
            ' 25.0, while its unit is taken from the pass feed stream.
            LFeedTemperature.SetAttribute("Value", FormatThis(cState.dTemperature, "0.0"))
            LFeedTemperature.SetAttribute("Units", pass.feed_stream.Temperature.Unit)
            LPassSummary.AppendChild(LFeedTemperature)

            Dim LOsmoticPressureFeed = Results.CreateElement("OsmoticPressureFeed")
            LOsmoticPressureFeed.SetAttribute("Value", FormatThis(pass.feed_stream.OsmoticPressure.Value))
            LOsmoticPressureFeed.SetAttribute("Units", pass.feed_stream.OsmoticPressure.Unit)
            LPassSummary.AppendChild(LOsmoticPressureFeed)
            Dim LOsmoticPressureConcentrate = Results.CreateElement("OsmoticPressureConcentrate")
            LOsmoticPressureConcentrate.SetAttribute("Value", FormatThis(pass.Concentrate_Stream.OsmoticPressure.Value))
            LOsmoticPressureConcentrate.SetAttribute("Units", pass.Concentrate_Stream.OsmoticPressure.Unit)
            LPassSummary.AppendChild(LOsmoticPressureConcentrate)

            ' The mean osmotic pressure is the simple average of feed and concentrate, e.g. (1.0 +
            ' 2.4) / 2 = 1.70, labeled with the concentrate's unit.
            ldlOsm = ((pass.Concentrate_Stream.OsmoticPressure.Value) + (pass.feed_stream.OsmoticPressure.Value)) / 2
            Dim LOsmoticPressureMean = Results.CreateElement("OsmoticPressureMean")
            LOsmoticPressureMean.SetAttribute("Value", FormatThis(ldlOsm))
            LOsmoticPressureMean.SetAttribute("Units", pass.Concentrate_Stream.OsmoticPressure.Unit)
            LPassSummary.AppendChild(LOsmoticPressureMean)

            Dim LFeedTDS = Results.CreateElement("FeedTDS")
            LFeedTDS.SetAttribute("Value", FormatThis(pass.feed_stream.TDS.Value))
            LFeedTDS.SetAttribute("Units", pass.feed_stream.TDS.Unit)
            LPassSummary.AppendChild(LFeedTDS)

            Dim LSidestreamFlow = Results.CreateElement("SidestreamFlow")
            ' SideStream is passed to FormatThis as it is and given the feed flow unit; unless it
            ' is a Single, Double or small integer type, the attribute reads NaN.
            LSidestreamFlow.SetAttribute("Value", FormatThis(pass.SideStream))
            LSidestreamFlow.SetAttribute("Units", pass.feed_stream.Flow.Unit)
            LPassSummary.AppendChild(LSidestreamFlow)

            Dim LSidestreamRatio = Results.CreateElement("SidestreamRatio")
            ' With exactly two passes the ratio divides pass 2 concentrate TDS by pass 1 feed TDS,
            ' e.g. 300 over 1500 gives 0.20 'times feed', and the same figure is written under
            ' both passes. Any other count writes single spaces as value and unit.
            If oProject(iCase).RO_System.Passes.Count = 2 Then
                LSidestreamRatio.SetAttribute("Value", FormatThis(oProject(iCase).RO_System.Passes.Item(2).Concentrate_Stream.TDS.Value / oProject(iCase).RO_System.Passes.Item(1).feed_stream.TDS.Value))
                LSidestreamRatio.SetAttribute("Units", "times feed")
            Else
                LSidestreamRatio.SetAttribute("Value", " ")
                LSidestreamRatio.SetAttribute("Units", " ")
            End If

            LPassSummary.AppendChild(LSidestreamRatio)

            Dim LAverageSystemFlux = Results.CreateElement("AverageSystemFlux")
            LAverageSystemFlux.SetAttribute("Value", FormatThis(pass.Ave_Flux.Value))
            LAverageSystemFlux.SetAttribute("Units", pass.Ave_Flux.Unit)
            LPassSummary.AppendChild(LAverageSystemFlux)

            PassNode.AppendChild(LPassSummary)
            '*************************END PASS SUMMARY NODE


            '******************************************STAGE SUMMARY NODE*****************************************


            Dim LStageSummary = Results.CreateElement("StageSummary")
            ' Stage rows use the first vessel of each stage for the element product name and the
            ' per-element list, so only one vessel per stage is reported in detail.
            For Each stage In pass.Stages
                StageNode = Results.CreateElement("Stage")
                StageNode.SetAttribute("Name", stage.ID)
                StageNode.SetAttribute("Element", stage.PressureVessels(1).Elements(1).ProdName)
                StageNode.SetAttribute("NumberPV", stage.Num_PVs)
                StageNode.SetAttribute("NumberElements", _
                                           stage.PressureVessels(1).Elements.Count)
                LInt = 0

                ' LInt numbers elements from 1 in vessel order. The first element also fixes the
                ' stage's flow and pressure units, while the TDS unit comes from the pass permeate
                ' rather than the element.
                For Each element In stage.PressureVessels(1).Elements
                    LInt = LInt + 1
                    If LInt = 1 Then
                        StageNode.SetAttribute("FlowUnit", element.permeate_stream.Flow.Unit)
                        StageNode.SetAttribute("TDSUnit", pass.permeate_stream.TDS.Unit)
                        StageNode.SetAttribute("PressUnit", element.feed_stream.Pressure.Unit)
                    End If
                    ElementNode = Results.CreateElement("Element")
                    ElementNode.SetAttribute("Number", LInt)
                    ' A zero element feed flow writes N/A instead of dividing; otherwise Recovery
                    ' is a ratio, e.g. 1.2 permeate over 10 feed gives 0.12.
                    If element.feed_stream.Flow.Value = 0 Then
                        ElementNode.SetAttribute("Recovery", "N/A")
                    Else
                        ElementNode.SetAttribute("Recovery", _
                                           FormatThis(element.permeate_stream.Flow.Value / _
                                           element.feed_stream.Flow.Value))
                    End If
                    ElementNode.SetAttribute("PermeateFlow", _
                                           FormatThis(element.permeate_stream.Flow.Value))
                    ElementNode.SetAttribute("PermeateTDS", _
                                           FormatThis(element.permeate_stream.TDS.Value))
                    ElementNode.SetAttribute("FeedFlow", _
                                           FormatThis(element.feed_stream.Flow.Value))
                    ElementNode.SetAttribute("FeedTDS", _
                                           FormatThis(element.feed_stream.TDS.Value))
                    ElementNode.SetAttribute("FeedPressure", _
                                           FormatThis(element.feed_stream.Pressure.Value))
                    StageNode.AppendChild(ElementNode)
                Next
                ' Stage-level rows follow the element rows: feed flow, first-vessel feed pressure,
                ' recirculation, concentrate flow and pressure, permeate flow, flux, permeate
                ' pressure, booster pressure and permeate TDS. Each row has its own unit, except
                ' permeate TDS, which borrows the pass permeate's unit.
                ElementStageNode = Results.CreateElement("FeedFlow")
                ElementStageNode.SetAttribute("Value", FormatThis(stage.feed_stream.Flow.Value))
                ElementStageNode.SetAttribute("Units", stage.feed_stream.Flow.Unit)
                StageNode.AppendChild(ElementStageNode)

                ElementStageNode = Results.CreateElement("FeedPressure")
                ElementStageNode.SetAttribute("Value", _
                                    FormatThis(stage.PressureVessels(1).feed_stream.Pressure.Value))
                ElementStageNode.SetAttribute("Units", _
                                    stage.PressureVessels(1).feed_stream.Pressure.Unit)
                StageNode.AppendChild(ElementStageNode)
                ElementStageNode = Results.CreateElement("RecircFlow")
                ElementStageNode.SetAttribute("Value", _
                                    FormatThis(stage.RecircleStream.Flow.Value))
                ElementStageNode.SetAttribute("Units", stage.RecircleStream.Flow.Unit)
                StageNode.AppendChild(ElementStageNode)

                ElementStageNode = Results.CreateElement("ConcFlow")
                ElementStageNode.SetAttribute("Value", _
                                    FormatThis(stage.Concentrate_Stream.Flow.Value))
                ElementStageNode.SetAttribute("Units", stage.Concentrate_Stream.Flow.Unit)
                StageNode.AppendChild(ElementStageNode)
                ElementStageNode = Results.CreateElement("ConcPress")
                ElementStageNode.SetAttribute("Value", _
                                    FormatThis(stage.Concentrate_Stream.Pressure.Value))
                ElementStageNode.SetAttribute("Units", stage.Concentrate_Stream.Pressure.Unit)
                StageNode.AppendChild(ElementStageNode)

                ElementStageNode = Results.CreateElement("PermFlow")
                ElementStageNode.SetAttribute("Value", _
                                    FormatThis(stage.permeate_stream.Flow.Value))
                ElementStageNode.SetAttribute("Units", stage.permeate_stream.Flow.Unit)
                StageNode.AppendChild(ElementStageNode)

                ElementStageNode = Results.CreateElement("AvgFlux")

                ElementStageNode.SetAttribute("Value", _
                                    FormatThis(stage.Ave_Flux.Value))
                ElementStageNode.SetAttribute("Units", stage.Ave_Flux.Unit)
                StageNode.AppendChild(ElementStageNode)
                ElementStageNode = Results.CreateElement("PermPress")
                ElementStageNode.SetAttribute("Value", _
                                    FormatThis(stage.permeate_stream.Pressure.Value))
                ElementStageNode.SetAttribute("Units", stage.permeate_stream.Pressure.Unit)
                StageNode.AppendChild(ElementStageNode)
                ElementStageNode = Results.CreateElement("BoostPress")
                ElementStageNode.SetAttribute("Value", FormatThis(stage.BoosterPump.Pressure.Value))
                ElementStageNode.SetAttribute("Units", stage.BoosterPump.Pressure.Unit)
                StageNode.AppendChild(ElementStageNode)
                ElementStageNode = Results.CreateElement("PermTDS")
                ElementStageNode.SetAttribute("Value", _
                                    FormatThis(stage.permeate_stream.TDS.Value))
                ElementStageNode.SetAttribute("Units", pass.permeate_stream.TDS.Unit)
                StageNode.AppendChild(ElementStageNode)

                ElementStageNode = Results.CreateElement("ConcentrateImpurities")
                ' The stage's concentrate and permeate impurity blocks go through
                ' AddImpurityToStage, which fills the node in place before it is appended here.
                AddImpurityToStage(oProject.Item(iCase), ElementStageNode, _
                                    stage.Concentrate_Stream)
                StageNode.AppendChild(ElementStageNode)

                ElementStageNode = Results.CreateElement("PermeateImpurities")
                AddImpurityToStage(oProject.Item(iCase), ElementStageNode, _
                                    stage.permeate_stream)
                StageNode.AppendChild(ElementStageNode)
                ' Each stage's booster pump power is added here and the pass pump's power after
                ' the loop, so PassSum ends as the total pump power of the pass.
                PassSum += stage.BoosterPump.PumpPower.Value
                ldlRFeed = stage.PressureVessels(1).feed_stream.Pressure.Value
                ldlConc = stage.Concentrate_Stream.Pressure.Value
                ldlFeed = stage.PressureVessels(1).feed_stream.OsmoticPressure.Value
                ldlConcOsm = stage.Concentrate_Stream.OsmoticPressure.Value
                ldlOsm = stage.PressureVessels(1).permeate_stream.OsmoticPressure.Value

                ' Stage net driving pressure is the mean of vessel feed and concentrate pressures
                ' minus the mean feed and concentrate osmotic pressure, with permeate osmotic
                ' pressure added back. For example, (15 + 13) / 2 = 14, minus ((1.0 + 2.0) / 2 -
                ' 0.05) = 1.45, gives 12.55.
                ldlAverage = (ldlRFeed + ldlConc) / 2
                ldlAverage = ldlAverage - ((ldlFeed + ldlConcOsm) / 2 - ldlOsm)
                ' Weighting by the stage's element count and later dividing by nCartridgePerStage
                ' gives an element-weighted mean for the pass, e.g. 12.55 over 24 elements and
                ' 10.55 over 12 gives (301.2 + 126.6) / 36 = 11.88.
                TotalSum += ldlAverage * (stage.Num_PVs * _
                                    stage.PressureVessels(1).Elements.Count)

                LStageSummary.AppendChild(StageNode)

            Next stage

            PassNode.AppendChild(LStageSummary)


            ' The division is floating point, so a pass with no elements yields a non-finite value
            ' rather than an error.
            TotalSum = TotalSum / nCartridgePerStage

            Dim LNetDrivingPressure = Results.CreateElement("MeanNetDrivingPressure")
            LNetDrivingPressure.SetAttribute("Value", FormatThis(TotalSum))
            LNetDrivingPressure.SetAttribute("Units", pass.Concentrate_Stream.Pressure.Unit)
            PassNode.AppendChild(LNetDrivingPressure)

            PassSum += pass.Pump.PumpPower.Value
            Dim LPassPower = Results.CreateElement("PassPower")
            LPassPower.SetAttribute("Value", FormatThis(PassSum))
            ' PassPower is always labeled kW, whatever units the pump objects carry.
            LPassPower.SetAttribute("Units", "kW")
            PassNode.AppendChild(LPassPower)


            Dim LSpecificEnergy = Results.CreateElement("SpecificEnergy")

            ' When permeate is blended and this is the last pass, specific energy divides by the
            ' blended system permeate flow fetched as stream 8; otherwise it divides by the pass's
            ' own permeate flow. SpecEnergyVal and SpecEnergyUnits persist across passes, so a
            ' flow unit that CalcSpecificEnergy does not handle leaves the previous pass's figures
            ' in place.
            If oProject(iCase).RO_System.bBlendPermeate = True And pass.PassNum = oProject(iCase).RO_System.Passes.Count Then
                SysRawWaterProdConc = FindStream(oProject(iCase).RO_System, pass, "8")
                Call Me.CalcSpecificEnergy(PassSum, _
                                            SysRawWaterProdConc.Flow, _
                                            SpecEnergyVal, _
                                            SpecEnergyUnits)
            Else
                Call Me.CalcSpecificEnergy(PassSum, _
                                            pass.permeate_stream.Flow, _
                                            SpecEnergyVal, _
                                            SpecEnergyUnits)
            End If

            LSpecificEnergy.SetAttribute("Value", FormatThis(SpecEnergyVal))
            LSpecificEnergy.SetAttribute("Units", SpecEnergyUnits)
            PassNode.AppendChild(LSpecificEnergy)

            ' StageNode is reused here as the PassStreams container. The rows appended to it, in
            ' order, form the stream table, each tagged with a StreamNumber in which a suffix A
            ' marks a pass after the first.
            StageNode = Results.CreateElement("PassStreams")


            ' The first pass starts from the raw project water as stream 1; later passes start
            ' from the previous pass's permeate as stream 1A, which has a dash instead of a
            ' pressure.
            If pass.ID = 1 Then
                ElementStageNode = Results.CreateElement("RawFeed")
                ElementStageNode.SetAttribute("StreamNumber", "1")



                ElementStageNode.SetAttribute("Flow", FormatThis(oProject(iCase).WaterFed.Flow.Value))
                ElementStageNode.SetAttribute("Pressure", FormatThis(oProject(iCase).WaterFed.Pressure.Value))
                ElementStageNode.SetAttribute("TDS", FormatThis(oProject(iCase).WaterFed.TDS.Value))
                ' pH and CO2 are given only when ions were entered; otherwise both read N/A. CO2
                ' is the equilibrium value times 44, e.g. 0.5 gives 22.00.
                If oProject(iCase).EnterIons Then
                    ElementStageNode.SetAttribute("pH", FormatThis(oProject(iCase).WaterFed.pH))
                    ElementStageNode.SetAttribute("CO2", FormatThis(oProject(iCase).WaterFed.Equi_CO2 * 44))
                Else
                    ElementStageNode.SetAttribute("pH", "N/A")
                    ElementStageNode.SetAttribute("CO2", "N/A")
                End If

                ' Boron is rebuilt from the two boron solutes: each concentration is divided by
                ' its own divisor and the sum is multiplied by 10.81. For example, 5 of H3BO3
                ' alone gives 5 / 61.83 × 10.81 = 0.87, and a stream with neither solute reports
                ' 0.00.
                BoronConc = 0
                For Each solute In oProject(iCase).WaterFed.Impurities
                    ' Each solute becomes an attribute named by its short name. SetAttribute
                    ' overwrites an existing attribute, so a later solute with the same short name
                    ' replaces the earlier one.
                    ElementStageNode.SetAttribute(solute.Component.Short_Name, _
                                                  FormatThis(solute.Concentration.Value))
                    If solute.Component.Short_Name = "H3BO3" Then
                        BoronConc = BoronConc + solute.Concentration.Value / 61.83

                    End If

                    If solute.Component.Short_Name = "H2BO3" Then
                        BoronConc = BoronConc + solute.Concentration.Value / 60.83

                    End If
                    ' An H2CO3 solute overwrites the CO2 attribute set above with its
                    ' concentration times 44/62, e.g. 31 gives 22.00, even when ions were not
                    ' entered and CO2 read N/A.
                    If solute.Component.Short_Name = "H2CO3" Then
                        ElementStageNode.SetAttribute("CO2", FormatThis(solute.Concentration.Value * 44 / 62))
                    End If

                Next
                ElementStageNode.SetAttribute("Boron", FormatThis(BoronConc * 10.81))
                StageNode.AppendChild(ElementStageNode)
            Else
                ElementStageNode = Results.CreateElement("RawFeed")
                ElementStageNode.SetAttribute("StreamNumber", "1A")
                ElementStageNode.SetAttribute("Flow", FormatThis(Prev_Pass.permeate_stream.Flow.Value))
                ElementStageNode.SetAttribute("Pressure", "-")
                ElementStageNode.SetAttribute("TDS", FormatThis(Prev_Pass.permeate_stream.TDS.Value))
                If oProject(iCase).EnterIons = True Then
                    ElementStageNode.SetAttribute("pH", FormatThis(Prev_Pass.permeate_stream.pH))
                    ElementStageNode.SetAttribute("CO2", FormatThis(Prev_Pass.permeate_stream.Equi_CO2 * 44))
                Else
                    ElementStageNode.SetAttribute("pH", "N/A")
                    ElementStageNode.SetAttribute("CO2", "N/A")

                End If

                BoronConc = 0
                For Each solute In Prev_Pass.permeate_stream.Impurities
                    ElementStageNode.SetAttribute(solute.Component.Short_Name, _
                                                  FormatThis(solute.Concentration.Value))
                    If solute.Component.Short_Name = "H3BO3" Then
                        BoronConc = BoronConc + solute.Concentration.Value / 61.83
                    End If

                    If solute.Component.Short_Name = "H2BO3" Then
                        BoronConc = BoronConc + solute.Concentration.Value / 60.83

                    End If
                    If solute.Component.Short_Name = "H2CO3" Then
                        ElementStageNode.SetAttribute("CO2", FormatThis(solute.Concentration.Value * 44 / 62))
                    End If
                Next
                ElementStageNode.SetAttribute("Boron", FormatThis(BoronConc * 10.81))
                StageNode.AppendChild(ElementStageNode)
            End If


            ' Only passes with recycle get an InitialAdjustedFeed row, and it carries no
            ' StreamNumber. The first pass takes it from the system feed stream, later passes from
            ' their own feed stream.
            If RecircPresent = True Then

                ElementStageNode = Results.CreateElement("InitialAdjustedFeed")

                If pass.ID = 1 Then
                    ElementStageNode.SetAttribute("Flow", FormatThis(oProject(iCase).RO_System.feed_stream.Flow.Value))
                    ElementStageNode.SetAttribute("Pressure", FormatThis(oProject(iCase).RO_System.feed_stream.Pressure.Value))
                    ElementStageNode.SetAttribute("TDS", FormatThis(oProject(iCase).RO_System.feed_stream.TDS.Value))
                    If oProject(iCase).EnterIons Then
                        ElementStageNode.SetAttribute("pH", FormatThis(oProject(iCase).RO_System.feed_stream.pH))
                        ElementStageNode.SetAttribute("CO2", FormatThis(oProject(iCase).RO_System.feed_stream.Equi_CO2 * 44))
                    Else
                        ElementStageNode.SetAttribute("pH", "N/A")
                        ElementStageNode.SetAttribute("CO2", "N/A")
                    End If
                    BoronConc = 0
                    For Each solute In oProject(iCase).RO_System.feed_stream.Impurities
                        ElementStageNode.SetAttribute(solute.Component.Short_Name, _
                                                      FormatThis(solute.Concentration.Value))
                        If solute.Component.Short_Name = "H3BO3" Then
                            BoronConc = BoronConc + solute.Concentration.Value / 61.83

                        End If

                        If solute.Component.Short_Name = "H2BO3" Then
                            BoronConc = BoronConc + solute.Concentration.Value / 60.83
                        End If
                        If solute.Component.Short_Name = "H2CO3" Then
                            ElementStageNode.SetAttribute("CO2", FormatThis(solute.Concentration.Value * 44 / 62))
                        End If
                    Next
                    ElementStageNode.SetAttribute("Boron", FormatThis(BoronConc * 10.81))
                Else
                    ElementStageNode.SetAttribute("Flow", FormatThis(pass.feed_stream.Flow.Value))
                    ElementStageNode.SetAttribute("Pressure", FormatThis(pass.feed_stream.Pressure.Value))
                    ElementStageNode.SetAttribute("TDS", FormatThis(pass.feed_stream.TDS.Value))
                    If oProject(iCase).EnterIons = True Then
                        ElementStageNode.SetAttribute("pH", FormatThis(pass.feed_stream.pH))
                        ElementStageNode.SetAttribute("CO2", FormatThis(pass.feed_stream.Equi_CO2 * 44))
                    Else
                        ElementStageNode.SetAttribute("pH", "N/A")
                        ElementStageNode.SetAttribute("CO2", "N/A")
                    End If
                    BoronConc = 0
                    For Each solute In pass.feed_stream.Impurities
                        ElementStageNode.SetAttribute(solute.Component.Short_Name, _
                                                      FormatThis(solute.Concentration.Value))
                        If solute.Component.Short_Name = "H3BO3" Then
                            BoronConc = BoronConc + solute.Concentration.Value / 61.83

                        End If

                        If solute.Component.Short_Name = "H2BO3" Then
                            BoronConc = BoronConc + solute.Concentration.Value / 60.83

                        End If
                        If solute.Component.Short_Name = "H2CO3" Then
                            ElementStageNode.SetAttribute("CO2", FormatThis(solute.Concentration.Value * 44 / 62))
                        End If

                    Next
                    ElementStageNode.SetAttribute("Boron", FormatThis(BoronConc * 10.81))
                End If
                StageNode.AppendChild(ElementStageNode)

            End If


            ' Stream 2 is added for the first pass when it recycles or when a one-pass system
            ' blends permeate, and for later passes only when blending. AddStream writes nothing
            ' if FindStream finds no stream.
            If pass.PassNum = 1 Then
                If pass.RecircOption > 1 Or (oProject(iCase).RO_System.bBlendPermeate And oProject(iCase).RO_System.Passes.Count = 1) Then
                    Call AddStream(oProject, iCase, pass, "2", Results, StageNode, 1)

                End If
            Else
                If oProject(iCase).RO_System.bBlendPermeate = True Then
                    Call AddStream(oProject, iCase, pass, "2", Results, StageNode, 2)
                End If
            End If

            ElementStageNode = Results.CreateElement("AdjustedFeed")
            ' IIf evaluates both strings but returns one: 3 for the first pass, 3A for others. The
            ' pressure repeats the FeedPressure sum from the pass summary.
            ElementStageNode.SetAttribute("StreamNumber", IIf(pass.PassNum = 1, "3", "3A"))

            ElementStageNode.SetAttribute("Flow", FormatThis(pass.Stages.Item(1).feed_stream.Flow.Value))
            ElementStageNode.SetAttribute("Pressure", FormatThis(pass.Stages.Item(1).PressureVessels(1).feed_stream.Pressure.Value + pass.Stages.Item(1).PressDropInPlumbing.Value))
            ElementStageNode.SetAttribute("TDS", FormatThis(pass.Stages.Item(1).feed_stream.TDS.Value))
            If oProject(iCase).EnterIons Then
                ElementStageNode.SetAttribute("pH", FormatThis(pass.Stages.Item(1).feed_stream.pH))
                ElementStageNode.SetAttribute("CO2", FormatThis(pass.Stages.Item(1).feed_stream.Equi_CO2 * 44))
            Else
                ElementStageNode.SetAttribute("pH", "N/A")
                ElementStageNode.SetAttribute("CO2", "N/A")
            End If

            BoronConc = 0
            For Each solute In pass.Stages(1).feed_stream.Impurities
                ElementStageNode.SetAttribute(solute.Component.Short_Name, _
                                              FormatThis(solute.Concentration.Value))

                If solute.Component.Short_Name = "H3BO3" Then
                    BoronConc = BoronConc + solute.Concentration.Value / 61.83

                End If

                If solute.Component.Short_Name = "H2BO3" Then
                    BoronConc = BoronConc + solute.Concentration.Value / 60.83

                End If

                If solute.Component.Short_Name = "H2CO3" Then
                    ElementStageNode.SetAttribute("CO2", FormatThis(solute.Concentration.Value * 44 / 62))
                End If

            Next
            ElementStageNode.SetAttribute("Boron", FormatThis(BoronConc * 10.81))
            StageNode.AppendChild(ElementStageNode)

            ' A pass with stage recycle adds stream 4, the recycle back to stage 1, found through
            ' the pass's own divergence.
            If pass.StageRecirc Then Call AddStream(oProject, iCase, pass, "4", Results, StageNode, 3)

            ElementStageNode = Results.CreateElement("Concentrate")
            ' Concentrate numbering depends on recycle. With stage recycle, stream 5 is the last
            ' stage's concentrate and this row becomes 6 or 6A; without it, this row is 5 or 5A.
            ' When the previous pass has a RecircOption above 1, the row gets no StreamNumber, and
            ' without stage recycle stream 5 is added separately, named 5A by AddStream for pass
            ' 2.
            If pass.StageRecirc = True Then
                Call AddStream(oProject, iCase, pass, "5", Results, StageNode, 4)

                If (pass.PassNum = 1) Then
                    ElementStageNode.SetAttribute("StreamNumber", "6")

                ElseIf (Prev_Pass.RecircOption <= 1) Then
                    ElementStageNode.SetAttribute("StreamNumber", "6A")
                End If
            Else
                If pass.PassNum = 1 Then
                    ElementStageNode.SetAttribute("StreamNumber", "5")
                ElseIf Prev_Pass.RecircOption > 1 Then
                    Call AddStream(oProject, iCase, pass, "5", Results, StageNode, 5)
                Else
                    ElementStageNode.SetAttribute("StreamNumber", "5A")
                End If

            End If


            ' Whatever number was chosen, this row's values always come from the pass concentrate
            ' stream.
            ElementStageNode.SetAttribute("Flow", FormatThis(pass.Concentrate_Stream.Flow.Value))
            ElementStageNode.SetAttribute("Pressure", FormatThis(pass.Concentrate_Stream.Pressure.Value))
            ElementStageNode.SetAttribute("TDS", FormatThis(pass.Concentrate_Stream.TDS.Value))
            If oProject(iCase).EnterIons Then
                ElementStageNode.SetAttribute("pH", FormatThis(pass.Concentrate_Stream.pH))
                ElementStageNode.SetAttribute("CO2", FormatThis(pass.Concentrate_Stream.Equi_CO2 * 44))
            Else
                ElementStageNode.SetAttribute("pH", "N/A")
                ElementStageNode.SetAttribute("CO2", "N/A")
            End If

            BoronConc = 0

            For Each solute In pass.Concentrate_Stream.Impurities
                ElementStageNode.SetAttribute(solute.Component.Short_Name, _
                                              FormatThis(solute.Concentration.Value))
                If solute.Component.Short_Name = "H3BO3" Then
                    BoronConc = BoronConc + solute.Concentration.Value / 61.83

                End If

                If solute.Component.Short_Name = "H2BO3" Then
                    BoronConc = BoronConc + solute.Concentration.Value / 60.83

                End If
                If solute.Component.Short_Name = "H2CO3" Then
                    ElementStageNode.SetAttribute("CO2", FormatThis(solute.Concentration.Value * 44 / 62))
                End If


            Next
            ElementStageNode.SetAttribute("Boron", FormatThis(BoronConc * 10.81))

            StageNode.AppendChild(ElementStageNode)

            ' Only the second pass, and only when the first pass has a RecircOption above 1, adds
            ' stream 6 (written as 6A) after the concentrate row; the same condition adds stream R
            ' after the permeate.
            If pass.PassNum = 2 Then
                If Prev_Pass.RecircOption > 1 Then Call AddStream(oProject, iCase, pass, "6", Results, StageNode, 6)
            End If


            ElementStageNode = Results.CreateElement("Permeate")
            ' Permeate row 7 or 7A has no pressure value and shows a dash.
            ElementStageNode.SetAttribute("StreamNumber", IIf(pass.PassNum = 1, "7", "7A"))

            ElementStageNode.SetAttribute("Flow", FormatThis(pass.permeate_stream.Flow.Value))
            ElementStageNode.SetAttribute("Pressure", "-")
            ElementStageNode.SetAttribute("TDS", FormatThis(pass.permeate_stream.TDS.Value))
            If oProject(iCase).EnterIons Then
                ElementStageNode.SetAttribute("pH", FormatThis(pass.permeate_stream.pH))
                ElementStageNode.SetAttribute("CO2", FormatThis(pass.permeate_stream.Equi_CO2 * 44))
            Else
                ElementStageNode.SetAttribute("pH", "N/A")
                ElementStageNode.SetAttribute("CO2", "N/A")
            End If

            BoronConc = 0
            For Each solute In pass.permeate_stream.Impurities
                ElementStageNode.SetAttribute(solute.Component.Short_Name, FormatThis(solute.Concentration.Value))

                If solute.Component.Short_Name = "H3BO3" Then
                    BoronConc = BoronConc + solute.Concentration.Value / 61.83

                End If

                If solute.Component.Short_Name = "H2BO3" Then
                    BoronConc = BoronConc + solute.Concentration.Value / 60.83

                End If

                If solute.Component.Short_Name = "H2CO3" Then
                    ElementStageNode.SetAttribute("CO2", FormatThis(solute.Concentration.Value * 44 / 62))
                End If

            Next
            ElementStageNode.SetAttribute("Boron", FormatThis(BoronConc * 10.81))
            StageNode.AppendChild(ElementStageNode)

            ' With blending on, stream B and stream 8 are attempted for every pass, but FindStream
            ' returns them only for the last pass, so earlier passes get no such rows.
            If oProject(iCase).RO_System.bBlendPermeate Then Call AddStream(oProject, iCase, pass, "B", Results, StageNode, 7)

            If pass.PassNum = 2 Then
                If Prev_Pass.RecircOption > 1 Then Call AddStream(oProject, iCase, pass, "R", Results, StageNode, 8)

            End If
            If oProject(iCase).RO_System.bBlendPermeate Then
                Call AddStream(oProject, iCase, pass, "8", Results, StageNode, 9)
            End If
            PassNode.AppendChild(StageNode)

            StageNode = Results.CreateElement("DesignWarnings")
            ' A warning may carry parameters after '|' separators: the first piece becomes the
            ' text and the rest become P1, P2 and so on. For example, 'Flux high|2|1' gives the
            ' text 'Flux high' with P1 '2' and P2 '1'. An empty list still writes one '-None-'
            ' warning, and iStageCount is reused here as InStr position and loop counter.
            If pass.DesignInfo.Count > 0 Then
                For Each xobj In pass.DesignInfo
                    myNewNode = Results.CreateElement("Warning")
                    iStageCount = InStr(xobj, "|")

                    If iStageCount > 0 Then
                        LArray = Split(xobj, "|")
                        myNewNode.InnerText = LArray(0)
                        For iStageCount = 1 To UBound(LArray)
                            myNewNode.SetAttribute("P" & iStageCount, LArray(iStageCount))
                        Next
                    Else
                        myNewNode.InnerText = xobj
                    End If
                    StageNode.AppendChild(myNewNode)
                Next xobj
            Else

                myNewNode = Results.CreateElement("Warning")
                myNewNode.InnerText = "-None-"
                StageNode.AppendChild(myNewNode)

            End If
            PassNode.AppendChild(StageNode)
            StageNode = Results.CreateElement("SolubilityWarnings")
            ' Solubility warnings come from the pass concentrate stream and follow the same split
            ' and '-None-' rules as the design warnings.
            If pass.Concentrate_Stream.Warnings.Count > 0 Then
                For Each xobj In pass.Concentrate_Stream.Warnings
                    myNewNode = Results.CreateElement("Warning")
                    iStageCount = InStr(xobj, "|")

                    If iStageCount > 0 Then
                        LArray = Split(xobj, "|")
                        myNewNode.InnerText = LArray(0)
                        For iStageCount = 1 To UBound(LArray)
                            myNewNode.SetAttribute("P" & iStageCount, LArray(iStageCount))
                        Next
                    Else
                        myNewNode.InnerText = xobj
                    End If
                    StageNode.AppendChild(myNewNode)
                Next xobj
            Else
                myNewNode = Results.CreateElement("Warning")
                myNewNode.InnerText = "-None-"


                StageNode.AppendChild(myNewNode)
            End If
            PassNode.AppendChild(StageNode)
            ROSAresult.AppendChild(PassNode)
            ' Remembering the pass here lets the next iteration read this pass's permeate and
            ' RecircOption.
            Prev_Pass = pass
        Next pass

        '*************************************END PASS***********************************************

        '**************************BEGIN SCALING CALCULATIONS


        If oProject(iCase).EnterIons = True Then
            ' The scaling section exists only when ions were entered. It reports the raw feed, the
            ' adjusted system feed and the first pass concentrate, plus the second pass
            ' concentrate when there is more than one pass.
            PassNode = Results.CreateElement("ScalingCalculations")
            StageNode = Results.CreateElement("Feed")

            StageNode.SetAttribute("pH", FormatThis(oProject(iCase).WaterFed.pH))
            StageNode.SetAttribute("LSI", FormatThis(oProject(iCase).WaterFed.Lsi))
            StageNode.SetAttribute("StiffDavis", FormatThis(oProject(iCase).WaterFed.StiffDavis))
            StageNode.SetAttribute("IonStrength", FormatThis(oProject(iCase).WaterFed.IonStrength))
            StageNode.SetAttribute("TDS", FormatThis(oProject(iCase).WaterFed.TDS.Value))

            ' HCO3 and CO3 are read from fixed positions 9 and 8 of the impurity collection, so
            ' those positions must hold those ions for the values to match their labels; the same
            ' positions are used for every stream in this section.
            StageNode.SetAttribute("HCO3", FormatThis(oProject(iCase).WaterFed.Impurities.ITem(9).Concentration.Value))
            StageNode.SetAttribute("CO2", FormatThis(oProject(iCase).WaterFed.Equi_CO2 * 44))
            StageNode.SetAttribute("CO3", FormatThis(oProject(iCase).WaterFed.Impurities.ITem(8).Concentration.Value))

            For Each solute In oProject(iCase).WaterFed.SaturatedChems
                ' Saturated chemical names go through AttrCleanName before becoming attribute
                ' names, and each writes its equivalent concentration rather than its plain
                ' concentration.
                StageNode.SetAttribute(AttrCleanName(solute.Component.Short_Name), FormatThis(solute.Equiv_Conc.Value))
            Next


            PassNode.AppendChild(StageNode)

            StageNode = Results.CreateElement("AdjustedFeed")
            StageNode.SetAttribute("pH", FormatThis(oProject(iCase).RO_System.feed_stream.pH))
            StageNode.SetAttribute("LSI", FormatThis(oProject(iCase).RO_System.feed_stream.Lsi))
            StageNode.SetAttribute("StiffDavis", FormatThis(oProject(iCase).RO_System.feed_stream.StiffDavis))
            StageNode.SetAttribute("IonStrength", FormatThis(oProject(iCase).RO_System.feed_stream.IonStrength))
            StageNode.SetAttribute("TDS", FormatThis(oProject(iCase).RO_System.feed_stream.TDS.Value))

            StageNode.SetAttribute("HCO3", FormatThis(oProject(iCase).RO_System.feed_stream.Impurities.ITem(9).Concentration.Value))
            StageNode.SetAttribute("CO2", FormatThis(oProject(iCase).RO_System.feed_stream.Equi_CO2 * 44))
            StageNode.SetAttribute("CO3", FormatThis(oProject(iCase).RO_System.feed_stream.Impurities.ITem(8).Concentration.Value))

            For Each solute In oProject(iCase).RO_System.feed_stream.SaturatedChems
                StageNode.SetAttribute(AttrCleanName(solute.Component.Short_Name), FormatThis(solute.Equiv_Conc.Value))
            Next

            PassNode.AppendChild(StageNode)

            StageNode = Results.CreateElement("Concentrate")
            StageNode.SetAttribute("pH", FormatThis(oProject(iCase).RO_System.Passes.ITem(1).Concentrate_Stream.pH))
            StageNode.SetAttribute("LSI", FormatThis(oProject(iCase).RO_System.Passes.ITem(1).Concentrate_Stream.Lsi))
            StageNode.SetAttribute("StiffDavis", FormatThis(oProject(iCase).RO_System.Passes.ITem(1).Concentrate_Stream.StiffDavis))
            StageNode.SetAttribute("IonStrength", FormatThis(oProject(iCase).RO_System.Passes.ITem(1).Concentrate_Stream.IonStrength))
            StageNode.SetAttribute("TDS", FormatThis(oProject(iCase).RO_System.Passes.ITem(1).Concentrate_Stream.TDS.Value))

            StageNode.SetAttribute("HCO3", FormatThis(oProject(iCase).RO_System.Passes.ITem(1).Concentrate_Stream.Impurities.ITem(9).Concentration.Value))
            StageNode.SetAttribute("CO2", FormatThis(oProject(iCase).RO_System.Passes.ITem(1).Concentrate_Stream.Equi_CO2 * 44))
            StageNode.SetAttribute("CO3", FormatThis(oProject(iCase).RO_System.Passes.ITem(1).Concentrate_Stream.Impurities.ITem(8).Concentration.Value))

            For Each solute In oProject(iCase).RO_System.Passes.ITem(1).Concentrate_Stream.SaturatedChems
                StageNode.SetAttribute(AttrCleanName(solute.Component.Short_Name), FormatThis(solute.Equiv_Conc.Value))
            Next

            PassNode.AppendChild(StageNode)

            If oProject(iCase).RO_System.Passes.Count > 1 Then
                StageNode = Results.CreateElement("Pass2Concentrate")
                StageNode.SetAttribute("pH", FormatThis(oProject(iCase).RO_System.Passes.ITem(2).Concentrate_Stream.pH))
                StageNode.SetAttribute("LSI", FormatThis(oProject(iCase).RO_System.Passes.ITem(2).Concentrate_Stream.Lsi))
                StageNode.SetAttribute("StiffDavis", FormatThis(oProject(iCase).RO_System.Passes.ITem(2).Concentrate_Stream.StiffDavis))
                StageNode.SetAttribute("IonStrength", FormatThis(oProject(iCase).RO_System.Passes.ITem(2).Concentrate_Stream.IonStrength))
                StageNode.SetAttribute("TDS", FormatThis(oProject(iCase).RO_System.Passes.ITem(2).Concentrate_Stream.TDS.Value))

                StageNode.SetAttribute("HCO3", FormatThis(oProject(iCase).RO_System.Passes.ITem(2).Concentrate_Stream.Impurities.ITem(9).Concentration.Value))
                StageNode.SetAttribute("CO2", FormatThis(oProject(iCase).RO_System.Passes.ITem(2).Concentrate_Stream.Equi_CO2 * 44))
                StageNode.SetAttribute("CO3", FormatThis(oProject(iCase).RO_System.Passes.ITem(2).Concentrate_Stream.Impurities.ITem(8).Concentration.Value))

                For Each solute In oProject(iCase).RO_System.Passes.ITem(2).Concentrate_Stream.SaturatedChems
                    StageNode.SetAttribute(AttrCleanName(solute.Component.Short_Name), FormatThis(solute.Equiv_Conc.Value))
                Next

                PassNode.AppendChild(StageNode)
            End If

            ' A nonzero balance ion adds a Balance row. A negative amount names the first balance
            ' chemical description and a positive one the second, and Amount is the absolute
            ' value, e.g. -3.2 gives Descs(1) with 3.20.
            If oProject(iCase).WaterFed.AddBalanceIon <> 0 Then
                StageNode = Results.CreateElement("Balance")
                If oProject(iCase).WaterFed.AddBalanceIon < 0 Then
                    StageNode.SetAttribute("Chem", CStr(oProject(iCase).Balance_Chem.Descs(1)))
                Else
                    StageNode.SetAttribute("Chem", CStr(oProject(iCase).Balance_Chem.Descs(2)))
                End If
                StageNode.SetAttribute("Amount", FormatThis(Math.Abs(oProject(iCase).WaterFed.AddBalanceIon)))
                PassNode.AppendChild(StageNode)
            End If

            ROSAresult.AppendChild(PassNode)
        End If

        '***************************BEGIN RAW ELEMENT SECTION
        For Each pass In oProject(iCase).RO_System.Passes
            ' The raw element section repeats, for every pass and stage, the per-element rows
            ' already written under StageSummary, so both places must be changed together to stay
            ' consistent.
            PassNode = Results.CreateElement("PassElements")
            PassNode.SetAttribute("Name", pass.ID)
            If oProject(iCase).RO_System.Passes.Count > 1 Then PassNode.SetAttribute("MultiPass", "1")

            For Each stage In pass.Stages

                StageNode = Results.CreateElement("Stage")
                StageNode.SetAttribute("Name", stage.ID)


                iStageCount = 0

                For Each element In stage.PressureVessels(1).Elements
                    iStageCount = iStageCount + 1

                    If iStageCount = 1 Then
                        StageNode.SetAttribute("FlowUnit", element.permeate_stream.Flow.Unit)
                        StageNode.SetAttribute("TDSUnit", pass.permeate_stream.TDS.Unit)
                        StageNode.SetAttribute("PressUnit", element.feed_stream.Pressure.Unit)
                    End If

                    myNewNode = Results.CreateElement("Element")
                    myNewNode.SetAttribute("Number", iStageCount)
                    If element.feed_stream.Flow.Value = 0 Then
                        myNewNode.SetAttribute("Recovery", "N/A")
                    Else
                        myNewNode.SetAttribute("Recovery", FormatThis(element.permeate_stream.Flow.Value / element.feed_stream.Flow.Value))
                    End If
                    myNewNode.SetAttribute("PermeateFlow", FormatThis(element.permeate_stream.Flow.Value))
                    myNewNode.SetAttribute("PermeateTDS", FormatThis(element.permeate_stream.TDS.Value))
                    myNewNode.SetAttribute("FeedFlow", FormatThis(element.feed_stream.Flow.Value))
                    myNewNode.SetAttribute("FeedTDS", FormatThis(element.feed_stream.TDS.Value))
                    myNewNode.SetAttribute("FeedPressure", FormatThis(element.feed_stream.Pressure.Value))

                    StageNode.AppendChild(myNewNode)
                Next
                PassNode.AppendChild(StageNode)
            Next stage
            ROSAresult.AppendChild(PassNode)
        Next pass

        ' Only now does the assembled tree join Results; an error anywhere above skips this line.
        Results.AppendChild(ROSAresult)

        Exit Sub
ErrHandler:
        ' The error is logged and the method returns normally, so the caller's only sign of
        ' failure is a Results document without ROSAresult.
        RosaMain.EH.LogError(Err, "cReport:GenResults")
    End Sub

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Formats floating values with the given pattern; the default gives two decimals, e.g. 3.14159
    ''' becomes 3.14 and 1234567.8 becomes 1234567.80, since the leading # signs never cut digits.
    ''' Short, Integer and Byte come back as plain digits. Everything else, including Long, Decimal,
    ''' strings and Nothing, becomes 'NaN'. Format follows the current culture, so the decimal
    ''' separator can differ between machines.
    ''' </summary>
    Private Function FormatThis(ByRef iValue As Object, Optional ByRef strFormatString As String = "#####0.00") As String
        Select Case VarType(iValue)
            Case VariantType.Single, VariantType.Double
                FormatThis = Format(iValue, strFormatString)

            Case VariantType.Short, VariantType.Integer, VariantType.Byte
                FormatThis = iValue

            Case Else
                FormatThis = "NaN"
        End Select

    End Function

    ''' <summary>
    ''' Looks up the named stream for xPass and, if one is found, appends a Stream element to xn.
    ''' The element carries the number, flow, pressure, TDS, pH, CO2, every solute and a derived
    ''' Boron value. A stream that is not found adds nothing. Because the new element is appended
    ''' only at the end, an error leaves xn unchanged.
    ''' </summary>
    Private Sub AddStream(ByRef oProject As cROSAProject, ByRef iCase As Short, ByRef xPass As cSystemPass, _
                          ByRef strStream As String, ByRef Results As XmlDocument, ByRef xn As XmlElement, ByVal nID As Short)

        On Error GoTo ErrHandler
        Dim xWater As cWater
        Dim xSolute As cSolute
        Dim sng As Double
        Dim myNewNode As XmlElement

        With oProject.Item(iCase)

            ' FindStream gets the case's RO system so that system-level divergences, convergences
            ' and permeate can be reached from the pass.
            xWater = FindStream(.RO_System, xPass, strStream)
        End With
        If Not xWater Is Nothing Then
            ' Pass 2 stream names get an A suffix except R and B, e.g. '5' becomes '5A'. Callers
            ' pass string literals, so the changed name stays local despite ByRef.
            If xPass.PassNum = 2 And strStream <> "R" And strStream <> "B" Then
                strStream = String.Concat(strStream, "A")
            End If

            ' Element names come out as Stream2, Stream5A, StreamB and so on, one element per
            ' stream found.
            myNewNode = Results.CreateElement("Stream" & strStream)
            myNewNode.SetAttribute("StreamNumber", strStream)
            myNewNode.SetAttribute("Flow", FormatThis(xWater.Flow.Value))
            myNewNode.SetAttribute("Pressure", FormatThis(xWater.Pressure.Value))
            myNewNode.SetAttribute("TDS", FormatThis(xWater.TDS.Value))
            If oProject(iCase).EnterIons Then
                myNewNode.SetAttribute("pH", FormatThis(xWater.pH))
                myNewNode.SetAttribute("CO2", FormatThis(xWater.Equi_CO2 * 44))
            Else
                myNewNode.SetAttribute("pH", "N/A")
                myNewNode.SetAttribute("CO2", "N/A")
            End If
            sng = 0
            For Each xSolute In xWater.Impurities
                myNewNode.SetAttribute(xSolute.Component.Short_Name, _
                                       FormatThis(xSolute.Concentration.Value))

                If xSolute.Component.Short_Name = "H3BO3" Then
                    sng = sng + xSolute.Concentration.Value / 61.83


                End If

                If xSolute.Component.Short_Name = "H2BO3" Then
                    sng = sng + xSolute.Concentration.Value / 60.83

                End If
                If xSolute.Component.Short_Name = "H2CO3" Then
                    myNewNode.SetAttribute("CO2", FormatThis(xSolute.Concentration.Value * 44 / 62))
                End If
            Next xSolute
            myNewNode.SetAttribute("Boron", FormatThis(sng * 10.81))
            xn.AppendChild(myNewNode)
        End If

        Exit Sub
ErrHandler:
        RosaMain.EH.LogError(Err, "cReport:AddStream")
    End Sub

    ''' <summary>
    ''' Maps a stream name to a cWater of the given pass or system, following the system's flowsheet
    ''' links where needed. It returns Nothing for an unknown name, for B and 8 on any pass but the
    ''' last, for 4 when the last stage's concentrate has no divergence, and after a logged error.
    ''' </summary>
    Private Function FindStream(ByRef objSystem As cROSASys, ByRef xPass As cSystemPass, ByRef strStream As String) As cWater
        On Error GoTo ErrHandler
        Dim iIndex As Short
        Dim nDivIndex As Short
        Dim nConverIndex As Short
        Dim iToDest As Short
        ' stream 2:	permeate output from the system
        ' stream 3:	stage 1 feed
        ' stream 4:	recycle feed for stage 1 
        ' stream 5A:	final stage output
        ' stream 5:	final stage output
        ' stream 6:	source for recycle 
        ' stream 6A:	source for recycle 
        ' stream B:	stream bypassing the pass to be blended into the permeate
        ' stream R:	recycle
        ' stream 8: final pass output

        Select Case strStream
            Case "2"
                FindStream = xPass.feed_stream
            Case "3"
                FindStream = xPass.Stages.Item(1).feed_stream
            Case "4"
                'RECYCLE TO STAGE 1
                'GET DESTINATION OF FINISHED STAGE (CONCENTRATE OUTPUT)
                iIndex = xPass.Stages.Item(xPass.Stages.Count).Concentrate_Destination_Idx
                ' An index of 0 or less means the last stage's concentrate goes to no divergence,
                ' so there is no recycle stream and Nothing is returned.
                If iIndex > 0 Then
                    'GET RECYCLE STREAM FOR PASS (THE NONTARGET STREAM)
                    If xPass.Divergences.Item(iIndex).Out1_Destination_type = CONVERGENCE_FEED1 Or _
                               xPass.Divergences.Item(iIndex).Out1_Destination_type = CONVERGENCE_FEED2 Then
                        ' The divergence output that feeds a convergence port is taken as the
                        ' recycle; otherwise Out2 is taken.
                        FindStream = xPass.Divergences.Item(iIndex).Out1_Stream
                    Else
                        FindStream = xPass.Divergences.Item(iIndex).Out2_Stream
                    End If
                End If
            Case "5"
                FindStream = xPass.Stages.Item(xPass.Stages.Count).Concentrate_Stream
            Case "6"
                ' Stream 6 starts at the system divergence that the pass concentrate targets;
                ' Select Case True takes the first output whose destination is the system
                ' concentrate outlet. If neither output goes there directly, Out1 is followed to
                ' its convergence: Out1 is chosen when that convergence feeds the concentrate
                ' outlet, Out2 otherwise.
                iIndex = xPass.Concentrate_Target_Idx
                iToDest = SYSTEM_CONCENTRATE_OUTPUT
                Select Case True
                    Case iToDest = objSystem.Divergences.Item(iIndex).Out1_Destination_type
                        FindStream = objSystem.Divergences.Item(iIndex).Out1_Stream
                    Case iToDest = objSystem.Divergences.Item(iIndex).Out2_Destination_type
                        FindStream = objSystem.Divergences.Item(iIndex).Out2_Stream
                    Case Else
                        nDivIndex = objSystem.Divergences.Item(iIndex).Out1_Destination_Idx
                        If objSystem.Convergences.Item(nDivIndex).Out_Destination_type = SYSTEM_CONCENTRATE_OUTPUT Then
                            FindStream = objSystem.Divergences.Item(iIndex).Out1_Stream
                        Else
                            FindStream = objSystem.Divergences.Item(iIndex).Out2_Stream
                        End If
                End Select
            Case "B"
                If xPass.PassNum <> objSystem.Passes.Count Then
                    Exit Function
                End If
                ' Stream B is the other feed of the convergence that the pass permeate targets: if
                ' feed 1 comes from the pass permeate, feed 2 is returned, otherwise feed 1.
                iIndex = xPass.Permeate_Target_Idx
                If objSystem.Convergences.Item(iIndex).Feed1_source_type = PASS_PERMEATE_OUTPUT Then
                    FindStream = objSystem.Convergences.Item(iIndex).Feed2_Stream
                Else
                    FindStream = objSystem.Convergences.Item(iIndex).Feed1_Stream
                End If
                ' The returned stream's TDS is set to 0 before it is reported, so stream B always
                ' shows TDS 0.00.
                FindStream.TDS.Value = 0
            Case "R"
                ' Stream R mirrors stream 6 at the same divergence. It returns the output that
                ' does not lead to the system concentrate outlet, following Out1 to its
                ' convergence when neither output goes there directly.
                iIndex = xPass.Concentrate_Target_Idx
                iToDest = SYSTEM_CONCENTRATE_OUTPUT
                Select Case True
                    Case iToDest = objSystem.Divergences.Item(iIndex).Out1_Destination_type
                        If objSystem.Divergences.Count > 0 Then _
                          FindStream = objSystem.Divergences.Item(iIndex).Out2_Stream
                    Case iToDest = objSystem.Divergences.Item(iIndex).Out2_Destination_type
                        If objSystem.Divergences.Count > 0 Then _
                          FindStream = objSystem.Divergences.Item(iIndex).Out1_Stream
                    Case Else
                        nConverIndex = objSystem.Divergences.Item(iIndex).Out1_Destination_Idx
                        If objSystem.Convergences.Item(nConverIndex).Out_Destination_type = SYSTEM_CONCENTRATE_OUTPUT Then
                            If objSystem.Divergences.Count > 0 Then _
                              FindStream = objSystem.Divergences.Item(iIndex).Out2_Stream
                        Else
                            If objSystem.Divergences.Count > 0 Then _
                              FindStream = objSystem.Divergences.Item(iIndex).Out1_Stream
                        End If
                End Select
            Case "8"
                If xPass.PassNum <> objSystem.Passes.Count Then
                    Exit Function
                End If
                ' Stream 8 is the whole system's permeate and is returned only for the last pass.
                FindStream = objSystem.permeate_stream

            Case Else
                ' stream not present.
                Exit Function
        End Select

        Exit Function
ErrHandler:
        ' After logging, the function returns whatever was assigned before the error, Nothing if
        ' nothing was, and AddStream then adds no row.
        RosaMain.EH.LogError(Err, "cReport:FindStream")
    End Function

    ''' <summary>
    ''' Writes the same attributes as AddStream, without number, flow and pressure, onto a node that
    ''' the caller has already created and appends afterwards. Attributes are set in place, so after
    ''' an error the node keeps those written so far.
    ''' </summary>
    Public Sub AddImpurityToStage(ByRef objCase As cROSAProjItem, ByRef objElement As XmlElement, _
                                ByRef objStream As cWater)

        On Error GoTo ErrHandler
        Dim sng As Double
        Dim xImpure As cSolute


        objElement.SetAttribute("TDS", FormatThis(objStream.TDS.Value))
        If objCase.EnterIons Then
            objElement.SetAttribute("pH", FormatThis(objStream.pH))
            objElement.SetAttribute("CO2", FormatThis(objStream.Equi_CO2 * 44))
        Else
            objElement.SetAttribute("pH", "N/A")
            objElement.SetAttribute("CO2", "N/A")
        End If
        sng = 0
        For Each xImpure In objStream.Impurities
            objElement.SetAttribute(xImpure.Component.Short_Name, _
                                    FormatThis(xImpure.Concentration.Value))
            ' Boron follows the same sum as in GenResults, e.g. 6.083 of H2BO3 gives 6.083 / 60.83
            ' × 10.81 = 1.08.
            If xImpure.Component.Short_Name = "H3BO3" Then
                sng = sng + xImpure.Concentration.Value / 61.83
            End If
            If xImpure.Component.Short_Name = "H2BO3" Then
                sng = sng + xImpure.Concentration.Value / 60.83
            End If
            If xImpure.Component.Short_Name = "H2CO3" Then
                objElement.SetAttribute("CO2", FormatThis(xImpure.Concentration.Value * 44 / 62))
            End If
        Next xImpure
        objElement.SetAttribute("Boron", FormatThis(sng * 10.81))

        Exit Sub
ErrHandler:
        RosaMain.EH.LogError(Err, "cReport:AddImpurityToStage")
    End Sub
    ''' <summary>
    ''' Only round brackets are removed, e.g. 'Ca(OH)2' becomes 'CaOH2'; other characters pass
    ''' through unchanged. Names that differ only in brackets map to the same attribute, and the
    ''' later one overwrites the earlier.
    ''' </summary>
    Private Function AttrCleanName(ByRef strName As String) As String

        '=================================================================================================
        'PROCEDURE:     AttrCleanName
        'PARAMETERS:    strName     - Component.Short_Name or .Name
        'PURPOSE:       Eliminates parens from the component name to use as an XML Attribute  name
        '=================================================================================================
        AttrCleanName = Replace(Replace(strName, "(", ""), ")", "")

    End Function


    ''' <summary>
    ''' Divides total power by product flow and scales by the flow unit to give energy per volume.
    ''' For example, 10 kW over 100 gpm gives 0.1 / 0.06 = 1.67 kWh/kgal, and 10 kW over 144,000 gpd
    ''' gives the same 1.67. Unit indexes other than 1 to 4 leave both outputs untouched, and a zero
    ''' flow gives a non-finite value rather than an error.
    ''' </summary>
    Public Sub CalcSpecificEnergy(ByRef TotalPower As Double, _
                                    ByRef ProductFlow As cQty, _
                                    ByRef SEvalue As Double, _
                                    ByRef SEunits As String)
        'calculates Specific Energy in Against Output flow units.
        Select Case ProductFlow.Unit_Index

            Case 1      'GPM
                SEvalue = (TotalPower / ProductFlow.Value) / 0.06    '(kW/(1000gal/min)(60min/hr) = kWh/kgal
                SEunits = "kWh/kgal"

            Case 2      'GPD
                SEvalue = (TotalPower / ProductFlow.Value) * (1000 * 24)    '(kW/(gal/day))(1000gal/kgal)(24hr/day) = kWh/kgal
                SEunits = "kWh/kgal"

            Case 3      'M3/h
                SEvalue = TotalPower / ProductFlow.Value     'kW/m3/hr = (kWh/hr)/(m3/hr) = kWh/m3
                SEunits = "kWh/m³"

            Case 4      'M3/day
                ' For example, 10 kW over 120 m3/day gives 10 / 120 × 24 = 2.00 kWh/m³, the same
                ' as 10 kW over 5 m3/h in the hourly case.
                SEvalue = (TotalPower / ProductFlow.Value) * 24  '(kW/m3/day)(24) = kWh/m3
                SEunits = "kWh/m³"
        End Select

    End Sub


    ''' <summary>
    ''' Lists one language for each ROSAoverview stylesheet found in the startup folder, probing
    ''' fixed codes in the fixed order below: English first, then the rest by English name. Each
    ''' entry reads 'code - name'. Only overview stylesheets are checked, not the detailed ones that
    ''' CreateReport uses by default.
    ''' </summary>
    Public ReadOnly Property SupportedLanguages() As String()

        Get
            Dim fs As Object
            ' The file checks go through the late-bound Scripting.FileSystemObject, so that COM
            ' component must be registered on the machine.
            fs = CreateObject("Scripting.FileSystemObject")    'Instantiate File System Object
            ' The buffer has room for 101 names, far more than the languages probed, so the
            ' counter can never run past its end.
            Dim langs(100) As String    'number greater than actual number of files
            Dim langCount As Short

            ' The counter starts at -1 so that the first hit lands in slot 0; if no file is found
            ' it stays -1.
            langCount = -1      'init counter of supported languages
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewEN.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "EN - English"
            End If

            If fs.fileexists(Application.StartupPath & "\ROSAoverviewAR.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "AR - Arabic"
            End If
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewZH.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "ZH - Chinese"
            End If

            If fs.fileexists(Application.StartupPath & "\ROSAoverviewCS.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "CS - Czech"
            End If

            If fs.fileexists(Application.StartupPath & "\ROSAoverviewDA.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "DA - Danish"
            End If
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewNL.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "NL - Dutch"
            End If
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewFI.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "FI - Finnish"
            End If
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewFR.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "FR - French"
            End If
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewDE.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "DE - German"
            End If
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewHE.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "HE - Hebrew"
            End If
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewHU.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "HU - Hungarian"
            End If
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewGA.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "GA - Irish"
            End If
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewIT.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "IT - Italian"
            End If
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewJA.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "JA - Japanese"
            End If
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewTLH.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "TLH - Klingon"
            End If
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewKO.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "KO - Korean"
            End If
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewLA.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "LA - Latin"
            End If

            If fs.fileexists(Application.StartupPath & "\ROSAoverviewNO.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "NO - Norwegian"
            End If
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewPL.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "PL - Polish"
            End If

            If fs.fileexists(Application.StartupPath & "\ROSAoverviewPT.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "PT - Portuguese"
            End If

            If fs.fileexists(Application.StartupPath & "\ROSAoverviewRU.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "RU - Russian"
            End If
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewES.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "ES - Spanish"
            End If
            If fs.fileexists(Application.StartupPath & "\ROSAoverviewSV.xslt") Then
                langCount = langCount + 1
                langs(langCount) = "SV - Swedish"
            End If
            ' ReDim Preserve keeps the first langCount + 1 names and drops the unused slots, e.g.
            ' three files found gives an array of length 3, and none found gives an empty array.
            ReDim Preserve langs(langCount)
            SupportedLanguages = langs


        End Get

    End Property

End Class
