' Reads a zipped project file into a cROSAProject with its cases, feeds, passes, stages and
' elements. GetProject loads the XML into the shared goProjectFile document and reads the
' project-level names and unit indices. It then calls GetProjCases, which builds one cROSAProjItem
' per non-empty case node, then fills each case through GetFeeds (with GetFeedsConc for ion
' concentrations) and GetPassData (with GetPassStages for each pass). Finally
' AssignStreamUnit2Proj copies the case feed's units onto the nested streams. The private readers
' all query goProjectFile by XPath, so it must be loaded first; they also write global cState
' fields, and errors are logged through EH.LogError rather than raised to the caller.
Option Strict Off
Option Explicit On 
Imports System.Xml
Public Class clsGetProject

    ''' <summary>
    ''' Water type ID of the last non-empty feed read by GetFeeds. GetPassData gives it to pass 1's
    ''' feed stream, so GetFeeds must run before GetPassData for the same case.
    ''' </summary>
    Private nFeedwaterID As Short

    ''' <summary>
    ''' Returns Nothing only when ZipFile.LoadProject fails. After that, any error jumps to the
    ''' handler, which logs and still returns the partly filled Proj, so callers can receive a
    ''' project with missing cases or fields.
    ''' </summary>
    Public Function GetProject(ByVal sFileName As String, ByVal PB As System.Windows.Forms.ProgressBar) As cROSAProject
        On Error GoTo L0

        Dim ZipFile As New ZipFile
        Dim Proj As cROSAProject

        Proj = New cROSAProject
        ' The shared document is replaced before loading, so nodes from a previously opened
        ' project are gone even when this load fails.
        goProjectFile = New XmlDocument()

        If Not (ZipFile.LoadProject(ROSA61.goProjectFile, sFileName)) Then
            Return Nothing
        End If

        SHELLFOR.gstrCurrentFileName = sFileName
        ' The fixed ID of 1 becomes every case's Parent_ID and is the project ID passed to
        ' GetFeeds and GetPassData.
        Proj.ID = 1

        'get flowsheet level data
        Proj.Proj_Name = goProjectFile.SelectSingleNode("/dataroot/tblROSAProject/Project_Name").InnerText
        Proj.Proj_Info = goProjectFile.SelectSingleNode("/dataroot/tblROSAProject/Project_Info").InnerText
        Proj.Analyzer.PersonName = goProjectFile.SelectSingleNode("/dataroot/tblROSAProject/Analyzer").InnerText
        Proj.Analyzer.Company = goProjectFile.SelectSingleNode("/dataroot/tblROSAProject/CompanyInfo").InnerText

        ' Each CShort reads the node text directly. A missing node or non-numeric text raises an
        ' error, and the rest of the load is skipped through the handler.
        Proj.Display_hint = CShort(goProjectFile.SelectSingleNode("/dataroot/tblROSAProject/Display_hint").InnerText)
        Proj.Flow_Unit_Idx = CShort(goProjectFile.SelectSingleNode("/dataroot/tblROSAProject/Flow_Unit_Idx").InnerText)
        Proj.Press_Unit_Idx = CShort(goProjectFile.SelectSingleNode("/dataroot/tblROSAProject/Press_Unit_Idx").InnerText)
        Proj.Temperature_Unit = CShort(goProjectFile.SelectSingleNode("/dataroot/tblROSAProject/Temp_Unit_Idx").InnerText)
        ' The unit indices are turned into display strings through the cState tables, and the flow
        ' index also selects the unit set ID.
        Proj.sFlowUnit = cState.FlowUnit(Proj.Flow_Unit_Idx)
        Proj.sPressUnit = cState.PressUnit(Proj.Press_Unit_Idx)
        Proj.sTemperatureUnit = cState.TempUnit(Proj.Temperature_Unit)
        Proj.Unit.ID = FlowIdxOnUnitSet(Proj.Flow_Unit_Idx)

        ' The bar is moved to a value from 0 to 100 as cases are read, so its range is expected to
        ' cover 0 to 100.
        Call GetProjCases(Proj, PB)

        ' The current case and pass are reset to the first ones. The pass count that follows reads
        ' the case keyed 1; if no case was added, that lookup fails and control goes to the
        ' handler.
        cState.nCurrentCase = 1
        cState.nCurrentPass = 1

        'Determine number of passes in this Project
        cState.nPasses = CShort(Proj(1).RO_System.Passes.Count)

        Return Proj
L0:
        ' Reached only on error. The partly built project is still returned after logging.
        EH.LogError(Err(), "clsGetProject:GetProject")

        Return Proj

    End Function

    ''' <summary>
    ''' Works in two stages. First it creates and keys the case items from the case nodes. Then it
    ''' walks keys "1" up to GetMaxCaseNum to load each case's feeds and passes, fix up its streams
    ''' and units, and compute the water mixture. Keys count only non-empty case nodes, so they run
    ''' 1, 2, 3 with no gaps whatever the file's Case_Num values are.
    ''' </summary>
    Private Sub GetProjCases(ByRef objProject As cROSAProject, ByVal PB As System.Windows.Forms.ProgressBar)
        On Error GoTo L0
        Dim X As XmlNode
        Dim XList As XmlNodeList
        Dim NumCases, I As Short
        Dim objProjItem As cROSAProjItem
        Dim NumPasses As Integer


        ' This first query is only used to count the case nodes, so the progress bar can show a
        ' share of the total.
        XList = goProjectFile.SelectNodes("/dataroot/tblROSAProject/tblROSACases")

        For Each X In XList
            NumCases = NumCases + 1
        Next
        I = 1
        XList = goProjectFile.SelectNodes("/dataroot/tblROSAProject/tblROSACases")
        For Each X In XList

            ' The percentage uses I, which counts only added cases. With 3 cases the bar reads 33,
            ' 67 and 100; an empty node leaves it where it was.
            PB.Value = (I / NumCases) * 100
            If X.InnerText <> "" Then
                objProjItem = New cROSAProjItem
                objProjItem.Parent_ID = objProject.ID

                ' Only the first case loads impurity and saturation data. Later cases copy the
                ' first case's WaterFed through CpWaterData, which relies on key "1" having been
                ' added first.
                If I = 1 Then
                    goRosa.GetWaterImpurityDataXML(objProjItem.WaterFed, goConfigDB)
                    AssignSaturationData(objProjItem.WaterFed)
                Else
                    objProjItem.CpWaterData(objProject.Item("1").WaterFed, objProjItem.WaterFed, False)
                End If

                ' The impurity list of each stream is filled from the config database before any
                ' values are set on it.
                goRosa.GetWaterImpurityDataXML(objProjItem.RO_System.feed_stream, goConfigDB)
                objProjItem.ItemNum = CInt(X.SelectSingleNode("Case_Num").InnerText)
                objProjItem.Note = X.SelectSingleNode("Case_Notes").InnerText
                objProjItem.RO_System.SName = X.SelectSingleNode("Sys_Name").InnerText
                objProjItem.ResultFileName = X.SelectSingleNode("Rsults_File").InnerText

                objProjItem.RO_System.Recovery = CDbl(X.SelectSingleNode("Recovery").InnerText)
                objProjItem.Dosing_Chem.ID = CInt(X.SelectSingleNode("Dosing_Chem_Idx").InnerText)
                ' GetDescName gives Nothing when the ID is not in goDosingChems, so the chemical
                ' name can be empty.
                objProjItem.Dosing_Chem.RName = GetDescName(goDosingChems, objProjItem.Dosing_Chem.ID)
                objProjItem.AcidAdded.Value = CDbl(X.SelectSingleNode("Dosing_Chem_Added").InnerText)
                objProjItem.Balance_Chem.ID = CInt(X.SelectSingleNode("Balance_Chem_Idx").InnerText)
                objProjItem.Balance_Chem.RName = GetDescName(goBanChems, objProjItem.Balance_Chem.ID)
                ' EnterIons is stored as a number: any nonzero value means True.
                objProjItem.EnterIons = CBool(IIf(CDbl(X.SelectSingleNode("EnterIons").InnerText) <> 0, True, False))
                objProjItem.ScalingRecovery = CDbl(X.SelectSingleNode("Scaling_Recovry").InnerText)
                objProjItem.ScalingType = CShort(X.SelectSingleNode("Scaling_Type").InnerText)
                ' Scaling type 0 clears the dosing chemical's name but keeps its ID.
                If objProjItem.ScalingType = 0 Then
                    objProjItem.Dosing_Chem.RName = ""
                End If
                objProjItem.ScalingMembrane = CShort(X.SelectSingleNode("Scaling_Membrane").InnerText)
                objProjItem.ScalingAcidWater = CBool(X.SelectSingleNode("Scaling_Feed_Acid").InnerText)
                objProjItem.WaterFed.Flow.Value = CDbl(X.SelectSingleNode("Feed_Flow").InnerText)
                objProjItem.SmallCommercial = CShort(X.SelectSingleNode("SmallCommercial").InnerText)
                If X.SelectSingleNode("EnablePWTdP") Is Nothing Then
                    objProjItem.RO_System.EnablePWTdP = False
                Else
                    objProjItem.RO_System.EnablePWTdP = CBool(GetOptionalValue(X, "EnablePWTdP", True))
                End If
                objProjItem.RO_System.EnablePWTdP = True
                ' DateLastUpdated keeps its prior value when Design_Date does not parse as a date.
                InspectDateFormat(objProjItem.DateLastUpdated, X.SelectSingleNode("Design_Date").InnerText)

                ' Both blend fields are optional, with False and 0 as defaults. The flow is forced
                ' to 0 when blending is off, so the system permeate total computed after the
                ' passes are read adds nothing for it.
                objProjItem.RO_System.bBlendPermeate = CBool(GetOptionalValue(X, "BlendPermeate", False))
                objProjItem.RO_System.BlendPermeateFlow.Value = CDbl(GetOptionalValue(X, "BlendPermeateFlow", 0))
                If objProjItem.RO_System.bBlendPermeate = False Then
                    objProjItem.RO_System.BlendPermeateFlow.Value = 0
                End If
                ' The blend flow and the feed's flow, pressure and temperature all take the
                ' project-level unit indices, and getUnitDesc turns each index into its
                ' description.
                objProjItem.RO_System.BlendPermeateFlow.Unit_Index = objProject.Flow_Unit_Idx
                objProjItem.RO_System.BlendPermeateFlow.Unit = getUnitDesc(objProject.Flow_Unit_Idx, goFlowUnit)

                goRosa.GetWaterImpurityDataXML(objProjItem.RO_System.Concentrate_Stream, goConfigDB)
                goRosa.GetWaterImpurityDataXML(objProjItem.RO_System.permeate_stream, goConfigDB)
                objProjItem.WaterFed.Flow.Unit_Index = objProject.Flow_Unit_Idx
                objProjItem.WaterFed.Flow.Unit = getUnitDesc(objProject.Flow_Unit_Idx, goFlowUnit)
                objProjItem.WaterFed.Pressure.Unit_Index = objProject.Press_Unit_Idx
                objProjItem.WaterFed.Pressure.Unit = getUnitDesc(objProject.Press_Unit_Idx, goPUnit)
                objProjItem.WaterFed.Temperature.Unit_Index = objProject.Temperature_Unit
                ' These cState temperature fields are overwritten for each case, so after the loop
                ' they hold the last case's values.
                cState.nTemperatureUnitIndex = objProject.Temperature_Unit

                objProjItem.WaterFed.Temperature.Unit = getUnitDesc(objProject.Temperature_Unit, goTempUnit)
                cState.sTemperatureUnit = objProjItem.WaterFed.Temperature.Unit
                objProjItem.WaterFed.Temperature.Value = CDbl(X.SelectSingleNode("Temperature").InnerText)
                cState.dTemperature = objProjItem.WaterFed.Temperature.Value
                ' The adjusted and rejected feeds start with the same temperature as the raw feed.
                objProjItem.Fed_Adjusted.Temperature.Value = objProjItem.WaterFed.Temperature.Value
                objProjItem.Fed_Rejected.Temperature.Value = objProjItem.WaterFed.Temperature.Value
                objProjItem.Fed_Adjusted.pH = CDbl(X.SelectSingleNode("pH").InnerText)

                objProjItem.WaterFed.TDS.Value = CDbl(X.SelectSingleNode("TDS").InnerText)
                objProjItem.WaterFed.TDS.Unit_Index = CShort(X.SelectSingleNode("Conc_Unit_Index").InnerText)
                'Deal the problem of units in previous project file
                If objProjItem.WaterFed.TDS.Unit_Index <= 0 Then
                    ' Old files store 0 or a negative index here. For example, 0 becomes 1, the
                    ' first concentration unit.
                    objProjItem.WaterFed.TDS.Unit_Index = 1
                Else
                    objProjItem.WaterFed.TDS.Unit_Index = objProjItem.WaterFed.TDS.Unit_Index
                End If
                objProjItem.WaterFed.TDS.Unit = getUnitDesc(objProjItem.WaterFed.TDS.Unit_Index, goConcUnit)

                ' Every case is given the same shared goSpareSalts object.
                objProjItem.SpareSalts = goSpareSalts

                ' Keyed by the running count, not by Case_Num. The second loop below looks cases
                ' up by these keys.
                objProject.Add(objProjItem, CStr(I))
                I = I + 1
            End If
        Next
        'set passes if they were not properly set from file
        For I = 1 To objProject.GetMaxCaseNum
            ' Feeds are read before passes so that nFeedwaterID holds this case's last feed type
            ' when GetPassData assigns pass 1's water type.
            Call GetFeeds(objProject.ID, objProject.Item(CStr(I)))
            Call GetPassData(objProject.ID, objProject.Item(CStr(I)))
            NumPasses = objProject.Item(CStr(I)).RO_System.Passes.Count
            ' When the file has passes, pass 1's feed supplies the case's water type and ID and
            ' the system feed flow. The system permeate is the last pass's permeate plus the blend
            ' flow; for example, 90 plus 10 gives 100.
            If NumPasses > 0 Then 'new ros file format
                'copy stream data to where it is supposed to go for the new file format.
                objProject.Item(CStr(I)).WaterFed.Water_Type = objProject.Item(CStr(I)).RO_System.Passes.Item(1).feed_stream.Water_Type
                objProject.Item(CStr(I)).WaterFed.ID = objProject.Item(CStr(I)).RO_System.Passes.Item(1).feed_stream.ID
                objProject.Item(CStr(I)).RO_System.feed_stream.Flow.Value = objProject.Item(CStr(I)).RO_System.Passes.Item(1).feed_stream.Flow.Value
                objProject.Item(CStr(I)).RO_System.permeate_stream.Flow.Value = objProject.Item(CStr(I)).RO_System.Passes.Item(NumPasses).permeate_stream.Flow.Value + objProject.Item(CStr(I)).RO_System.BlendPermeateFlow.Value
            Else 'old ros file format
                ' Files without pass nodes fall back to water type ID 1 and its name.
                objProject.Item(CStr(I)).WaterFed.ID = 1
                objProject.Item(CStr(I)).WaterFed.Water_Type = GetDescName(goWaterType, objProject.Item(CStr(I)).WaterFed.ID)
            End If
            ' The system feed stream mirrors the case feed's water type, whichever branch set it.
            objProject.Item(CStr(I)).RO_System.feed_stream.ID = objProject.Item(CStr(I)).WaterFed.ID
            objProject.Item(CStr(I)).RO_System.feed_stream.Water_Type = objProject.Item(CStr(I)).WaterFed.Water_Type
            ' Units are pushed only after the passes, stages and elements exist, so that they
            ' reach all of them. The mixture is then computed from the fully loaded case.
            Call AssignStreamUnit2Proj(objProject.Item(CStr(I)), objProject.Item(CStr(I)).WaterFed)
            Call objProject.Item(CStr(I)).CalWaterMixture("cROSAMain:priGetProjCases")
        Next
        Exit Sub
L0:
        EH.LogError(Err(), "clsGetProject:GetProjCases")

    End Sub

    ''' <summary>
    ''' CDate parses using the current culture. When parsing fails, the ByRef date is left
    ''' unchanged.
    ''' </summary>
    Private Sub InspectDateFormat(ByRef objProjectItemDateLastUpdated As Date, ByVal Design_Date As String)
        Try
            objProjectItemDateLastUpdated = CDate(Design_Date)
        Catch ex As Exception
            Design_Date = Now
        End Try
    End Sub
    ''' <summary>
    ''' Uses a positional XPath index, so it reads the case node at position ItemNum, not the node
    ''' whose Case_Num equals ItemNum. With no error handler of its own, any error here jumps to
    ''' GetProjCases' handler, which stops loading the remaining cases.
    ''' </summary>
    Private Sub GetFeeds(ByVal lngProjectID As Integer, ByRef objProjectItem As cROSAProjItem)
        Dim I As Short
        Dim XP As XmlNode
        Dim XPList As XmlNodeList
        Dim Xpath As String
        Dim Feed As cWater
        Dim NeutralIons, SundryIons As String

        Xpath = "/dataroot/tblROSAProject/tblROSACases[" & objProjectItem.ItemNum & "]/tblROSACaseFeed"
        XPList = goProjectFile.SelectNodes(Xpath)
        I = 1
        For Each XP In XPList
            If XP.InnerText <> "" Then
                Feed = New cWater("GetFeeds")
                ' Each feed starts as a copy of the case WaterFed, so it inherits the impurity
                ' list and units before its own values are read.
                objProjectItem.CpWaterData(objProjectItem.WaterFed, Feed, False)

                Feed.FeedNum = CShort(XP.SelectSingleNode("Water_ID").InnerText)
                Feed.WaterType_ID = CShort(XP.SelectSingleNode("Water_Type_ID").InnerText)
                ' The case WaterFed's water type and pH are overwritten by every feed, so the last
                ' non-empty feed node decides them.
                objProjectItem.WaterFed.WaterType_ID = Feed.WaterType_ID

                nFeedwaterID = Feed.WaterType_ID

                Feed.Feeding_Fraction = CSng(XP.SelectSingleNode("Fraction").InnerText)
                ' A stored fraction of 0 is read as the whole flow, 1.
                If Feed.Feeding_Fraction = 0 Then Feed.Feeding_Fraction = 1

                Feed.pH = CDbl(XP.SelectSingleNode("PH").InnerText)
                objProjectItem.WaterFed.pH = Feed.pH

                ' Temperature is optional. Any error reading it keeps the temperature copied from
                ' WaterFed.
                Try
                    If Not XP.SelectSingleNode("Temp").InnerText Is Nothing Then
                        Feed.Temperature.Value = CDbl(XP.SelectSingleNode("Temp").InnerText)
                    End If
                Catch ex As Exception
                    'do nothing
                End Try

                ' Feeds are keyed 1, 2, 3 over the non-empty feed nodes only.
                objProjectItem.WaterFeeds.Add(Feed, CStr(I))

                I = I + 1
            End If
        Next

        ' GetIonsFromChemical is called once per case with the balance chemical and the two ion
        ' strings, which are then passed to every feed's CalBalancedConc.
        GetIonsFromChemical(objProjectItem.Balance_Chem, NeutralIons, SundryIons)
        For I = 1 To objProjectItem.WaterFeeds.Count
            ' Concentrations must be loaded before balancing, because CalBalancedConc works from
            ' the ionic concentrations just read.
            Call GetFeedsConc(objProjectItem.WaterFeeds.Item(I), lngProjectID, objProjectItem.ItemNum)
            Call objProjectItem.WaterFeeds.Item(I).CalBalancedConc(cWater.CalBase.IonicConc, NeutralIons, SundryIons)
        Next
    End Sub
    ''' <summary>
    ''' Like GetFeeds, this selects the case node by position. With no pass nodes it writes a line
    ''' to LogFile and returns, leaving Passes empty so the caller treats the case as the old file
    ''' format.
    ''' </summary>
    Private Sub GetPassData(ByVal lngProjectID As Integer, ByRef objProjectItem As cROSAProjItem)
        On Error GoTo L0

        Dim XPass As XmlNode
        Dim XPassList As XmlNodeList

        Dim sPath As String
        Dim objPass As cSystemPass
        Dim PassNum, LastPass As Short

        sPath = "/dataroot/tblROSAProject/tblROSACases[" & objProjectItem.ItemNum & "]/tblROSASysPasses"
        XPassList = goProjectFile.SelectNodes(sPath)
        If XPassList.Count = 0 Then
            PrintLine(LogFile, " Project file missing valid XML node for Case data.")
            Exit Sub
        End If
        For Each XPass In XPassList
            If XPass.InnerText <> "" Then
                PassNum = CShort(XPass.SelectSingleNode("Pass_Num").InnerText)
                ' A node starts a pass only if its number is higher than every earlier one, so
                ' nodes must come in ascending order. For example, 1, 2, 2, 3 gives passes 1, 2
                ' and 3, while 2, 1 gives only pass 2.
                If PassNum > LastPass Then
                    'New Pass or pass was not initialized correctly
                    LastPass = PassNum
                    objPass = New cSystemPass

                    ' Stream impurity lists are loaded before values are read into the pass.
                    goRosa.GetWaterImpurityDataXML(objPass.feed_stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(objPass.Concentrate_Stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(objPass.permeate_stream, goConfigDB)

                    'add other data here
                    objPass.PassNum = CShort(XPass.SelectSingleNode("Pass_Num").InnerText)
                    objPass.Pump.Pressure.Value = CDbl(XPass.SelectSingleNode("Feed_Pressure").InnerText)
                    ' A stored feed pressure of 0 is replaced by 0.000001, so the pump pressure is
                    ' never exactly zero.
                    If objPass.Pump.Pressure.Value = 0 Then objPass.Pump.Pressure.Value = 0.000001
                    objPass.ExitPressure.Value = CDbl(XPass.SelectSingleNode("Exit_Pressure").InnerText)
                    objPass.Pump.Set_Point.Value = CDbl(XPass.SelectSingleNode("Set_Value").InnerText)
                    objPass.Conc_Ratio = CDbl(XPass.SelectSingleNode("Conc_Ratio").InnerText)
                    objPass.fouling_factor = CDbl(XPass.SelectSingleNode("fouling_factor").InnerText)
                    objPass.Pass_Name = XPass.SelectSingleNode("Pass_Name").InnerText
                    objPass.ID = CShort(XPass.SelectSingleNode("Pass_ID").InnerText)
                    objPass.RecircOption = CShort(XPass.SelectSingleNode("RecircOption").InnerText)
                    objPass.Recovery = CDbl(XPass.SelectSingleNode("Recovery").InnerText)
                    objPass.SideStream = CDbl(XPass.SelectSingleNode("SideStream").InnerText)

                    ' A recirculation option is kept only when SideStream is nonzero.
                    If objPass.RecircOption > 0 And objPass.SideStream = 0 Then
                        objPass.RecircOption = 0
                    End If

                    objPass.StageRecirc = CBool(XPass.SelectSingleNode("StageRecirc").InnerText)
                    ' When a water type name is stored, pass 1 takes the case's last feed type ID
                    ' and other passes take ID 1. When no name is stored, both the ID and the name
                    ' come from the first water type.
                    If XPass.SelectSingleNode("Water_Type").InnerText <> "" Then
                        objPass.feed_stream.Water_Type = XPass.SelectSingleNode("Water_Type").InnerText
                        'IF a passes first stream then assign the water ID from the file,
                        'otherwise assign it to 1.  This is hideous but it works.
                        If PassNum = 1 Then
                            objPass.feed_stream.WaterType_ID = nFeedwaterID
                        Else
                            objPass.feed_stream.WaterType_ID = 1
                        End If
                    Else
                        'default to first water type.
                        objPass.feed_stream.WaterType_ID = 1
                        objPass.feed_stream.Water_Type = GetDescName(goWaterType, 1)
                    End If
                    objPass.TotalArea.Value = CDbl(XPass.SelectSingleNode("TotalArea").InnerText)
                    objPass.feed_stream.Flow.Value = CDbl(XPass.SelectSingleNode("Feed_Flow").InnerText)
                    objPass.permeate_stream.Flow.Value = CDbl(XPass.SelectSingleNode("Perm_Flow").InnerText)
                    ' Concentrate flow is not read from the file but derived. For example, a feed
                    ' of 100 and a permeate of 75 give 25.
                    objPass.Concentrate_Stream.Flow.Value = objPass.feed_stream.Flow.Value - objPass.permeate_stream.Flow.Value
                    ' Side feed values are applied only when numeric, otherwise the defaults of
                    ' cSystemPass stay.
                    If IsNumeric(XPass.SelectSingleNode("SideFeedpH").InnerText) Then
                        objPass.SideFeed.PH = CDbl(XPass.SelectSingleNode("SideFeedpH").InnerText)
                    End If
                    If Not IsDBNull(XPass.SelectSingleNode("SideFeedChem").InnerText) Then
                        objPass.SideFeed.Dosing_Chem.RName = XPass.SelectSingleNode("SideFeedChem").InnerText
                    End If
                    If IsNumeric(XPass.SelectSingleNode("SideFeedAmt").InnerText) Then
                        objPass.SideFeed.Dosing_Amt.Value = CDbl(XPass.SelectSingleNode("SideFeedAmt").InnerText)
                    End If
                    If IsNumeric(XPass.SelectSingleNode("DegasificationAmt").InnerText) Then
                        objPass.SideFeed.DegasData = CDbl(XPass.SelectSingleNode("DegasificationAmt").InnerText)
                    End If
                    If IsNumeric(XPass.SelectSingleNode("DegasificationType").InnerText) Then
                        objPass.SideFeed.DegasOption = CShort(XPass.SelectSingleNode("DegasificationType").InnerText)
                    End If
                    ' Stages are loaded before the pass is added, and the pass is keyed by its
                    ' pass number.
                    GetPassStages(lngProjectID, objProjectItem.ItemNum, objPass)

                    objProjectItem.RO_System.Passes.Add(objPass, CStr(PassNum))
                End If
            End If
        Next
        Exit Sub
L0:
        EH.LogError(Err(), "clsGetProject:GetPassData")

    End Sub

    ''' <summary>
    ''' Unlike the feed and pass readers, this matches the case by its Case_Num value and the pass
    ''' by its Pass_Num. A new stage starts only when Stage_Num differs from the previous node's, so
    ''' consecutive rows with the same number collapse into one stage.
    ''' </summary>
    Private Sub GetPassStages(ByVal lngProjectID As Integer, ByVal lngCaseID As Integer, ByRef objPass As cSystemPass)
        On Error GoTo L0

        Dim XStage As XmlNode
        Dim Xpath As String
        Dim stage As cStage
        Dim a, NumVessels As Short
        Dim lngStage, LastStage As Short
        Dim PV As cPV
        Dim Ele As cElement
        Dim sProdName As String
        Dim X1 As Single
        Dim XPV As XmlNodeList
        Dim BasePos As Short

        'TD 1027 after deleting some stages, if the current stage is less than the previous stage,
        'get the node data without calling each element
        Xpath = "/dataroot/tblROSAProject/tblROSACases[Case_Num=" & lngCaseID & "]/tblROSASysPasses[Pass_Num=" & objPass.PassNum & "]/tblROSASysStages"
        XPV = goProjectFile.SelectNodes(Xpath)
        For Each XStage In XPV
            If XStage.InnerText <> "" Then
                lngStage = CShort(XStage.SelectSingleNode("Stage_Num").InnerText)
                If lngStage <> LastStage Then
                    LastStage = lngStage

                    stage = New cStage
                    stage.ID = CShort(XStage.SelectSingleNode("Stage_Num").InnerText)
                    stage.Stage_Name = XStage.SelectSingleNode("SName").InnerText
                    If IsNumeric(XStage.SelectSingleNode("Back_Pressure").InnerText) Then
                        stage.BackPressure.Value = CDbl(XStage.SelectSingleNode("Back_Pressure").InnerText)
                    End If
                    If IsNumeric(XStage.SelectSingleNode("PumpPressure").InnerText) Then
                        stage.BoosterPump.Pressure.Value = CDbl(XStage.SelectSingleNode("PumpPressure").InnerText)
                    End If
                    ' A missing or non-numeric efficiency falls back to 0.8. Stage 1's efficiency
                    ' also becomes the pass pump's efficiency.
                    If IsNumeric(XStage.SelectSingleNode("PumpEfficiency").InnerText) Then
                        X1 = CSng(XStage.SelectSingleNode("PumpEfficiency").InnerText)
                    Else
                        X1 = 0.8
                    End If
                    stage.BoosterPump.Efficiency = X1
                    If stage.ID = 1 Then
                        objPass.Pump.Efficiency = X1
                    End If
                    ' A missing node gives an empty option, while a node that is present but empty
                    ' gives "Calc".
                    If XStage.SelectSingleNode("BoosterPumpOption") Is Nothing Then
                        stage.BoosterPumpOption = ""
                    Else
                        stage.BoosterPumpOption = GetOptionalValue(XStage, "BoosterPumpOption", "Calc")
                    End If

                    If IsNumeric(XStage.SelectSingleNode("PDropPlumbing").InnerText) Then
                        stage.PressDropInPlumbing.Value = CDbl(XStage.SelectSingleNode("PDropPlumbing").InnerText)
                    End If
                    stage.RecircleFrom = CShort(XStage.SelectSingleNode("RecFrom").InnerText)
                    stage.RecircleRatio = CDbl(XStage.SelectSingleNode("RecRatio").InnerText)
                    If IsNumeric(XStage.SelectSingleNode("RecStream").InnerText) Then
                        stage.RecircleStream.Flow.Value = CDbl(XStage.SelectSingleNode("RecStream").InnerText)
                    End If

                    'Get number of element vessels
                    NumVessels = CShort(XStage.SelectSingleNode("Num_PV").InnerText)
                    If NumVessels = 0 Then NumVessels = 1
                    stage.Num_PVs = NumVessels
                    PV = New cPV()
                    goRosa.GetWaterImpurityDataXML(PV.feed_stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(PV.Concentrate_Stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(PV.permeate_stream, goConfigDB)
                    stage.PressureVessels.Add(PV, "1")
                    stage.PressureVessels.Item(1).ID = 1
                    stage.PressureVessels.Item(1).PV_Name = XStage.SelectSingleNode("PV_Name").InnerText
                    stage.PressureVessels.Item(1).Num_Elements = CShort(XStage.SelectSingleNode("Num_Ele_In_PV").InnerText)
                    ' The element count of that one vessel decides how many cElement objects are
                    ' built, with 0 read as 1.
                    If stage.PressureVessels.Item(1).Num_Elements = 0 Then stage.PressureVessels.Item(1).Num_Elements = 1
                    'Here we should get element data *****************************************************
                    For a = 1 To stage.PressureVessels.Item(1).Num_Elements

                        Ele = New cElement
                        sProdName = XStage.SelectSingleNode("Ele_ProdName").InnerText
                        Ele.ProdName = sProdName
                        ' A "[" after the first character splits the name: the text before it
                        ' becomes ProdName and the rest becomes sBaseProduct. For example,
                        ' "ABC[XYZ]" gives "ABC" and "XYZ]". The FromFile flag ends up reflecting
                        ' the last element read, while bSpecialElements is only ever set to True
                        ' here.
                        If sProdName.IndexOf("[") > 0 Then
                            BasePos = CShort(sProdName.IndexOf("["))
                            Ele.ProdName = sProdName.Substring(0, BasePos)
                            'NOTE: once an element is augmented or molified, it will keep its name as long as any project it becomes part of.
                            Ele.sBaseProduct = sProdName.Substring(BasePos + 1)
                            cState.bSpecialElementsFromFile = True
                            cState.bSpecialElements = True
                        Else
                            cState.bSpecialElementsFromFile = False
                            Ele.ProdName = sProdName
                        End If

                        'TD 808 If product name is blank use the first one from the product list
                        If Ele.ProdName = "" And goElementProd.Count > 0 Then
                            Ele.ProdName = goElementProd.Item(1).RName
                        End If

                        'TD1016 This is a kludge to solve the problem of using a fouling factor > 1
                        'The best approach would be to switch all MDesc references to Membrane references, I think,
                        'but that will take a lot more work.
                        Ele.Membrane.fouling_factor = CDbl(XStage.SelectSingleNode("Fouling_Factor").InnerText)
                        Ele.Membrane.MType = XStage.SelectSingleNode("M_Type").InnerText
                        goRosa.GetWaterImpurityDataXML(Ele.feed_stream, goConfigDB)
                        goRosa.GetWaterImpurityDataXML(Ele.Concentrate_Stream, goConfigDB)
                        goRosa.GetWaterImpurityDataXML(Ele.permeate_stream, goConfigDB)

                        ' Only the first element loads product data: from clsAppDB when the name
                        ' starts with "*", otherwise from XML. Later elements copy element 1
                        ' through CpElements. A positive pass fouling factor overrides the
                        ' element's when they differ.
                        If a = 1 Then
                            If Ele.ProdName.StartsWith("*") Then
                                clsAppDB.AssignElementDataAccess(Ele)
                            Else
                                Call AssignElementDataXML(Ele)
                            End If
                            If objPass.fouling_factor > 0.0 And objPass.fouling_factor <> Ele.Membrane.fouling_factor Then
                                Ele.Membrane.fouling_factor = objPass.fouling_factor
                            ElseIf objPass.fouling_factor > 0.0 Then
                                objPass.fouling_factor = Ele.Membrane.fouling_factor
                            End If
                        Else
                            CpElements("clsGetProject:GetPassStages", stage.PressureVessels.Item(1).Elements.Item(1), Ele, True)
                        End If
                        stage.PressureVessels.Item(1).Elements.Add(Ele, CStr(a))
                    Next

                    'assign stream designers
                    goRosa.GetWaterImpurityDataXML(stage.feed_stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(stage.Concentrate_Stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(stage.permeate_stream, goConfigDB)
                    If stage.RecircleStream.Flow.Value > 0 Then
                        goRosa.GetWaterImpurityDataXML(stage.RecircleStream, goConfigDB)
                    End If
                    ' Stages are keyed by their Stage_Num.
                    objPass.Stages.Add(stage, CStr(stage.ID))
                End If
            End If
        Next
        Exit Sub
L0:
        EH.LogError(Err(), "clsGetProject:GetPassStages")
    End Sub

    ''' <summary>
    ''' For each impurity already in the list, looks up the concentration by case position, feed
    ''' Water_ID and Solute_ID. A missing node gives 0. A non-numeric value goes to the handler and
    ''' leaves the rest of this feed's impurities unread.
    ''' </summary>
    Private Sub GetFeedsConc(ByRef objWater As cWater, ByVal Proj_ID As Integer, ByVal Case_ID As Integer)
        On Error GoTo L0
        Dim I As Short
        Dim X As XmlNode
        Dim Xpath As String

        For I = 1 To objWater.Impurities.Count
            Xpath = "/dataroot/tblROSAProject/tblROSACases[" & Case_ID & "]/tblROSACaseFeed[Water_ID=" & objWater.FeedNum & "]/tblROSACaseFeedConc[Solute_ID=" & objWater.Impurities.Item(I).Component.ID & "]/Concentration"
            X = goProjectFile.SelectSingleNode(Xpath)
            If X Is Nothing Then
                objWater.Impurities.Item(I).Concentration.Value = 0
            ElseIf IsDBNull(X.InnerText) Then
                objWater.Impurities.Item(I).Concentration.Value = 0
            Else
                objWater.Impurities.Item(I).Concentration.Value = CDbl(X.InnerText)
            End If
        Next
        Exit Sub
L0:
        EH.LogError(Err(), "clsGetProject:GetFeedsConc")

    End Sub
    ''' <summary>
    ''' A linear search by ID. It returns Nothing when the collection is Nothing or no entry
    ''' matches.
    ''' </summary>
    Private Function GetDescName(ByRef o As colDesc, ByVal idx As Short) As String
        Dim b As Short
        If o Is Nothing Then Return Nothing

        For b = 1 To o.Count
            If CInt(o.Item(b).ID) = CInt(idx) Then
                GetDescName = o.Item(b).RName
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns DefaultValue when the node is missing or empty. Otherwise it returns the raw
    ''' InnerText string, which the caller converts with CBool, CDbl and so on.
    ''' </summary>
    Private Function GetOptionalValue(ByRef objNode As XmlNode, ByRef Name As String, ByRef DefaultValue As Object) As Object
        Dim X As XmlNode
        X = objNode.SelectSingleNode(Name)

        If X Is Nothing OrElse X.InnerText = "" Then
            GetOptionalValue = DefaultValue
        ElseIf IsDBNull(X.InnerText) And Not IsDBNull(CObj(DefaultValue)) Then
            GetOptionalValue = DefaultValue
        Else
            GetOptionalValue = X.InnerText
        End If
    End Function
    ''' <summary>
    ''' Matches names case-insensitively after trimming. When no name matches, it appends a new
    ''' entry with the next ID and returns that ID; for example, existing IDs 1, 2 and 5 give 6. A
    ''' Nothing collection returns 0.
    ''' </summary>
    Private Function GetDescID(ByRef oEles As colDesc, ByVal DName As String) As Integer
        Dim a As Short
        Dim b As Boolean
        Dim o As cDesc

        If oEles Is Nothing Then Exit Function

        For a = 1 To oEles.Count
            If UCase(Trim(oEles.Item(a).RName)) = UCase(Trim(DName)) Then
                b = True
                GetDescID = oEles.Item(a).ID
                Exit For
            End If
        Next
        If Not b Then
            o = oEles.Desc
            o.ID = GetMaxID(oEles) + 1
            o.RName = DName
            GetDescID = o.ID
            oEles.Add(o, "")
        End If
    End Function
    ''' <summary>
    ''' Late-bound through Option Strict Off. Returns 0 for Nothing, for an empty collection, or
    ''' when no ID is above 0.
    ''' </summary>
    Private Function GetMaxID(ByRef o As Object) As Integer
        Dim I As Short
        If o Is Nothing Then Exit Function

        For I = 1 To o.Count
            If GetMaxID < o(I).ID Then
                GetMaxID = o(I).ID
            End If
        Next
    End Function
    ''' <summary>
    ''' Copies oW's units onto the case's streams and unit-bearing values. Dosing amounts take the
    ''' TDS unit, pressures take the pressure unit, and pump set points and recirculation flows take
    ''' the flow unit. Each stage is reached only through PressureVessels.Item(1), so a stage
    ''' without a vessel would raise an error and stop at the handler.
    ''' </summary>
    Public Sub AssignStreamUnit2Proj(ByRef oP As cROSAProjItem, ByRef oW As cWater)
        On Error GoTo L0
        Dim I As Short
        Dim STage As Short
        Dim Ele As Short

        oP.AcidAdded.Unit_Index = oW.TDS.Unit_Index
        oP.AcidAdded.Unit = oW.TDS.Unit


        AssignStreamUnit(oP.Fed_Adjusted, oW)
        AssignStreamUnit(oP.Fed_Rejected, oW)
        For I = 1 To oP.WaterFeeds.Count
            AssignStreamUnit(oP.WaterFeeds.Item(I), oW)
        Next

        AssignStreamUnit(oP.RO_System.feed_stream, oW)
        AssignStreamUnit(oP.RO_System.permeate_stream, oW)
        AssignStreamUnit(oP.RO_System.Concentrate_Stream, oW)
        For I = 1 To oP.RO_System.Passes.Count
            AssignStreamUnit(oP.RO_System.Passes.Item(I).feed_stream, oW)
            AssignStreamUnit(oP.RO_System.Passes.Item(I).permeate_stream, oW)
            AssignStreamUnit(oP.RO_System.Passes.Item(I).Concentrate_Stream, oW)

            oP.RO_System.Passes(I).SideFeed.Dosing_Amt.Unit_Index = oW.TDS.Unit_Index
            oP.RO_System.Passes(I).SideFeed.Dosing_Amt.Unit = oW.TDS.Unit

            oP.RO_System.Passes.Item(I).Pump.Pressure.Unit_Index = oW.Pressure.Unit_Index
            oP.RO_System.Passes.Item(I).Pump.Pressure.Unit = oW.Pressure.Unit
            oP.RO_System.Passes.Item(I).ExitPressure.Unit_Index = oW.Pressure.Unit_Index
            oP.RO_System.Passes.Item(I).ExitPressure.Unit = oW.Pressure.Unit
            oP.RO_System.Passes.Item(I).Pump.Set_Point.Unit_Index = oW.Flow.Unit_Index
            oP.RO_System.Passes.Item(I).Pump.Set_Point.Unit = oW.Flow.Unit

            For STage = 1 To oP.RO_System.Passes.Item(I).Stages.Count
                oP.RO_System.Passes.Item(I).Stages.Item(STage).BackPressure.Unit_Index = oW.Pressure.Unit_Index
                oP.RO_System.Passes.Item(I).Stages.Item(STage).BackPressure.Unit = oW.Pressure.Unit
                oP.RO_System.Passes.Item(I).Stages.Item(STage).BoosterPump.Pressure.Unit_Index = oW.Pressure.Unit_Index
                oP.RO_System.Passes.Item(I).Stages.Item(STage).BoosterPump.Pressure.Unit = oW.Pressure.Unit
                oP.RO_System.Passes.Item(I).Stages.Item(STage).PressDropInPlumbing.Unit_Index = oW.Pressure.Unit_Index
                oP.RO_System.Passes.Item(I).Stages.Item(STage).PressDropInPlumbing.Unit = oW.Pressure.Unit

                oP.RO_System.Passes.Item(I).Stages.Item(STage).RecircleStream.Flow.Unit_Index = oW.Flow.Unit_Index
                oP.RO_System.Passes.Item(I).Stages.Item(STage).RecircleStream.Flow.Unit = oW.Flow.Unit

                AssignStreamUnit(oP.RO_System.Passes.Item(I).Stages.Item(STage).feed_stream, oW)
                AssignStreamUnit(oP.RO_System.Passes.Item(I).Stages.Item(STage).permeate_stream, oW)
                AssignStreamUnit(oP.RO_System.Passes.Item(I).Stages.Item(STage).Concentrate_Stream, oW)
                AssignStreamUnit(oP.RO_System.Passes.Item(I).Stages.Item(STage).PressureVessels.Item(1).feed_stream, oW)
                AssignStreamUnit(oP.RO_System.Passes.Item(I).Stages.Item(STage).PressureVessels.Item(1).permeate_stream, oW)
                AssignStreamUnit(oP.RO_System.Passes.Item(I).Stages.Item(STage).PressureVessels.Item(1).Concentrate_Stream, oW)
                For Ele = 1 To oP.RO_System.Passes.Item(I).Stages.Item(STage).PressureVessels.Item(1).Elements.Count
                    AssignStreamUnit(oP.RO_System.Passes.Item(I).Stages.Item(STage).PressureVessels.Item(1).Elements.Item(Ele).feed_stream, oW)
                    AssignStreamUnit(oP.RO_System.Passes.Item(I).Stages.Item(STage).PressureVessels.Item(1).Elements.Item(Ele).permeate_stream, oW)
                    AssignStreamUnit(oP.RO_System.Passes.Item(I).Stages.Item(STage).PressureVessels.Item(1).Elements.Item(Ele).Concentrate_Stream, oW)
                Next
            Next
        Next

        Exit Sub
L0:
        EH.LogError(Err(), "clsGetProject:AssignStreamUnit2Proj")
    End Sub
    ''' <summary>
    ''' Copies only the unit index and unit text for flow, pressure, temperature and TDS. Values are
    ''' not converted.
    ''' </summary>
    Private Sub AssignStreamUnit(ByRef oTarget As cWater, ByRef oSrc As cWater)
        oTarget.Flow.Unit_Index = oSrc.Flow.Unit_Index
        oTarget.Flow.Unit = oSrc.Flow.Unit
        oTarget.Pressure.Unit_Index = oSrc.Pressure.Unit_Index
        oTarget.Pressure.Unit = oSrc.Pressure.Unit
        oTarget.Temperature.Unit_Index = oSrc.Temperature.Unit_Index
        oTarget.Temperature.Unit = oSrc.Temperature.Unit
        oTarget.TDS.Unit_Index = oSrc.TDS.Unit_Index
        oTarget.TDS.Unit = oSrc.TDS.Unit
    End Sub
End Class
