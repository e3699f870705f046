' Copies a membrane system configuration from one object tree into another, going from a pass down
' through its stages, the first pressure vessel of each stage, that vessel's elements, each
' element's membrane and the membrane's B-value collections. Water streams at each level are
' copied through priCpWaters. The pass-level copy then derives feed flow, recovery and concentrate
' flow from the copied values. New stage, vessel and element objects are added to the target
' collections under the string keys "1" to Count, and each copy routine is then called on the item
' it just added. ResetFeedNum renumbers feeds, and FindProjectFileDirectory resolves the user's
' documents folder.
Option Strict Off
Option Explicit On

Partial Module RosaMain

    ''' <summary>
    ''' Copies the pass fields, then the stages and streams, and finally overwrites the flows and
    ''' recovery so that feed, permeate and concentrate are consistent with each other in the
    ''' target.
    ''' </summary>
    Public Sub CpSysPasses(ByRef oSrc As cSystemPass, ByRef oTarget As cSystemPass)
        ' Any runtime error jumps to EH, which hands Err and a location tag to EH.LogError and
        ' leaves the routine; everything assigned before the failure stays in the target.
        On Error GoTo EH
        Dim intIdx1 As Short
        '----------
        oTarget.Conc_Ratio = oSrc.Conc_Ratio
        oTarget.Control_ID = oSrc.Control_ID
        oTarget.PassRect.Left_Renamed = oSrc.PassRect.Left_Renamed
        oTarget.PassRect.Height = oSrc.PassRect.Height
        oTarget.PassRect.Top = oSrc.PassRect.Top
        oTarget.PassRect.Width = oSrc.PassRect.Width
        oTarget.pos.Left_Renamed = oSrc.pos.Left_Renamed
        oTarget.pos.Height = oSrc.pos.Height
        oTarget.pos.Top = oSrc.pos.Top
        oTarget.pos.Width = oSrc.pos.Width
        oTarget.Coordinate.Left_Renamed = oSrc.Coordinate.Left_Renamed
        oTarget.Coordinate.Height = oSrc.Coordinate.Height
        oTarget.Coordinate.Top = oSrc.Coordinate.Top
        oTarget.Coordinate.Width = oSrc.Coordinate.Width
        oTarget.ExitPressure.Value = oSrc.ExitPressure.Value
        oTarget.ExitPressure.Unit_Index = oSrc.ExitPressure.Unit_Index
        oTarget.ExitPressure.Unit = oSrc.ExitPressure.Unit
        oTarget.fouling_factor = oSrc.fouling_factor
        oTarget.Pump.Pressure.Value = oSrc.Pump.Pressure.Value
        oTarget.Pump.Pressure.Unit_Index = oSrc.Pump.Pressure.Unit_Index
        oTarget.Pump.Pressure.CV = oSrc.Pump.Pressure.CV
        oTarget.Pump.Efficiency = oSrc.Pump.Efficiency
        oTarget.Pump.Set_Point.Value = oSrc.Pump.Set_Point.Value
        oTarget.Pump.Set_Point.Unit_Index = oSrc.Pump.Set_Point.Unit_Index
        oTarget.Pump.Set_Point.CV = oSrc.Pump.Set_Point.CV
        oTarget.ID = oSrc.ID
        oTarget.Pass_Name = oSrc.Pass_Name
        oTarget.PassNum = oSrc.PassNum
        oTarget.SideStream = oSrc.SideStream
        oTarget.SideFeed.PH = oSrc.SideFeed.PH
        oTarget.SideFeed.Dosing_Amt.Value = oSrc.SideFeed.Dosing_Amt.Value
        oTarget.SideFeed.Dosing_Amt.Unit_Index = oSrc.SideFeed.Dosing_Amt.Unit_Index
        oTarget.SideFeed.Dosing_Amt.Unit = oSrc.SideFeed.Dosing_Amt.Unit
        oTarget.SideFeed.Dosing_Amt.CV = oSrc.SideFeed.Dosing_Amt.CV
        oTarget.SideFeed.Dosing_Chem.ID = oSrc.SideFeed.Dosing_Chem.ID
        oTarget.SideFeed.Dosing_Chem.RName = oSrc.SideFeed.Dosing_Chem.RName
        oTarget.SideFeed.DegasData = oSrc.SideFeed.DegasData
        oTarget.SideFeed.DegasOption = oSrc.SideFeed.DegasOption
        oTarget.RecircFrom = oSrc.RecircFrom
        oTarget.RecircOption = oSrc.RecircOption
        oTarget.StageRecirc = oSrc.StageRecirc
        oTarget.TotalArea.Value = oSrc.TotalArea.Value
        oTarget.TotalArea.CV = oSrc.TotalArea.CV
        oTarget.TotalArea.Unit_Index = oSrc.TotalArea.Unit_Index
        oTarget.TotalArea.Unit = oSrc.TotalArea.Unit
        '---stages---
        For intIdx1 = 1 To oSrc.Stages.Count
            ' A new cStage is built on every pass through the loop, so each target stage is a
            ' separate object and is not shared with the source.
            Dim tStage As New cStage
            oTarget.Stages.Add(tStage, CStr(intIdx1))
            ' The source is read by the string form of the index, so its stages must be keyed "1"
            ' to Count; a gap in those keys raises an error, and the copy stops at that point.
            CpStages(oSrc.Stages(CStr(intIdx1)), oTarget.Stages(CStr(intIdx1)))
        Next
        '----Waters----
        priCpWaters(oSrc.Concentrate_Stream, oTarget.Concentrate_Stream)
        priCpWaters(oSrc.feed_stream, oTarget.feed_stream)
        priCpWaters(oSrc.permeate_stream, oTarget.permeate_stream)
        ' Recovery and permeate flow are set after priCpWaters has run, so these values replace
        ' whatever the stream copy wrote.
        oTarget.Recovery = oSrc.Recovery
        oTarget.permeate_stream.Flow.Value = oSrc.permeate_stream.Flow.Value
        ' With a positive recovery, feed is rebuilt from permeate; for example, permeate 75 and
        ' recovery 0.75 give feed 100 in the target, whatever the source feed flow was.
        If oTarget.Recovery > 0 Then
            oTarget.feed_stream.Flow.Value = oSrc.permeate_stream.Flow.Value / oTarget.Recovery
        Else
            ' With a recovery of zero or less, the source feed flow is kept, and recovery is
            ' derived only when that feed is positive; for example, feed 80 and permeate 60 give
            ' recovery 0.75. A zero feed leaves recovery as copied, which avoids dividing by zero.
            oTarget.feed_stream.Flow.Value = oSrc.feed_stream.Flow.Value
            If oTarget.feed_stream.Flow.Value > 0 Then
                oTarget.Recovery = oTarget.permeate_stream.Flow.Value / oTarget.feed_stream.Flow.Value
            End If
        End If
        ' Concentrate flow is the target pass's feed flow less the permeate flow copied above,
        ' e.g. feed 100 and permeate 75 give concentrate 25.
        oTarget.Concentrate_Stream.Flow.Value = oTarget.feed_stream.Flow.Value - oTarget.permeate_stream.Flow.Value
        ' Leaves before the EH label so that a normal run does not reach the error handler.
        Exit Sub
EH:
        EH.LogError(Err, "modRosaMain:CpSysPasses")
    End Sub
    ''' <summary>
    ''' Copies one stage. Only the source's first pressure vessel is reproduced, under key "1",
    ''' while Num_PVs carries the vessel count across.
    ''' </summary>
    Private Sub CpStages(ByRef oSrc As cStage, ByRef oTarget As cStage)
        On Error GoTo EH
        Dim tPV As New cPV
        '---------------------
        oTarget.BoosterPump.ID = oSrc.BoosterPump.ID
        oTarget.BackPressure.ID = oSrc.BackPressure.ID
        oTarget.RecircleFrom = oSrc.RecircleFrom
        oTarget.RecircleRatio = oSrc.RecircleRatio
        oTarget.ID = oSrc.ID
        oTarget.Stage_Name = oSrc.Stage_Name
        oTarget.BoosterPump.Pressure.Unit_Index = oSrc.BoosterPump.Pressure.Unit_Index
        oTarget.BoosterPump.Pressure.Unit = oSrc.BoosterPump.Pressure.Unit
        oTarget.BoosterPump.Pressure.CV = oSrc.BoosterPump.Pressure.CV
        oTarget.BoosterPump.Pressure.Value = oSrc.BoosterPump.Pressure.Value
        oTarget.BoosterPump.Efficiency = oSrc.BoosterPump.Efficiency
        oTarget.BackPressure.Unit_Index = oSrc.BackPressure.Unit_Index
        oTarget.BackPressure.Unit = oSrc.BackPressure.Unit
        oTarget.BackPressure.CV = oSrc.BackPressure.CV
        oTarget.BackPressure.Value = oSrc.BackPressure.Value
        oTarget.PressDropInPlumbing.CV = oSrc.PressDropInPlumbing.CV
        oTarget.PressDropInPlumbing.Unit = oSrc.PressDropInPlumbing.Unit
        oTarget.PressDropInPlumbing.Unit_Index = oSrc.PressDropInPlumbing.Unit_Index
        oTarget.PressDropInPlumbing.Value = oSrc.PressDropInPlumbing.Value
        oTarget.Concentrate_Stream.Flow.Unit_Index = oSrc.Concentrate_Stream.Flow.Unit_Index
        oTarget.Concentrate_Stream.Flow.Unit = oSrc.Concentrate_Stream.Flow.Unit
        oTarget.permeate_stream.Flow.Unit_Index = oSrc.permeate_stream.Flow.Unit_Index
        oTarget.permeate_stream.Flow.Unit = oSrc.permeate_stream.Flow.Unit
        oTarget.feed_stream.Flow.Unit_Index = oSrc.feed_stream.Flow.Unit_Index
        oTarget.feed_stream.Flow.Unit = oSrc.feed_stream.Flow.Unit
        ' The target must not already hold a vessel under key "1" when this Add runs.
        oTarget.PressureVessels.Add(tPV, "1")
        ' Item 1 is read by index on both sides, with water copying turned on, so the vessel's
        ' streams and its elements' streams are copied as well.
        CpPVs(oSrc.PressureVessels(1), oTarget.PressureVessels(1), True)
        oTarget.Num_PVs = oSrc.Num_PVs
        '---waters---
        priCpWaters(oSrc.RecircleStream, oTarget.RecircleStream)
        ' The stage streams are copied after the flow unit fields above; anything priCpWaters
        ' writes to the flows replaces those earlier assignments.
        priCpWaters(oSrc.Concentrate_Stream, oTarget.Concentrate_Stream)
        priCpWaters(oSrc.feed_stream, oTarget.feed_stream)
        priCpWaters(oSrc.permeate_stream, oTarget.permeate_stream)
        Exit Sub
EH:
        EH.LogError(Err, "modRosaMain:priCpStages")
    End Sub
    ''' <summary>
    ''' Copies a vessel's identity and placement, then rebuilds its element list. When blnCpWater is
    ''' False, the vessel's own streams are left untouched, but its elements still receive their
    ''' streams.
    ''' </summary>
    Public Sub CpPVs(ByRef oSrc As cPV, ByRef oTarget As cPV, Optional ByVal blnCpWater As Boolean = True)
        On Error GoTo EH
        Dim intIdx1 As Short
        '--------------------
        oTarget.Control_ID = oSrc.Control_ID
        oTarget.Coordinate = oSrc.Coordinate
        oTarget.ID = oSrc.ID
        oTarget.pos = oSrc.pos
        oTarget.PV_Name = oSrc.PV_Name
        '--elements--
        For intIdx1 = 1 To oSrc.Elements.Count
            ' Each element gets a fresh cElement, added under the string key of its position,
            ' before CpElements fills it.
            Dim tElement As New cElement
            oTarget.Elements.Add(tElement, CStr(intIdx1))
            ' Water copying is always requested for elements here, whatever blnCpWater says for
            ' the vessel.
            CpElements("CpPVs", oSrc.Elements.Item(intIdx1), oTarget.Elements.Item(intIdx1), True)
        Next
        '---water---
        If blnCpWater Then
            ' The three vessel streams are copied only on request, so a caller can clone the
            ' vessel's geometry and its elements without replacing the target's water data.
            priCpWaters(oSrc.Concentrate_Stream, oTarget.Concentrate_Stream)
            priCpWaters(oSrc.feed_stream, oTarget.feed_stream)
            priCpWaters(oSrc.permeate_stream, oTarget.permeate_stream)
        End If
        Exit Sub
