' Builds and edits the pass and stage tree of an RO system model, converts its pressure values
' between units, and formats numbers and text for display. AddPass2System calls AddStage2Pass, so
' a new pass always has stage "1" holding PV "1" and element 1 before its plumbing drop, fouling
' factor and pump set point are filled in. Passes and stages live in collections keyed "1", "2", …
' in add order, and the code reads them both by key and by integer position, so the keys and
' positions must stay in step. RmPassInSystem and RmStageinPass only trim from the end, and
' RmStageinPass rewires the convergence and divergence links that referred to the removed stage.
' The public editing functions report failure by returning Err.Description.
Option Explicit On

Imports System.IO
Imports System.Windows.Forms
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Xml
Imports System.ComponentModel
Imports System.Collections.Generic
Imports RosaCalcEngine

Partial Module RosaMain

    ''' <summary>
    ''' Appends a new pass to oSys with one stage built from strProdName. A later pass inherits its
    ''' units and recovery from the current last pass and takes that pass's permeate as its feed.
    ''' The first pass takes its feed and recovery from the system. Afterwards the system permeate
    ''' flow and recovery are recomputed. On error the result is the error text; otherwise it is
    ''' left unset.
    ''' </summary>
    Public Function AddPass2System(ByVal oSys As cROSASys, ByVal strProdName As String) As String

        Dim intLast As Integer
        Dim oP As New cSystemPass
        On Error GoTo Err_Hand

        ' intLast is both the integer position of the current last pass, used with
        ' oSys.Passes(intLast), and the base for the new pass's ID and collection key.
        intLast = oSys.Passes.Count
        ' Each stream of the new pass is loaded with impurity data from the config database before
        ' any of its values are set.
        goRosa.GetWaterImpurityDataXML(oP.feed_stream, goConfigDB)
        goRosa.GetWaterImpurityDataXML(oP.Concentrate_Stream, goConfigDB)
        goRosa.GetWaterImpurityDataXML(oP.permeate_stream, goConfigDB)

        ' A later pass copies the last pass's units for pressure, TDS, flow and area, so its
        ' values display alongside the earlier passes without conversion.
        If intLast > 0 Then
            oP.ExitPressure.Unit_Index = oSys.Passes(intLast).ExitPressure.Unit_Index
            oP.ExitPressure.Unit = oSys.Passes(intLast).ExitPressure.Unit

            oP.feed_stream.TDS.Unit_Index = oSys.Passes(intLast).feed_stream.TDS.Unit_Index
            oP.feed_stream.TDS.Unit = oSys.Passes(intLast).feed_stream.TDS.Unit

            oP.permeate_stream.TDS.Unit_Index = oSys.Passes(intLast).permeate_stream.TDS.Unit_Index
            oP.permeate_stream.TDS.Unit = oSys.Passes(intLast).permeate_stream.TDS.Unit

            oP.Concentrate_Stream.TDS.Unit_Index = oSys.Passes(intLast).Concentrate_Stream.TDS.Unit_Index
            oP.Concentrate_Stream.TDS.Unit = oSys.Passes(intLast).Concentrate_Stream.TDS.Unit

            oP.Pump.Pressure.Unit = oSys.Passes(intLast).Pump.Pressure.Unit
            oP.Pump.Pressure.Unit_Index = oSys.Passes(intLast).Pump.Pressure.Unit_Index
            oP.Pump.Pressure.CV = oSys.Passes(intLast).Pump.Pressure.CV
            ' The pump pressure value is not copied: the new pass starts at a tiny nonzero
            ' pressure and keeps only the unit and CV of the last pass's pump.
            oP.Pump.Pressure.Value = 0.000001

            oP.Pump.Set_Point.Unit = oSys.Passes(intLast).Pump.Set_Point.Unit
            oP.Pump.Set_Point.Unit_Index = oSys.Passes(intLast).Pump.Set_Point.Unit_Index
            oP.Pump.Set_Point.CV = oSys.Passes(intLast).Pump.Set_Point.CV

            oP.Recovery = oSys.Passes(intLast).Recovery

            oP.ID = CShort(intLast + 1)
            ' PassNum follows the last pass's PassNum rather than the collection count. For
            ' example, if the last pass has PassNum 2, the new pass becomes "Pass 3".
            oP.PassNum = CShort(oSys.Passes(intLast).PassNum + 1)
            oP.Pass_Name = "Pass " & CStr(oP.PassNum)
            oP.SideStream = 0

            ' For pass numbers above 1, the feed water type becomes the first entry of
            ' goWaterType, as returned by GetDescName.
            If oP.PassNum > 1 Then oP.feed_stream.Water_Type = goRosa.GetDescName(goWaterType, 1)

            ' Passes are chained in series, so the last pass's permeate is this pass's feed.
            oP.feed_stream.Flow.Value = oSys.Passes(intLast).permeate_stream.Flow.Value
            oP.feed_stream.Flow.Unit_Index = oSys.Passes(intLast).feed_stream.Flow.Unit_Index
            oP.permeate_stream.Flow.Unit_Index = oSys.Passes(intLast).permeate_stream.Flow.Unit_Index
            oP.Concentrate_Stream.Flow.Unit_Index = oSys.Passes(intLast).Concentrate_Stream.Flow.Unit_Index
            oP.feed_stream.Flow.Unit = oSys.Passes(intLast).feed_stream.Flow.Unit
            oP.permeate_stream.Flow.Unit = oSys.Passes(intLast).permeate_stream.Flow.Unit
            oP.Concentrate_Stream.Flow.Unit = oSys.Passes(intLast).Concentrate_Stream.Flow.Unit
            oP.TotalArea.Unit = oSys.Passes(intLast).TotalArea.Unit
            oP.TotalArea.Unit_Index = oSys.Passes(intLast).TotalArea.Unit_Index

            ' Flows are split by the copied recovery. For example, a feed of 100 at recovery 0.85
            ' gives a permeate of 85 and a concentrate of 15.
            oP.permeate_stream.Flow.Value = oP.feed_stream.Flow.Value * oP.Recovery
            oP.Concentrate_Stream.Flow.Value = oP.feed_stream.Flow.Value * (1 - oP.Recovery)
        Else
            ' The first pass takes the system feed flow and recovery, and all three TDS units
            ' follow the system feed. Its concentrate flow is not set here.
            oP.ID = 1
            oP.PassNum = 1
            oP.Pass_Name = "Pass " & CStr(oP.PassNum)
            oP.feed_stream.Flow.Value = oSys.feed_stream.Flow.Value

            oP.feed_stream.TDS.Unit_Index = oSys.feed_stream.TDS.Unit_Index
            oP.feed_stream.TDS.Unit = oSys.feed_stream.TDS.Unit

            oP.permeate_stream.TDS.Unit_Index = oSys.feed_stream.TDS.Unit_Index
            oP.permeate_stream.TDS.Unit = oSys.feed_stream.TDS.Unit

            oP.Concentrate_Stream.TDS.Unit_Index = oSys.feed_stream.TDS.Unit_Index
            oP.Concentrate_Stream.TDS.Unit = oSys.feed_stream.TDS.Unit

            oP.Recovery = oSys.Recovery
            oP.permeate_stream.Flow.Value = oSys.feed_stream.Flow.Value * oP.Recovery
        End If

        ' The stage must exist before Stages("1") is read below. The error text that AddStage2Pass
        ' returns is not checked here.
        AddStage2Pass(oP, strProdName)

        ' ConvertUnit takes target unit, quantity type, value, source unit and caller. Here a
        ' plumbing drop of 5 in unit index 1 is expressed in the new pass's exit-pressure
        ' unit, which was copied from the last pass when there is one.
        oP.Stages("1").PressDropInPlumbing.Value = goRosa.ConvertUnit(oP.ExitPressure.Unit_Index, cROSAMain.QtyType.PressureUnit, 5, 1, "AddPass2System")
        ' The plumbing drop keeps the exit-pressure unit, so its value and unit agree.
        oP.Stages("1").PressDropInPlumbing.Unit_Index = oP.ExitPressure.Unit_Index
        oP.Stages("1").PressDropInPlumbing.Unit = oP.ExitPressure.Unit

        ' The pass fouling factor comes from the first element's membrane, which
        ' AssignElementDataXML filled in for the chosen product.
        oP.fouling_factor = oP.Stages("1").PressureVessels("1").Elements.Item(1).Membrane.fouling_factor

        ' The pump set point is calculated once the stage and the recovery are in place, and
        ' before the pass joins the system.
        oP.CalcPumpSetPoint()
        ' The key equals the new pass's position, which keeps key lookup and positional lookup
        ' pointing at the same pass.
        oSys.Passes.Add(oP, CStr(intLast + 1))
        ' The system permeate is the newest pass's permeate. For example, a system feed of 100 and
        ' a pass permeate of 72 give a recovery of 0.72. With a zero feed the old recovery is
        ' kept.
        oSys.permeate_stream.Flow.Value = oP.permeate_stream.Flow.Value
        If oSys.feed_stream.Flow.Value > 0 Then
            oSys.Recovery = oSys.permeate_stream.Flow.Value / oSys.feed_stream.Flow.Value
        End If
    Exit_Function:
        Exit Function
' Returns the error text without logging it, unlike AddStage2Pass.
Err_Hand:
        AddPass2System = Err.Description
        Resume Exit_Function
    End Function

    ''' <summary>
    ''' Builds an element, then a PV, then a stage, each with impurity data, and appends the stage
    ''' to oPass. A stage after the first is copied from the last stage and fed by its concentrate.
    ''' The first stage gets default names and one PV. Pressure and flow units always follow oPass's
    ''' pump and streams. Errors are logged and returned as text.
    ''' </summary>
    Public Function AddStage2Pass(ByRef oPass As cSystemPass, ByVal strProdName As String) As String
        Dim intCnt, intLast As Short
        On Error GoTo Err_Hand
        Dim oE As New cElement
        Dim oPV As cPV
        Dim oS As cStage

        goRosa.GetWaterImpurityDataXML(oE.Concentrate_Stream, goConfigDB)
        goRosa.GetWaterImpurityDataXML(oE.permeate_stream, goConfigDB)
        goRosa.GetWaterImpurityDataXML(oE.feed_stream, goConfigDB)

        oE.ID = 1

        oE.ProdName = strProdName
        ' Fills the element's data for the product name; this is the data AddPass2System later
        ' reads as the fouling factor.
        AssignElementDataXML(oE)

        oPV = New cPV
        goRosa.GetWaterImpurityDataXML(oPV.Concentrate_Stream, goConfigDB)
        goRosa.GetWaterImpurityDataXML(oPV.permeate_stream, goConfigDB)
        goRosa.GetWaterImpurityDataXML(oPV.feed_stream, goConfigDB)
        oPV.Elements.Add(oE, "1")

        oS = New cStage
        goRosa.GetWaterImpurityDataXML(oS.Concentrate_Stream, goConfigDB)
        goRosa.GetWaterImpurityDataXML(oS.permeate_stream, goConfigDB)
        goRosa.GetWaterImpurityDataXML(oS.feed_stream, goConfigDB)
        oS.PressureVessels.Add(oPV, "1")

        ' The stage count serves as the last stage's position and as the base for the new stage's
        ' ID and key.
        intLast = CShort(oPass.Stages.Count)

        If intLast > 0 Then
            ' Copies the settings of the current last stage into the new one; the ID, name and
            ' feed source are then overwritten below.
            CpStages(oPass.Stages.Item(intLast), oS)
            oS.ID = CShort(intLast + 1)
            ' Any stage that recirculated from the old last stage now recirculates from the new
            ' one. For example, with two stages where stage 1 has RecircleFrom 2, stage 1 gets
            ' RecircleFrom 3.
            For intCnt = 1 To oPass.Stages.Count
                If oPass.Stages.Item(CStr(intCnt)).RecircleFrom = intLast Then
                    oPass.Stages.Item(CStr(intCnt)).RecircleFrom = CShort(intLast + 1)
                End If
            Next intCnt

            oS.Stage_Name = "Stage " & intLast + 1
            ' The new stage is fed in series by the concentrate of the previous last stage, found
            ' by its key.
            oS.Feed_source_type = STAGE_CONCENTRATE_OUTPUT
            oS.Feed_source_Idx = oPass.Stages.Item(CStr(intLast)).ID
        Else
            ' The first stage and its single PV get ID 1 and the names "Stage 1" and "PV 1".
            oS.ID = 1
            oS.Stage_Name = "Stage " & oS.ID

            oS.PressureVessels.Item(1).ID = 1
            oS.PressureVessels.Item(1).PV_Name = "PV " & oS.PressureVessels.Item(1).ID

            oS.Num_PVs = 1
        End If
        ' Back pressure and booster pressure use the pass pump's pressure unit and CV, while the
        ' recirculation flow uses the pump set point's unit and CV.
        oS.BackPressure.Unit_Index = oPass.Pump.Pressure.Unit_Index
        oS.BackPressure.Unit = oPass.Pump.Pressure.Unit
        oS.BackPressure.CV = oPass.Pump.Pressure.CV

        oS.BoosterPump.Pressure.Unit_Index = oPass.Pump.Pressure.Unit_Index
        oS.BoosterPump.Pressure.Unit = oPass.Pump.Pressure.Unit
        oS.BoosterPump.Pressure.CV = oPass.Pump.Pressure.CV

        oS.RecircleStream.Flow.Unit_Index = oPass.Pump.Set_Point.Unit_Index
        oS.RecircleStream.Flow.Unit = oPass.Pump.Set_Point.Unit
        oS.RecircleStream.Flow.CV = oPass.Pump.Set_Point.CV

        oS.Concentrate_Stream.Flow.Unit_Index = oPass.Concentrate_Stream.Flow.Unit_Index
        oS.Concentrate_Stream.Flow.Unit = oPass.Concentrate_Stream.Flow.Unit

        oS.feed_stream.Flow.Unit_Index = oPass.feed_stream.Flow.Unit_Index
        oS.feed_stream.Flow.Unit = oPass.feed_stream.Flow.Unit
        oS.feed_stream.Pressure.Unit_Index = oPass.feed_stream.Pressure.Unit_Index
        oS.feed_stream.Pressure.Unit = oPass.feed_stream.Pressure.Unit

        oS.permeate_stream.Flow.Unit_Index = oPass.permeate_stream.Flow.Unit_Index
        oS.permeate_stream.Flow.Unit = oPass.permeate_stream.Flow.Unit

        ' The key intLast + 1 equals the new stage's position, which the "1", "2", … lookups
        ' elsewhere rely on.
        oPass.Stages.Add(oS, CStr(intLast + 1))
    Exit_Function:
        Exit Function
Err_Hand:
        AddStage2Pass = Err.Description
        EH.LogError(Err, "modRosaMain:AddStage2Pass")
        Resume Exit_Function
    End Function

    ''' <summary>
    ''' Keeps passes 1 to intNum and removes every pass after it. Nothing is removed when intNum
    ''' exceeds the count or when there is only one pass. For example, with 4 passes and intNum 2,
    ''' passes 4 and 3 are removed. The system permeate then becomes the last remaining pass's
    ''' permeate, and the recovery is that permeate divided by pass 1's feed.
    ''' </summary>
    Public Function RmPassInSystem(ByRef oS As cROSASys, ByVal intNum As Short) As String
        Dim intCnt, intInx As Short
        On Error GoTo Err_Hand

        If intNum <= oS.Passes.Count And oS.Passes.Count > 1 Then
            intInx = CShort(oS.Passes.Count)
            ' Removal runs from the end so the positions still to be removed stay valid.
            For intCnt = intInx To intNum + 1 Step -1
                oS.Passes.Remove(intCnt)
            Next intCnt
            intInx = CShort(oS.Passes.Count)
            If intInx > 0 Then
                oS.permeate_stream.Flow.Value = oS.Passes.Item(intInx).permeate_stream.Flow.Value
                ' A zero first-pass feed leaves the system recovery unchanged.
                If oS.Passes.Item(1).feed_stream.Flow.Value > 0 Then
                    oS.Recovery = oS.Passes.Item(intInx).permeate_stream.Flow.Value / oS.Passes.Item(1).feed_stream.Flow.Value
                End If
            End If
        End If
    Exit_Function:
        Exit Function
Err_Hand:
        RmPassInSystem = Err.Description
        EH.LogError(Err, "modRosaMain:RmPassInSystem")
        Resume Exit_Function
    End Function

    ''' <summary>
    ''' Removes the stage only when intNum is the last stage; any other number returns a message. It
    ''' then clamps recirculation sources, passes the removed stage's concentrate route on to the
    ''' stages that fed it, and deletes any convergence or divergence attached to that stage,
    ''' relinking their neighbours.
    ''' </summary>
    Public Function RmStageinPass(ByRef oPass As cSystemPass, ByVal intNum As Short) As String
        Dim intCnt As Short
        Dim oS As cStage
        Dim oC As cConvergence
        Dim oD As cDivergence
        On Error GoTo Err_Hand

        If intNum = oPass.Stages.Count Then
            Dim blnFnd As Boolean
            oS = oPass.Stages(CStr(intNum))
            ' Removes by position. oS still holds the removed stage so its links can be read
            ' below.
            oPass.Stages.Remove(intNum)

            For intCnt = 1 To oPass.Stages.Count
                ' Recirculation sources past the new end are clamped to the new last stage. For
                ' example, after removing stage 3, a RecircleFrom of 3 becomes 2.
                If oPass.Stages.Item(CStr(intCnt)).RecircleFrom > oPass.Stages.Count Then
                    oPass.Stages.Item(CStr(intCnt)).RecircleFrom = CShort(oPass.Stages.Count)
                End If
            Next intCnt
            ' intNum was the old count, so it now becomes the position of the new last stage,
            ' which the divergence step below updates.
            If intNum > oPass.Stages.Count Then intNum = CShort(oPass.Stages.Count)

            ' This section is for cleaning up the concentrate stream containing two flows ( divergence)
            If oS.Concentrate_destination_type <> DIVERGENCE_FEED Then ' if stream was part of a divergence
                ' A stage whose concentrate fed the removed stage now sends its concentrate
                ' wherever the removed stage sent its own. This step is skipped when that route
                ' was a divergence feed.
                For intCnt = 1 To oPass.Stages.Count
                    If oPass.Stages.Item(CStr(intCnt)).Concentrate_Destination_Idx = oS.ID And oPass.Stages.Item(CStr(intCnt)).Concentrate_destination_type = STAGE_FEED Then
                        oPass.Stages.Item(CStr(intCnt)).Concentrate_destination_type = oS.Concentrate_destination_type
                        oPass.Stages.Item(CStr(intCnt)).Concentrate_Destination_Idx = oS.Concentrate_Destination_Idx
                    End If
                Next intCnt
            End If

            ' Finds the first convergence whose Feed2 is the removed stage's permeate and whose
            ' Feed1 is a stage permeate or a convergence output, then deletes it.
            blnFnd = False
            ' Concentrat out and feed1 of convergence
            For intCnt = 1 To oPass.Convergences.Count
                If (oPass.Convergences.Item(intCnt).Feed1_source_type = CONVERGENCE_OUTPUT Or oPass.Convergences.Item(intCnt).Feed1_source_type = STAGE_PERMEATE_OUTPUT) And (oPass.Convergences.Item(intCnt).Feed2_source_type = STAGE_PERMEATE_OUTPUT And oPass.Convergences.Item(intCnt).Feed2_source_Idx = oS.ID) Then
                    blnFnd = True
                End If
                If blnFnd Then
                    oC = oPass.Convergences.Item(intCnt)
                    oPass.Convergences.Remove(intCnt)
                    Exit For
                End If
            Next intCnt

            If blnFnd Then
                ' Concentrat out and feed1 of convergence
                blnFnd = False
                ' Whatever fed that convergence is redirected to its old output. This is an
                ' upstream convergence whose output went there, or else a stage whose permeate
                ' went into Feed1.
                For intCnt = 1 To oPass.Convergences.Count
                    If oPass.Convergences.Item(intCnt).Out_Destination_Idx = oC.ID And oPass.Convergences.Item(intCnt).Out_Destination_type = CONVERGENCE_OUTPUT Then
                        blnFnd = True
                        oPass.Convergences.Item(intCnt).Out_Destination_Idx = oC.Out_Destination_Idx
                        oPass.Convergences.Item(intCnt).Out_Destination_type = oC.Out_Destination_type
                        Exit For
                    End If
                Next intCnt

                If Not blnFnd Then
                    For intCnt = 1 To oPass.Stages.Count
                        If oPass.Stages.Item(CStr(intCnt)).permeate_destination_type = CONVERGENCE_FEED1 And oPass.Stages.Item(CStr(intCnt)).Permeate_Destination_Idx = oC.ID Then
                            oPass.Stages.Item(CStr(intCnt)).Permeate_Destination_Idx = oC.Out_Destination_Idx
                            oPass.Stages.Item(CStr(intCnt)).permeate_destination_type = oC.Out_Destination_type
                            Exit For
                        End If
                    Next intCnt
                End If
            End If

            blnFnd = False
            ' A divergence fed by the removed stage's concentrate is deleted, and the new last
            ' stage's concentrate takes over the divergence's Out2 destination.
            For intCnt = 1 To oPass.Divergences.Count
                If oPass.Divergences.Item(intCnt).Feed_source_type = STAGE_CONCENTRATE_OUTPUT And oPass.Divergences.Item(intCnt).Feed_source_Idx = oS.ID Then
                    oD = oPass.Divergences.Item(intCnt)
                    oPass.Divergences.Remove(intCnt)
                    oPass.Stages.Item(CStr(intNum)).Concentrate_destination_type = oD.Out2_Destination_type
                    oPass.Stages.Item(CStr(intNum)).Concentrate_Destination_Idx = oD.Out2_Destination_Idx
                    blnFnd = True
                    Exit For
                End If
            Next intCnt

            If blnFnd Then
                blnFnd = False
                ' feed1 and feed2 of connvergence
                For intCnt = 1 To oPass.Convergences.Count
                    If oPass.Convergences.Item(intCnt).Feed2_source_type = DIVERGENCE_OUTPUT1 And oPass.Convergences.Item(intCnt).Feed2_source_Idx = oD.ID Then
                        oC = oPass.Convergences.Item(intCnt)
                        oPass.Convergences.Remove(intCnt)
                        blnFnd = True
                        Exit For
                    End If
                Next intCnt

                If blnFnd Then
                    ' stage feed1
                    For intCnt = 1 To oPass.Stages.Count
                        If oPass.Stages.Item(CStr(intCnt)).Feed_source_Idx = oC.ID And oPass.Stages.Item(CStr(intCnt)).Feed_source_type = CONVERGENCE_OUTPUT Then
                            oPass.Stages.Item(CStr(intCnt)).Feed_source_Idx = oC.Feed1_source_Idx
                            oPass.Stages.Item(CStr(intCnt)).Feed_source_type = oC.Feed1_source_type
                        ElseIf oPass.Stages.Item(CStr(intCnt)).Concentrate_Destination_Idx = oC.ID And oPass.Stages.Item(CStr(intCnt)).Concentrate_destination_type = CONVERGENCE_FEED1 Then
                            oPass.Stages.Item(CStr(intCnt)).Concentrate_Destination_Idx = oC.Out_Destination_Idx
                            oPass.Stages.Item(CStr(intCnt)).Concentrate_destination_type = oC.Out_Destination_type
                        End If

                    Next intCnt
                End If
            End If
        Else
            RmStageinPass = "Only the last stage can be removed from this form."
        End If
    Exit_Function:
        Exit Function
' Returns the error text without logging; any changes made before the error stay.
Err_Hand:
        RmStageinPass = Err.Description
        Resume Exit_Function
    End Function

    ''' <summary>
    ''' Converts the system feed pressure, each pass's pump pressure, and each stage's back pressure
    ''' and booster pressure to unit intTo with the name sUnitName. When intFrom is negative, each
    ''' value is converted from its own stored unit; otherwise every value is treated as being in
    ''' intFrom. Errors are logged only, and values converted before the error keep their new units.
    ''' </summary>
    Public Sub ReCalcPressureOnUnit(ByRef o As cROSAProjItem, ByVal intFrom As Short, _
         ByVal intTo As Short, ByVal sUnitName As String)
        Dim dblPress, dblNewP As Double
        Dim intInx, iFrom, intP As Short
        ' convert the pupm and press vessel presure data
        On Error GoTo Err_Hand
        If intFrom < 0 Then
            iFrom = o.RO_System.feed_stream.Pressure.Unit_Index
        Else
            iFrom = intFrom
        End If

        ' A value is touched only when the source and target differ. With intFrom equal to intTo,
        ' nothing changes whatever the stored units are.
        If iFrom <> intTo Then
            dblPress = o.RO_System.feed_stream.Pressure.Value
            dblNewP = goRosa.ConvertUnit(intTo, cROSAMain.QtyType.PressureUnit, dblPress, iFrom, "modRosaMain:ReCalcPressureOnUnit")
            o.RO_System.feed_stream.Pressure.Value = dblNewP
            o.RO_System.feed_stream.Pressure.Unit_Index = intTo
            o.RO_System.feed_stream.Pressure.Unit = sUnitName
        End If
        For intInx = 1 To o.RO_System.Passes.Count
            If intFrom < 0 Then
                iFrom = o.RO_System.Passes.Item(intInx).Pump.Pressure.Unit_Index
            Else
                iFrom = intFrom
            End If

            If iFrom <> intTo Then
                dblPress = o.RO_System.Passes.Item(intInx).Pump.Pressure.Value
                dblNewP = goRosa.ConvertUnit(intTo, cROSAMain.QtyType.PressureUnit, dblPress, iFrom, "modRosaMain:ReCalcPressureOnUnit")
                o.RO_System.Passes.Item(intInx).Pump.Pressure.Value = dblNewP
                o.RO_System.Passes.Item(intInx).Pump.Pressure.Unit = sUnitName
                o.RO_System.Passes.Item(intInx).Pump.Pressure.Unit_Index = intTo
            End If

            For intP = 1 To o.RO_System.Passes.Item(intInx).Stages.Count
                If intFrom < 0 Then
                    iFrom = o.RO_System.Passes.Item(intInx).Stages.Item(CStr(intP)).BackPressure.Unit_Index
                Else
                    iFrom = intFrom
                End If

                If iFrom <> intTo Then
                    dblPress = o.RO_System.Passes.Item(intInx).Stages.Item(CStr(intP)).BackPressure.Value
                    dblNewP = goRosa.ConvertUnit(intTo, cROSAMain.QtyType.PressureUnit, dblPress, iFrom, "modRosaMain:ReCalcPressureOnUnit")
                    o.RO_System.Passes.Item(intInx).Stages.Item(CStr(intP)).BackPressure.Value = dblNewP
                    o.RO_System.Passes.Item(intInx).Stages.Item(CStr(intP)).BackPressure.Unit = sUnitName
                    o.RO_System.Passes.Item(intInx).Stages.Item(CStr(intP)).BackPressure.Unit_Index = intTo
                End If
                If intFrom < 0 Then
                    iFrom = o.RO_System.Passes.Item(intInx).Stages.Item(CStr(intP)).BoosterPump.Pressure.Unit_Index
                Else
                    iFrom = intFrom
                End If

                If iFrom <> intTo Then
                    dblPress = o.RO_System.Passes.Item(intInx).Stages.Item(CStr(intP)).BoosterPump.Pressure.Value
                    dblNewP = goRosa.ConvertUnit(intTo, cROSAMain.QtyType.PressureUnit, dblPress, iFrom, "modRosaMain:ReCalcPressureOnUnit")
                    o.RO_System.Passes.Item(intInx).Stages.Item(CStr(intP)).BoosterPump.Pressure.Value = dblNewP
                    o.RO_System.Passes.Item(intInx).Stages.Item(CStr(intP)).BoosterPump.Pressure.Unit = sUnitName
                    o.RO_System.Passes.Item(intInx).Stages.Item(CStr(intP)).BoosterPump.Pressure.Unit_Index = intTo
                End If
            Next intP
        Next intInx

        Exit Sub

Err_Hand:
        EH.LogError(Err, "modRosaMain:ReCalcPressureOnUnit")
    End Sub

    ''' <summary>
    ''' Picks the number of decimals by magnitude: 1 for zero, 0 from 1000 up, 2 from 0.1, 3 from
    ''' 0.01, 4 from 0.001, and 5 below that, which includes negative values. For example, 0.0456
    ''' gives 0.046. Errors are logged and return an unset result.
    ''' </summary>
    Public Function getFormatedNum(ByVal dblEntry As Double) As String
        Dim strTemp As String
        On Error GoTo Err_Hand

        If InStr(1, strTemp, ",") = 0 Then
            Select Case dblEntry
                Case 0
                    strTemp = (FormatNumber(dblEntry, 1))
                Case Is >= 1000
                    strTemp = (FormatNumber(dblEntry, 0))
                Case Is >= 0.1
                    strTemp = (FormatNumber(dblEntry, 2))
                Case Is >= 0.01
                    strTemp = (FormatNumber(dblEntry, 3))
                Case Is >= 0.001
                    strTemp = (FormatNumber(dblEntry, 4))
                Case Is < 0.001
                    strTemp = FormatNumber(dblEntry, 5)
            End Select
        Else
            ' Format with fixed patterns adds no digit grouping, and in this branch values from
            ' 500 to below 1000 get one decimal.
            Select Case dblEntry
                Case 0
                    strTemp = (Format(dblEntry, "0.0"))
                Case Is >= 1000
                    strTemp = (Format(dblEntry, "0"))
                Case Is >= 500
                    strTemp = (Format(dblEntry, "0.0"))
                Case Is >= 0.1
                    strTemp = (Format(dblEntry, "0.00"))
                Case Is >= 0.01
                    strTemp = (Format(dblEntry, "0.000"))
                Case Is >= 0.001
                    strTemp = (Format(dblEntry, "0.0000"))
                Case Is < 0.001
                    strTemp = Format(dblEntry, "0.00000")
            End Select
        End If
        getFormatedNum = strTemp
    Exit_Function:
        Exit Function
