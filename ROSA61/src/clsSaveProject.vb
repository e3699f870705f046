' Serializes a project and its cases into one XML document and hands the finished document to
' ZipFile.SaveProject along with the target file name. SaveProject writes the declaration, a
' comment and the dataroot element. AddProjectNode then adds the single project element. For each
' case number, AddCaseNode appends a case element, calls AddCaseFeedNode for each feed water
' (which calls AddCaseFeedConcNode for its solutes), and then calls AddPassNode, which calls
' AddStageNodes for each pass. The methods share no fields. Each one finds its parent again with
' an absolute, position-based XPath query, so a parent must be appended before its children look
' it up by index.
Imports System.Xml

''' <summary>
''' Holds no fields: each SaveProject call builds a new XmlDocument, so one instance can be reused
''' for several saves.
''' </summary>
Public Class clsSaveProject

    '   THIS CLASS IS CREATED TO SAVE PROJECT ITEM PROPERTIES TO A XML-FILE
    '   THE CONTENTS OF THIS FILE CAN BE USED BY CREATING
    '   AN XML READER.
    Public Function SaveProject(ByVal oProject As cROSAProject, ByVal strFileName As String) As Boolean
        ' Short loop counter, so a case count above 32767 would overflow; that error is trapped
        ' below and the save returns False.
        Dim iOption As Short
        Dim xNode As XmlNode
        Dim oCase As cROSAProjItem
        Dim oZip As ZipFile
        Dim xDoc As New XmlDocument
        ' Errors raised directly in this method jump to L0 and return False. The helpers trap
        ' their own errors and return normally, so a failed helper leaves its part of the document
        ' short while this method still returns True.
        On Error GoTo L0
        xNode = xDoc.CreateXmlDeclaration("1.0", "UTF-8", "")
        xDoc.AppendChild(xNode)

        xNode = xDoc.CreateComment("Created by ROSA 6.1 " & CStr(Now))
        xDoc.AppendChild(xNode)

        ' dataroot becomes the document element here, and AddProjectNode reads it through
        ' DocumentElement, so this append must come before that call.
        xNode = xDoc.CreateElement("dataroot")
        xDoc.AppendChild(xNode)

        'Insert project node first
        AddProjectNode(xDoc, oProject)

        '   Insert project cases
        For iOption = 1 To oProject.GetMaxCaseNum
            ' Cases are fetched by the string keys "1" through GetMaxCaseNum. When GetMaxCaseNum
            ' is 0 the loop body never runs and only the project element is written.
            oCase = oProject.Item(CStr(iOption))
            AddCaseNode(xDoc, oCase)
        Next iOption

        oZip = New ZipFile
        ' Nothing is written to strFileName until this call, after the whole document has been
        ' built in memory.
        oZip.SaveProject(xDoc, strFileName)
        Return True
        Exit Function