EH:
        EH.LogError(Err, "modRosaMain:CpPVs")
    End Sub
    ''' <summary>
    ''' Copies one element's hydraulic geometry, pressure-drop and polarization coefficients,
    ''' fitting IDs and lengths, and product names, then delegates the membrane to CpMembrane. The
    ''' streams are copied only when blnCpWater is True.
    ''' </summary>
    Public Sub CpElements(ByVal sFrom As String, ByRef oSrc As cElement, ByRef oTarget As cElement, Optional ByVal blnCpWater As Boolean = True)
        On Error GoTo EH
        'sFrom---String for debugging lines from "HYSYS" or "PUMP"
        oTarget.brineThickness.Value = oSrc.brineThickness.Value
        oTarget.brineThickness.Unit_Index = oSrc.brineThickness.Unit_Index
        oTarget.ByPassFlowFactor = oSrc.ByPassFlowFactor
        oTarget.Control_ID = oSrc.Control_ID
        oTarget.Coordinate.Height = oSrc.Coordinate.Height
        oTarget.Coordinate.Left_Renamed = oSrc.Coordinate.Left_Renamed
        oTarget.Coordinate.Top = oSrc.Coordinate.Top
        oTarget.Coordinate.Width = oSrc.Coordinate.Width
        oTarget.pos.Height = oSrc.pos.Height
        oTarget.pos.Left_Renamed = oSrc.pos.Left_Renamed
        oTarget.pos.Top = oSrc.pos.Top
        oTarget.pos.Width = oSrc.pos.Width
        oTarget.Diff_Pressure_Coefficient = oSrc.Diff_Pressure_Coefficient
        oTarget.Diff_Pressure_Exponent = oSrc.Diff_Pressure_Exponent
        oTarget.Effective_Surface_Area.Value = oSrc.Effective_Surface_Area.Value
        oTarget.Effective_Surface_Area.Unit_Index = oSrc.Effective_Surface_Area.Unit_Index
        oTarget.Ele_Type = oSrc.Ele_Type
        oTarget.Hydraulic_Diameter.Value = oSrc.Hydraulic_Diameter.Value
        oTarget.Hydraulic_Diameter.Unit_Index = oSrc.Hydraulic_Diameter.Unit_Index
        oTarget.ID = oSrc.ID
        oTarget.Leaf_Length.Value = oSrc.Leaf_Length.Value
        oTarget.Leaf_Length.Unit_Index = oSrc.Leaf_Length.Unit_Index
        oTarget.pathLength.Value = oSrc.pathLength.Value
        oTarget.pathLength.Unit_Index = oSrc.pathLength.Unit_Index
        oTarget.PolarizationCoefficient = oSrc.PolarizationCoefficient
        oTarget.PolarizationExponent = oSrc.PolarizationExponent
        ' The membrane is copied in the middle of the scalar fields; if it fails, the handler
        ' exits and the fields after this call are not copied.
        CpMembrane(oSrc.Membrane, oTarget.Membrane)
        oTarget.PressDropCoefficient = oSrc.PressDropCoefficient
        oTarget.PressDropExponent = oSrc.PressDropExponent
        oTarget.pressure_limit.Value = oSrc.pressure_limit.Value
        oTarget.pressure_limit.Unit_Index = oSrc.pressure_limit.Unit_Index
        oTarget.ProdName = oSrc.ProdName
        oTarget.sBaseProduct = oSrc.sBaseProduct
        oTarget.AdapterID = oSrc.AdapterID
        oTarget.AdapterLength = oSrc.AdapterLength
        oTarget.AvgLengthFactor = oSrc.AvgLengthFactor
        oTarget.PWTID = oSrc.PWTID
        oTarget.PWTLength = oSrc.PWTLength
        oTarget.InterConnID = oSrc.InterConnID
        oTarget.InterConnLength = oSrc.InterConnLength
        oTarget.PermOutletID = oSrc.PermOutletID
        '---water---
        If blnCpWater Then
            priCpWaters(oSrc.Concentrate_Stream, oTarget.Concentrate_Stream)
            priCpWaters(oSrc.feed_stream, oTarget.feed_stream)
            priCpWaters(oSrc.permeate_stream, oTarget.permeate_stream)
        End If
        Exit Sub
EH:
        EH.LogError(Err, "modRosaMain:CpElements")
    End Sub
    ''' <summary>
    ''' Copies the membrane's scalar and correction factors, then replaces each of the three B-value
    ''' collections in the target with copies of the source entries.
    ''' </summary>
    Public Sub CpMembrane(ByRef oSrc As cMembrane, ByRef oTarget As cMembrane)
        On Error GoTo EH
        '---------------
        oTarget.A_value.Value = oSrc.A_value.Value
        oTarget.A_value.Unit_Index = oSrc.A_value.Unit_Index
        oTarget.CaIndex = oSrc.CaIndex
        oTarget.fouling_factor = oSrc.fouling_factor
        oTarget.ID = oSrc.ID
        oTarget.initial_performance_factor = oSrc.initial_performance_factor
        oTarget.leakage_factor = oSrc.leakage_factor
        oTarget.MgIndex = oSrc.MgIndex
        oTarget.MType = oSrc.MType
        oTarget.MTypeCode = oSrc.MTypeCode
        oTarget.NaIndex = oSrc.NaIndex
        oTarget.dPercentPolySulfoneSolids = oSrc.dPercentPolySulfoneSolids
        oTarget.pressure_limit = oSrc.pressure_limit
        oTarget.A_TCF_Factor_Lo = oSrc.A_TCF_Factor_Lo
        oTarget.A_TCF_Factor_Hi = oSrc.A_TCF_Factor_Hi
        oTarget.B_TCF_Factor_Lo = oSrc.B_TCF_Factor_Lo
        oTarget.B_TCF_Factor_Hi = oSrc.B_TCF_Factor_Hi
        oTarget.BVal_pH_CO_A = oSrc.BVal_pH_CO_A
        oTarget.BVal_pH_CO_B = oSrc.BVal_pH_CO_B
        oTarget.BVal_pH_CO_C = oSrc.BVal_pH_CO_C
        oTarget.BVal_pH_CO_D = oSrc.BVal_pH_CO_D
        oTarget.BVal_pH_CO_E = oSrc.BVal_pH_CO_E
        oTarget.BVal_pH_CO_F = oSrc.BVal_pH_CO_F
        oTarget.BVal_pH_CO_G = oSrc.BVal_pH_CO_G
        oTarget.BVal_pH_CO_CalcType = oSrc.BVal_pH_CO_CalcType
        ' Each collection is cleared and refilled, not merged, so the target ends up with exactly
        ' the source's entries for the Ca, Mg and Na streams.
        priCpBVals(oSrc.B_value_Ca_stream, oTarget.B_value_Ca_stream)
        priCpBVals(oSrc.B_value_Mg_stream, oTarget.B_value_Mg_stream)
        priCpBVals(oSrc.B_value_Na_stream, oTarget.B_value_Na_stream)
        Exit Sub
EH:
        EH.LogError(Err, "modRosaMain:CpMembrane")
    End Sub

    ''' <summary>
    ''' Empties oTarget and fills it with newly built cBValue objects holding the source's ID,
    ''' quantity and component data, keyed "1" to Count.
    ''' </summary>
    Private Sub priCpBVals(ByRef oSrc As colBValues, ByRef oTarget As colBValues)
        On Error GoTo EH
        '-------------
        Dim intIdx1 As Short
        Dim oBVal As cBValue
        '---delete all of the components in oTarget---
        For intIdx1 = oTarget.Count To 1 Step -1
            ' Removing from Count down to 1 keeps the remaining indices valid; counting upward
            ' would shift the items after each removal and skip half of them.
            oTarget.Remove(intIdx1)
        Next
        '---copy BVals from oSrc to oTarget---
        For intIdx1 = 1 To oSrc.Count
            ' A new object for every entry means the target collection holds no cBValue from the
            ' source; the source is again read by string key, so its keys must run "1" to Count.
            oBVal = New cBValue
            oBVal.ID = oSrc.Item(CStr(intIdx1)).ID
            oBVal.Qty.Value = oSrc.Item(CStr(intIdx1)).Qty.Value
            oBVal.Qty.Unit_Index = oSrc.Item(CStr(intIdx1)).Qty.Unit_Index
            oBVal.Component.C_Name = oSrc.Item(CStr(intIdx1)).Component.C_Name
            oBVal.Component.Charge = oSrc.Item(CStr(intIdx1)).Component.Charge
            oBVal.Component.DiffusionCnst = oSrc.Item(CStr(intIdx1)).Component.DiffusionCnst
            oBVal.Component.ID = oSrc.Item(CStr(intIdx1)).Component.ID
            oBVal.Component.Short_Name = oSrc.Item(CStr(intIdx1)).Component.Short_Name
            oBVal.Component.WM.Value = oSrc.Item(CStr(intIdx1)).Component.WM.Value
            oBVal.Component.WM.Unit_Index = oSrc.Item(CStr(intIdx1)).Component.WM.Unit_Index
            oBVal.Component.WM.CV = oSrc.Item(CStr(intIdx1)).Component.WM.CV
            ' Adds the filled entry under the same key it was read from, so the two collections
            ' have matching keys.
            oTarget.Add(oBVal, CStr(intIdx1))
        Next
        Exit Sub
EH:
        EH.LogError(Err, "modRosaMain:priCpBVals")
    End Sub
    ''' <summary>
    ''' Copies a splitter's feed source and two outlet destinations, together with the three
    ''' matching streams.
    ''' </summary>
    Private Sub priCpDivergence(ByRef oSrc As cDivergence, ByRef oTarget As cDivergence)
        On Error GoTo EH
        '===============
        oTarget.Control_ID = oSrc.Control_ID
        oTarget.Coordinate = oSrc.Coordinate
        oTarget.Feed_source_Idx = oSrc.Feed_source_Idx
        oTarget.Feed_source_type = oSrc.Feed_source_type
        oTarget.ID = oSrc.ID
        oTarget.pos = oSrc.pos
        oTarget.Out1_Destination_Idx = oSrc.Out1_Destination_Idx
        oTarget.Out1_Destination_type = oSrc.Out1_Destination_type
        oTarget.Out2_Destination_Idx = oSrc.Out2_Destination_Idx
        oTarget.Out2_Destination_type = oSrc.Out2_Destination_type
        priCpWaters(oSrc.feed_stream, oTarget.feed_stream)
        priCpWaters(oSrc.Out1_Stream, oTarget.Out1_Stream)
        priCpWaters(oSrc.Out2_Stream, oTarget.Out2_Stream)
        Exit Sub
EH:
        EH.LogError(Err, "modRosaMain:priCpDivergence")
    End Sub
    ''' <summary>
    ''' Copies a junction's two feed sources and its outlet destination, with placement copied
    ''' member by member, then copies the two feed streams and the outlet stream.
    ''' </summary>
    Private Sub priCpConvergence(ByRef oSrc As cConvergence, ByRef oTarget As cConvergence)
        On Error GoTo EH
        '===============
        oTarget.Control_ID = oSrc.Control_ID
        oTarget.Coordinate.Left_Renamed = oSrc.Coordinate.Left_Renamed
        oTarget.Coordinate.Top = oSrc.Coordinate.Top
        oTarget.Coordinate.Height = oSrc.Coordinate.Height
        oTarget.Coordinate.Width = oSrc.Coordinate.Width
        oTarget.Feed1_source_Idx = oSrc.Feed1_source_Idx
        oTarget.Feed1_source_type = oSrc.Feed1_source_type
        oTarget.Feed2_source_Idx = oSrc.Feed2_source_Idx
        oTarget.Feed2_source_type = oSrc.Feed2_source_type
        oTarget.ID = oSrc.ID
        oTarget.pos.Left_Renamed = oSrc.pos.Left_Renamed
        oTarget.pos.Height = oSrc.pos.Height
        oTarget.pos.Top = oSrc.pos.Top
        oTarget.pos.Width = oSrc.pos.Width
        oTarget.Out_Destination_Idx = oSrc.Out_Destination_Idx
        oTarget.Out_Destination_type = oSrc.Out_Destination_type
        priCpWaters(oSrc.Feed1_Stream, oTarget.Feed1_Stream)
        priCpWaters(oSrc.Feed2_Stream, oTarget.Feed2_Stream)
        priCpWaters(oSrc.Out_Stream, oTarget.Out_Stream)
        Exit Sub
EH:
        EH.LogError(Err, "modRosaMain:priCpConvergence")
    End Sub
    ''' <summary>
    ''' Routes every stream copy in this module through one place.
    ''' </summary>
    Private Sub priCpWaters(ByRef oSrc As cWater, ByRef oTarget As cWater)
        ' A target stream that does not exist is skipped without raising an error; the source is
        ' not checked here.
        If oTarget Is Nothing Then Exit Sub
        Dim oP As New cROSAProjItem
        ' A throwaway cROSAProjItem is created only to reach CpWaterData; the third argument is
        ' passed as False on every call.
        oP.CpWaterData(oSrc, oTarget, False)
    End Sub
    ''' <summary>
    ''' Closes the gap in feed numbers after a feed is taken out. Every feed numbered above
    ''' intCurNum moves down by one; for example, with feeds 1 to 4 and intCurNum 2, feeds 3 and 4
    ''' become 2 and 3. Feeds at or below intCurNum are left as they are.
    ''' </summary>
    Public Sub ResetFeedNum(ByRef oP As cROSAProjItem, ByRef intCurNum As Short)
        Dim i As Short
        For i = 1 To oP.WaterFeeds.Count
            ' The comparison is strictly greater than, so a feed still carrying intCurNum keeps
            ' its number.
            If oP.WaterFeeds.Item(i).FeedNum > intCurNum Then
                oP.WaterFeeds.Item(i).FeedNum = oP.WaterFeeds.Item(i).FeedNum - 1
            End If
        Next i
    End Sub

#Region "New Folder Creation"
    ''' <summary>
    ''' Returns the documents folder path, falling back to a Data folder under the application's
    ''' startup path in the non-OK branches.
    ''' </summary>
    Public Function FindProjectFileDirectory() As String
        ' This function returns the full path to the My Documents folder,
        '    creating it if it does not exist:
        Dim nReturnVal As Integer
        ' The function's return value starts out as an empty string, so this block runs on every
        ' call.
        If FindProjectFileDirectory = "" Then
            Const CSIDL_PERSONAL As Integer = 5
            Const CSIDL_FLAG_CREATE As Integer = &H8000

            ' Receives special folder:
            Const SHGFP_TYPE_CURRENT As Integer = 0

            Const S_OK As Integer = 0
            Const S_FALSE As Integer = 1

            Dim sBuffer As String = New String(Chr(0), 260)
            ' The shell's SHGetFolderPath is there on Windows only: the framework gives the same
            ' folder, created if it is missing (CSIDL_FLAG_CREATE), on every system.
            sBuffer = Environment.GetFolderPath(Environment.SpecialFolder.Personal, Environment.SpecialFolderOption.Create) & vbNullChar
            nReturnVal = S_OK
            Select Case nReturnVal
                Case S_OK
                    ' The null character appended to sBuffer marks the end of the path, and Left
                    ' cuts just before it; for example, "C:\Docs" plus a null gives InStr 8 and a
                    ' seven-character result. If GetFolderPath returns an empty string, InStr is 1
                    ' and the function returns an empty string.
                    FindProjectFileDirectory = Left(sBuffer, InStr(1, sBuffer, vbNullChar) - 1)
                Case S_FALSE
                    MsgBox("The My Documents folder did not exist and was created automatically." _
                        , MsgBoxStyle.Information, gstrROSAVersion)
                    ' The fallback is the Data subfolder of the directory the application started
                    ' from.
                    FindProjectFileDirectory = Application.StartupPath & "\Data"
                Case E_INVALIDARG
                    MsgBox("Error in FindProjectFileDirectory: An invalid folder ID was specified", _
                        MsgBoxStyle.Critical, gstrROSAVersion)
                    FindProjectFileDirectory = Application.StartupPath & "\Data"
            End Select
        End If
    End Function
#End Region

End Module