Err_Hand:
        EH.LogError(Err, "modRosaMain:getFormatedNum")
        Resume Exit_Function
    End Function

    ''' <summary>
    ''' Formats a number in the given culture the way pH is shown, e.g. 7.6 or 6.87.
    ''' </summary>
    Public Function FcnNum(ByVal dblEntry As Double, ByVal sCulture As String) As String
        ' "0.0#" gives at least one and at most two decimals, using the culture's separator. For
        ' example, 7 becomes "7.0", and 6.8 in "de-DE" becomes "6,8". An unknown culture name
        ' raises an exception, which is not caught here.
        FcnNum = dblEntry.ToString("0.0#", New System.Globalization.CultureInfo(sCulture))
    End Function

    ''' <summary>
    ''' Returns sText, or for zh-CN its translation from the Strings resources where there is one.
    ''' </summary>
    Public Function FcnStr(ByVal sCulture As String, ByVal sText As String) As String
        FcnStr = sText
        If sCulture = "zh-CN" Then
            ' sText itself is the resource key. A missing key yields no string, which VB compares
            ' as empty, so sText is kept. A new ResourceManager is created on each call.
            Dim s As String = New System.Resources.ResourceManager("ROSA61.Strings", GetType(cState).Assembly).GetString(sText)
            If s > "" Then FcnStr = s
        End If
    End Function

    ''' <summary>
    ''' Returns True as soon as an item equals s, using VB's = comparison; it returns False for an
    ''' empty collection or when there is no match.
    ''' </summary>
    Private Function priChkColItem(ByRef o As Collection, ByVal s As String) As Boolean
        Dim intcnt As Short
        For intcnt = 1 To o.Count
            If o(intcnt) = s Then
                priChkColItem = True
                Exit For
            End If
        Next intcnt
    End Function

End Module