L0:
        ' The tag passed here identifies this method in the log.
        EH.LogError(Err(), "clsSaveProject:SaveProject")
        Return False
    End Function

    ''' <summary>
    ''' Appends the one tblROSAProject element under dataroot and fills it with project-wide fields
    ''' as text children. AddCaseNode later finds this element by the path /dataroot/tblROSAProject,
    ''' so this method must run before any case is added.
    ''' </summary>
    Private Sub AddProjectNode(ByVal xDoc As XmlDocument, ByVal oProject As cROSAProject)
        ' On error the remaining project fields are skipped and nothing reports the failure to
        ' SaveProject.
        On Error GoTo L0
        Dim xNode As XmlNode, xParent As XmlNode
        '   Get the XmlDocument element
        Dim xRoot As XmlElement = xDoc.DocumentElement
        '   Create top project node
        xNode = xDoc.CreateNode(XmlNodeType.Element, "tblROSAProject", "")
        ' If the root were missing, this line would raise; the fields below depend on this element
        ' existing.
        xRoot.AppendChild(xNode)
        '   Select newly created node as parent and add others as children
        xParent = xRoot.SelectSingleNode("/dataroot/tblROSAProject")
        '   Add Project Name
        xNode = xDoc.CreateNode(XmlNodeType.Element, "Project_Name", "")
        xNode.InnerText = oProject.Proj_Name
        xParent.AppendChild(xNode)
        '   Add Project Info
        xNode = xDoc.CreateNode(XmlNodeType.Element, "Project_Info", "")
        xNode.InnerText = oProject.Proj_Info
        xParent.AppendChild(xNode)
        '   Add Project Description
        xNode = xDoc.CreateNode(XmlNodeType.Element, "Description", "")
        xNode.InnerText = oProject.Description
        xParent.AppendChild(xNode)
        '   Add Project Analyzer
        xNode = xDoc.CreateNode(XmlNodeType.Element, "Analyzer", "")
        ' The analyzer object must be set, or this line raises and the remaining fields, including
        ' CompanyInfo, are not written.
        xNode.InnerText = oProject.Analyzer.PersonName
        xParent.AppendChild(xNode)
        '   Add Project Display Hint
        xNode = xDoc.CreateNode(XmlNodeType.Element, "Display_hint", "")
        ' CStr formats numbers and dates with the current culture, so values such as 1.5 can be
        ' written as "1,5" on machines that use a comma separator; this applies to every CStr
        ' value in the file.
        xNode.InnerText = CStr(oProject.Display_hint)
        xParent.AppendChild(xNode)
        '   Add LanguageID
        xNode = xDoc.CreateNode(XmlNodeType.Element, "Language_Idx", "")
        xNode.InnerText = CStr(oProject.Language.ID)
        xParent.AppendChild(xNode)
        '   Add Flow units
        xNode = xDoc.CreateNode(XmlNodeType.Element, "Flow_Unit_Idx", "")
        xNode.InnerText = CStr(oProject.Flow_Unit_Idx)
        xParent.AppendChild(xNode)
        '   Add Pressure unit
        xNode = xDoc.CreateNode(XmlNodeType.Element, "Press_Unit_Idx", "")
        xNode.InnerText = CStr(oProject.Press_Unit_Idx)
        xParent.AppendChild(xNode)
        '   Add Temparature unit
        xNode = xDoc.CreateNode(XmlNodeType.Element, "Temp_Unit_Idx", "")
        ' The temperature unit comes from the shared cState rather than from oProject.
        xNode.InnerText = CStr(cState.nTemperatureUnitIndex)
        xParent.AppendChild(xNode)
        '   Add number of cases
        xNode = xDoc.CreateNode(XmlNodeType.Element, "Num_Cases", "")
        ' Written from the same GetMaxCaseNum that bounds the loop in SaveProject, so it equals
        ' the number of case elements when every case is added successfully.
        xNode.InnerText = CStr(oProject.GetMaxCaseNum())
        xParent.AppendChild(xNode)
        '   Add CompanyInfo
        xNode = xDoc.CreateNode(XmlNodeType.Element, "CompanyInfo", "")
        xNode.InnerText = oProject.Analyzer.Company
        xParent.AppendChild(xNode)
        Exit Sub
L0:
        EH.LogError(Err(), "clsSaveProject:AddProjectNode")
    End Sub

    ''' <summary>
    ''' Appends one tblROSACases element under the project element, then finds it again as
    ''' tblROSACases[ItemNum]. XPath positions start at 1 and count sibling case elements in
    ''' document order, so the case with ItemNum n must be the n-th case appended, as when
    ''' SaveProject adds cases 1, 2, 3 in order.
    ''' </summary>
    Private Sub AddCaseNode(ByVal xDoc As XmlDocument, ByVal objCase As cROSAProjItem)
        On Error GoTo L0
        Dim xNode As XmlNode
        Dim xParent As XmlNode
        Dim nIndex As Short
        Dim oFeed As cWater
        '   Select root node as parent
        xParent = xDoc.SelectSingleNode("/dataroot/tblROSAProject")
        '   Create top case nodes
        xNode = xDoc.CreateNode(XmlNodeType.Element, "tblROSACases", "")
        ' If the project element was not created, xParent is Nothing here; the error is logged and
        ' this case is skipped.
        xParent.AppendChild(xNode)

        With xDoc
            '   Selected newly created node as parent and add others children
            xParent = .SelectSingleNode("/dataroot/tblROSAProject/tblROSACases" & "[" & objCase.ItemNum & "]")
            '   Add Case Number
            xNode = .CreateNode(XmlNodeType.Element, "Case_Num", "")
            xNode.InnerText = CStr(objCase.ItemNum)
            xParent.AppendChild(xNode)
            '   Add Case Notes
            xNode = .CreateNode(XmlNodeType.Element, "Case_Notes", "")
            xNode.InnerText = objCase.Note
            xParent.AppendChild(xNode)
            '   Add System Name
            xNode = .CreateNode(XmlNodeType.Element, "Sys_Name", "")
            xNode.InnerText = objCase.RO_System.SName
            xParent.AppendChild(xNode)
            '   Add System Recovery
            xNode = .CreateNode(XmlNodeType.Element, "Recovery", "")
            xNode.InnerText = CStr(objCase.RO_System.Recovery)
            xParent.AppendChild(xNode)
            '   Add Raw feed flow
            xNode = .CreateNode(XmlNodeType.Element, "Feed_Flow", "")
            xNode.InnerText = CStr(objCase.WaterFed.Flow.Value)
            xParent.AppendChild(xNode)
            '   Add Raw Feed Temp
            xNode = .CreateNode(XmlNodeType.Element, "Temperature", "")
            ' Every case gets the same value, read from the shared cState temperature rather than
            ' from the case.
            xNode.InnerText = CStr(cState.dTemperature)
            xParent.AppendChild(xNode)
            '   Add pH
            xNode = .CreateNode(XmlNodeType.Element, "pH", "")
            ' The pH comes from the adjusted feed, not from the raw WaterFed used for flow and
            ' TDS.
            xNode.InnerText = CStr(objCase.Fed_Adjusted.pH)
            xParent.AppendChild(xNode)

            '   Add dosing chemical
            xNode = .CreateNode(XmlNodeType.Element, "Dosing_Chem_Idx", "")
            xNode.InnerText = CStr(objCase.Dosing_Chem.ID)
            xParent.AppendChild(xNode)
            '   Add Acid Added mg/l as 100% H2SO4
            xNode = .CreateNode(XmlNodeType.Element, "Dosing_Chem_Added", "")
            xNode.InnerText = CStr(objCase.AcidAdded.Value)
            xParent.AppendChild(xNode)
            '   Reserve Chem_Idx1 for add field: Balance_Chem
            xNode = .CreateNode(XmlNodeType.Element, "Balance_Chem_Idx", "")
            xNode.InnerText = CStr(objCase.Balance_Chem.ID)
            xParent.AppendChild(xNode)

            '   Add EnterIonsOption
            xNode = .CreateNode(XmlNodeType.Element, "EnterIons", "")
            ' CInt converts the option to a number before it is turned into text.
            xNode.InnerText = CStr(CInt(objCase.EnterIons))
            xParent.AppendChild(xNode)
            '   Add Result file name
            xNode = .CreateNode(XmlNodeType.Element, "Rsults_File", "")
            xNode.InnerText = objCase.ResultFileName
            xParent.AppendChild(xNode)
            '   Add ScalingRecovery
            xNode = .CreateNode(XmlNodeType.Element, "Scaling_Recovry", "")
            xNode.InnerText = CStr(objCase.ScalingRecovery)
            xParent.AppendChild(xNode)
            '   Add ScalingType
            xNode = .CreateNode(XmlNodeType.Element, "Scaling_Type", "")
            xNode.InnerText = CStr(objCase.ScalingType)
            xParent.AppendChild(xNode)
            '   Add ScalingAcidWater
            xNode = .CreateNode(XmlNodeType.Element, "Scaling_Feed_Acid", "")
            xNode.InnerText = CStr(objCase.ScalingAcidWater)
            xParent.AppendChild(xNode)
            '   Add ScalingMembrane
            xNode = .CreateNode(XmlNodeType.Element, "Scaling_Membrane", "")
            xNode.InnerText = CStr(objCase.ScalingMembrane)
            xParent.AppendChild(xNode)
            '   Add tds
            xNode = .CreateNode(XmlNodeType.Element, "TDS", "")
            xNode.InnerText = CStr(objCase.WaterFed.TDS.Value)
            xParent.AppendChild(xNode)
            '   Add tds unit
            xNode = .CreateNode(XmlNodeType.Element, "Conc_Unit_Index", "")
            xNode.InnerText = CStr(objCase.WaterFed.TDS.Unit_Index)
            xParent.AppendChild(xNode)
            '   Add  smallcommercial
            xNode = .CreateNode(XmlNodeType.Element, "SmallCommercial", "")
            xNode.InnerText = CStr(objCase.SmallCommercial)
            xParent.AppendChild(xNode)
            '   Add enablePWTdp
            xNode = .CreateNode(XmlNodeType.Element, "EnablePWTdP", "")
            xNode.InnerText = CStr(objCase.RO_System.EnablePWTdP)
            xParent.AppendChild(xNode)
            '   Add Design Date
            xNode = .CreateNode(XmlNodeType.Element, "Design_Date", "")
            ' The date is converted with CStr, so its written form follows the current culture's
            ' date format.
            xNode.InnerText = CStr(objCase.DateLastUpdated)
            xParent.AppendChild(xNode)

            '   Add bPermeateBlend
            xNode = .CreateNode(XmlNodeType.Element, "BlendPermeate", "")
            xNode.InnerText = CStr(objCase.RO_System.bBlendPermeate)
            xParent.AppendChild(xNode)
            '   Add dblPermeateBlendFlow
            xNode = .CreateNode(XmlNodeType.Element, "BlendPermeateFlow", "")
            xNode.InnerText = CStr(objCase.RO_System.BlendPermeateFlow.Value)
            xParent.AppendChild(xNode)
            '   Add Case Feeds
            nIndex = 1
            ' With no feeds, the case element gets no tblROSACaseFeed children.
            For Each oFeed In objCase.WaterFeeds
                AddCaseFeedNode(xDoc, oFeed, objCase.ItemNum, nIndex)
                nIndex = nIndex + 1
            Next oFeed
        End With

        '   Add Case Passes
        AddPassNode(xDoc, objCase, objCase.ItemNum)

        ' Reached after AddPassNode, so each case element holds its scalar fields first, then its
        ' feed elements, then its pass elements.
        Exit Sub
L0:
        EH.LogError(Err(), "clsSaveProject:AddCaseNode")
    End Sub

    ''' <summary>
    ''' Appends one tblROSACaseFeed under case [nCase] and finds it again as
    ''' tblROSACaseFeed[nFeedNo]. nFeedNo must be one more than the number of feed elements already
    ''' in that case, which the counter in AddCaseNode provides.
    ''' </summary>
    Private Sub AddCaseFeedNode(ByVal xDoc As XmlDocument, ByVal objfeed As cWater, ByVal nCase As Integer, ByVal nFeedNo As Short)
        On Error GoTo L0
        Dim xNode As XmlNode
        Dim xParent As XmlNode

        '   Select newly created node as parent and add other as children
        xParent = xDoc.SelectSingleNode("/dataroot/tblROSAProject/tblROSACases" & "[" & nCase & "]")
        '    Add CaseFeed node
        xNode = xDoc.CreateNode(XmlNodeType.Element, "tblROSACaseFeed", "")
        ' Appended at the end of the case element, after its scalar fields.
        xParent.AppendChild(xNode)
        '   Selected newly created node as parent and add others children
        xParent = xDoc.SelectSingleNode("/dataroot/tblROSAProject/tblROSACases" & "[" & nCase & "]" & "/tblROSACaseFeed" & "[" & nFeedNo & "]")
        '   Add Water ID
        xNode = xDoc.CreateNode(XmlNodeType.Element, "Water_ID", "")
        ' The feed's own number is stored as Water_ID; it is separate from the positional nFeedNo
        ' used to locate the element.
        xNode.InnerText = CStr(objfeed.FeedNum)
        xParent.AppendChild(xNode)
        '   Add feeding fraction
        xNode = xDoc.CreateNode(XmlNodeType.Element, "Fraction", "")
        xNode.InnerText = CStr(objfeed.Feeding_Fraction)
        xParent.AppendChild(xNode)
        '   Add pH
        xNode = xDoc.CreateNode(XmlNodeType.Element, "PH", "")
        xNode.InnerText = CStr(objfeed.pH())
        xParent.AppendChild(xNode)
        '   Add Temperature
        xNode = xDoc.CreateNode(XmlNodeType.Element, "Temp", "")
        xNode.InnerText = CStr(objfeed.Temperature.Value)
        xParent.AppendChild(xNode)
        '   Add Water Type
        xNode = xDoc.CreateNode(XmlNodeType.Element, "Water_Type_ID", "")
        xNode.InnerText = CStr(objfeed.WaterType_ID)
        xParent.AppendChild(xNode)

        '   Add Case Feed Conc
        AddCaseFeedConcNode(xDoc, objfeed, nCase, nFeedNo)
        ' By this point the solute rows have been appended after the feed's scalar fields.
        Exit Sub
L0:
        EH.LogError(Err(), "clsSaveProject:AddCaseFeedNode")
    End Sub

    ''' <summary>
    ''' Adds one tblROSACaseFeedConc element per impurity under the feed at position nFeedNo of case
    ''' nCase. Each element holds a Solute_ID and a Concentration.
    ''' </summary>
    Public Function AddCaseFeedConcNode(ByVal xDoc As XmlDocument, ByVal objFeed As cWater, ByVal nCase As Integer, ByVal nFeedNo As Short)
        On Error GoTo L0
        Dim xCFeed As XmlNode
        Dim xElement As XmlElement
        Dim xSubElement As XmlElement
        Dim xImpurity As cSolute
        '   Select newly created node as parent and add other as children
        xCFeed = xDoc.SelectSingleNode("/dataroot/tblROSAProject/tblROSACases" & "[" & nCase & "]" & "/tblROSACaseFeed" & "[" & nFeedNo & "]")
        ' A feed with no impurities keeps only its scalar children.
        For Each xImpurity In objFeed.Impurities
            xElement = xDoc.CreateElement("tblROSACaseFeedConc")
            xSubElement = xDoc.CreateElement("Solute_ID")
            ' InnerXml parses the string as XML content instead of escaping it the way InnerText
            ' does.
            xSubElement.InnerXml = CStr(xImpurity.Component.ID)
            xElement.AppendChild(xSubElement)
            xSubElement = xDoc.CreateElement("Concentration")
            xSubElement.InnerXml = CStr(xImpurity.Concentration.Value)
            xElement.AppendChild(xSubElement)
            ' Each solute element is fully built in memory before it is attached to the feed
            ' element.
            xCFeed.AppendChild(xElement)
        Next xImpurity

        Exit Function
L0:
        EH.LogError(Err(), "clsSaveProject:AddCaseFeedConcNode")
    End Function

    ''' <summary>
    ''' Builds one tblROSASysPasses element per pass in memory, appends it to case [nCase], and then
    ''' writes that pass's stages.
    ''' </summary>
    Public Function AddPassNode(ByVal xDoc As XmlDocument, _
                                ByVal objCase As cROSAProjItem, _
                                ByVal nCase As Integer)
        On Error GoTo L0
        Dim xPass As XmlNode, xNode As XmlNode
        Dim xElement As XmlElement
        Dim oPass As cSystemPass

        '   Select newly created node as parent and add other as children
        xPass = xDoc.SelectSingleNode("/dataroot/tblROSAProject/tblROSACases" & "[" & nCase & "]")

        ' Passes are written in the collection's enumeration order; with no passes, the case gets
        ' no pass elements.
        For Each oPass In objCase.RO_System.Passes
            xElement = xDoc.CreateElement("tblROSASysPasses")
            '   Add Pass Number
            xNode = xDoc.CreateElement("Pass_Num")
            xNode.InnerText = CStr(oPass.PassNum)
            xElement.AppendChild(xNode)
            '   Add Pass ID
            xNode = xDoc.CreateElement("Pass_ID")
            xNode.InnerText = CStr(oPass.ID)
            xElement.AppendChild(xNode)
            '   Add Pass Name
            xNode = xDoc.CreateElement("Pass_Name")
            xNode.InnerText = CStr(oPass.Pass_Name)
            xElement.AppendChild(xNode)
            '   Add feed pressure
            xNode = xDoc.CreateElement("Feed_Pressure")
            ' The feed pressure written is the pump pressure of the pass.
            xNode.InnerText = CStr(oPass.Pump.Pressure.Value)
            xElement.AppendChild(xNode)
            '   Add Exit pressure
            xNode = xDoc.CreateElement("Exit_Pressure")
            xNode.InnerText = CStr(oPass.ExitPressure.Value)
            xElement.AppendChild(xNode)
            '   Add set pressure
            xNode = xDoc.CreateElement("Set_Value")
            xNode.InnerText = CStr(oPass.Pump.Set_Point.Value)
            xElement.AppendChild(xNode)
            '   Add concentrate ratio
            xNode = xDoc.CreateElement("Conc_Ratio")
            xNode.InnerText = CStr(oPass.Conc_Ratio)
            xElement.AppendChild(xNode)
            '   Add permeate flow
            xNode = xDoc.CreateElement("Perm_Flow")
            xNode.InnerText = CStr(oPass.permeate_stream.Flow.Value)
            xElement.AppendChild(xNode)
            '   Add feed flow
            xNode = xDoc.CreateElement("Feed_Flow")
            xNode.InnerText = CStr(oPass.feed_stream.Flow.Value)
            xElement.AppendChild(xNode)
            '   Add water type
            xNode = xDoc.CreateElement("Water_Type")
            xNode.InnerText = CStr(oPass.feed_stream.Water_Type)
            xElement.AppendChild(xNode)
            '   Add fouling factor
            xNode = xDoc.CreateElement("fouling_factor")
            xNode.InnerText = CStr(oPass.fouling_factor)
            xElement.AppendChild(xNode)
            '   Add recirculation option
            xNode = xDoc.CreateElement("RecircOption")
            xNode.InnerText = CStr(oPass.RecircOption)
            xElement.AppendChild(xNode)
            '   Add pass recovery
            xNode = xDoc.CreateElement("Recovery")
            xNode.InnerText = CStr(oPass.Recovery)
            xElement.AppendChild(xNode)
            '   Add side stream of current feed
            xNode = xDoc.CreateElement("SideStream")
            xNode.InnerText = CStr(oPass.SideStream)
            xElement.AppendChild(xNode)
            '   Add stage recycle back from pass
            xNode = xDoc.CreateElement("StageRecirc")
            xNode.InnerText = CStr(oPass.StageRecirc)
            xElement.AppendChild(xNode)
            '   Add Total area
            xNode = xDoc.CreateElement("TotalArea")
            xNode.InnerText = CStr(oPass.TotalArea.Value)
            xElement.AppendChild(xNode)
            '   Add Sidestream pH
            xNode = xDoc.CreateElement("SideFeedpH")
            xNode.InnerText = CStr(oPass.SideFeed.PH)
            xElement.AppendChild(xNode)
            '   Add Sidestream Chemical name
            xNode = xDoc.CreateElement("SideFeedChem")
            ' The side-feed chemical is stored by its name, while the case-level dosing chemical
            ' is stored by ID.
            xNode.InnerText = CStr(oPass.SideFeed.Dosing_Chem.RName)
            xElement.AppendChild(xNode)
            '   Add Sidestream mg/l of solution
            xNode = xDoc.CreateElement("SideFeedAmt")
            xNode.InnerText = CStr(oPass.SideFeed.Dosing_Amt.Value)
            xElement.AppendChild(xNode)
            '   Add Degasification amount
            xNode = xDoc.CreateElement("DegasificationAmt")
            xNode.InnerText = CStr(oPass.SideFeed.DegasData)
            xElement.AppendChild(xNode)
            '   Add Degasification type
            xNode = xDoc.CreateElement("DegasificationType")
            xNode.InnerText = CStr(oPass.SideFeed.DegasOption)
            xElement.AppendChild(xNode)
            ' The pass element must be in the document before AddStageNodes runs, because that
            ' method finds it by XPath rather than receiving it.
            xPass.AppendChild(xElement)

            '   Add Case Pass Stages
            AddStageNodes(xDoc, oPass, nCase)
        Next oPass

        Exit Function
L0:
        EH.LogError(Err(), "clsSaveProject:AddPassNode")
    End Function

    ''' <summary>
    ''' Finds the pass element as tblROSASysPasses[objPass.ID], so a pass's ID must equal its
    ''' position among the case's pass elements. For example, the second pass appended must have ID
    ''' 2. Each stage becomes one tblROSASysStages element under that pass.
    ''' </summary>
    Public Function AddStageNodes(ByVal xDoc As XmlDocument, _
                            ByVal objPass As cSystemPass, _
                            ByVal nCase As Integer)
        On Error GoTo L0
        Dim xPass As XmlNode
        Dim xNode As XmlNode
        Dim xElement As XmlElement
        Dim xStage As cStage
        Dim sProdName As String, sPV_Name As String, sM_Type As String
        Dim lNumEle As Long
        Dim dblFoulingFactor As Double

        '   Select newly created node as parent and add other as children
        xPass = xDoc.SelectSingleNode("/dataroot/tblROSAProject/tblROSACases" & "[" & nCase & "]" & "/tblROSASysPasses" & "[" & objPass.ID & "]")

        ' Stages are written in enumeration order, each appended once it is complete.
        For Each xStage In objPass.Stages
            ' Note: only take element info from first PV
            xElement = xDoc.CreateElement("tblROSASysStages")
            ' Element data comes only from the first pressure vessel and its first element. A
            ' stage without either raises here, and the error handler then skips this and all
            ' later stages of the pass.
            sPV_Name = xStage.PressureVessels.Item(1).PV_Name
            ' The element count is taken from the first vessel alone and written as the count for
            ' every vessel in the stage.
            lNumEle = xStage.PressureVessels.Item(1).Elements.Count
            sProdName = xStage.PressureVessels.Item(1).Elements.Item(1).ProdName
            sM_Type = xStage.PressureVessels.Item(1).Elements.Item(1).Membrane.MType
            dblFoulingFactor = xStage.PressureVessels.Item(1).Elements.Item(1).Membrane.fouling_factor
            '   Add Stage Number
            xNode = xDoc.CreateElement("Stage_Num")
            xNode.InnerText = CStr(xStage.ID)
            xElement.AppendChild(xNode)
            '   Add Stage Name
            xNode = xDoc.CreateElement("SName")
            xNode.InnerText = xStage.Stage_Name
            xElement.AppendChild(xNode)
            '   Add Back-Pressure
            xNode = xDoc.CreateElement("Back_Pressure")
            xNode.InnerText = CStr(xStage.BackPressure.Value)
            xElement.AppendChild(xNode)
            '   Add Pump Pressure
            xNode = xDoc.CreateElement("PumpPressure")
            xNode.InnerText = CStr(xStage.BoosterPump.Pressure.Value)
            xElement.AppendChild(xNode)
            '   Add Pressure Drop in Plumbing
            xNode = xDoc.CreateElement("PDropPlumbing")
            xNode.InnerText = CStr(xStage.PressDropInPlumbing.Value)
            xElement.AppendChild(xNode)
            '   Stage Recirculate From
            xNode = xDoc.CreateElement("RecFrom")
            xNode.InnerText = CStr(xStage.RecircleFrom)
            xElement.AppendChild(xNode)
            '   Stage Recirculate Ratio
            xNode = xDoc.CreateElement("RecRatio")
            xNode.InnerText = CStr(xStage.RecircleRatio)
            xElement.AppendChild(xNode)
            '   Add Recirculate stream
            xNode = xDoc.CreateElement("RecStream")
            xNode.InnerText = CStr(xStage.RecircleStream.Flow.Value)
            xElement.AppendChild(xNode)
            '   Add Number of PV's
            xNode = xDoc.CreateElement("Num_PV")
            xNode.InnerText = CStr(xStage.Num_PVs)
            xElement.AppendChild(xNode)
            '   Add Number of Elements in PV
            xNode = xDoc.CreateElement("Num_Ele_In_PV")
            xNode.InnerText = CStr(lNumEle)
            xElement.AppendChild(xNode)
            ' With special elements enabled, the base product is joined after a "[" so both names
            ' fit in one field; product "A" with base "B" is written as "A[B".
            If cState.bSpecialElements Then
                sProdName = sProdName & "[" & xStage.PressureVessels.Item(1).Elements.Item(1).sBaseProduct
            End If
            xNode = xDoc.CreateElement("Ele_ProdName")
            xNode.InnerText = sProdName
            xElement.AppendChild(xNode)
            '   Add Stage PV Name
            xNode = xDoc.CreateElement("PV_Name")
            xNode.InnerText = sPV_Name
            xElement.AppendChild(xNode)
            '   Add Stage Fouling Factor
            xNode = xDoc.CreateElement("Fouling_Factor")
            xNode.InnerText = CStr(dblFoulingFactor)
            xElement.AppendChild(xNode)
            '   Add Stage Membrane Type
            xNode = xDoc.CreateElement("M_Type")
            xNode.InnerText = sM_Type
            xElement.AppendChild(xNode)
            ' Pump efficiency and option come from the stage's booster pump settings.
            xNode = xDoc.CreateElement("PumpEfficiency")
            xNode.InnerText = CStr(xStage.BoosterPump.Efficiency)
            xElement.AppendChild(xNode)

            xNode = xDoc.CreateElement("BoosterPumpOption")
            xNode.InnerText = xStage.BoosterPumpOption
            xElement.AppendChild(xNode)
            '   Add node to document
            xPass.AppendChild(xElement)
        Next xStage
        Exit Function
L0:
        ' The tag passed here identifies this method in the log.
        EH.LogError(Err(), "clsSaveProject:AddStageNode")
    End Function

End Class
