' Builds the flow links inside a reverse-osmosis system and copies case data between project
' items. The two assignment routines each handle one stage or pass number i. They wire its feed,
' permeate and concentrate links to its neighbours and chain cConvergence mixers: permeates of
' stages inside a pass, and concentrates of passes at system level. They must be called for i = 1,
' 2, …, N in order, because step i reads and patches the objects made at step i-1. The copy
' routines pass a source case down to its RO system, passes and other items, and every routine
' logs its errors through EH and stops there.
Option Strict Off
Option Explicit On 
Imports C1.Win.C1TrueDBGrid
Partial Module RosaMain

    ''' <summary>
    ''' Sets stage i's links inside pass o and chains its permeate into a convergence. Stages are
    ''' looked up by string key CStr(i), but convergences by position, so convergence k must be the
    ''' k-th one added. Example with 3 stages: conv1 takes stage1 and stage2 permeate, conv2 takes
    ''' conv1's output plus stage3 permeate and goes to product.
    ''' </summary>
    Private Sub priAssignPermConvInPass(ByRef o As cSystemPass, ByVal i As Short, ByVal NumStage As Short, ByRef oP As cROSAProjItem)
        On Error GoTo ErrHandler

        ' Stage 1 takes the pass feed, and a middle stage takes the previous stage's concentrate.
        ' The last stage (when it is not also stage 1) does the same and sends its concentrate out
        ' of the system.
        If i = 1 Or i = NumStage Then
            If i = 1 Then
                o.Stages.Item(CStr(i)).Feed_source_Idx = o.Feed_source_Idx
                o.Stages.Item(CStr(i)).Feed_source_type = eRosaObjects.ROBJ_FEED
                o.Stages.Item(CStr(i)).Permeate_Destination_Idx = 0
                o.Stages.Item(CStr(i)).permeate_destination_type = eRosaObjects.ROBJ_PERMEATE
                o.Stages.Item(CStr(i)).Concentrate_Destination_Idx = 0
                o.Stages.Item(CStr(i)).Concentrate_destination_type = eRosaObjects.ROBJ_CONCENTRATE
            End If
            ' Each later stage also rewrites the previous stage's concentrate target to point at
            ' itself, so the stage-to-stage chain is only complete after every i has run.
            If i = NumStage And NumStage > 1 Then
                o.Stages.Item(CStr(i)).Feed_source_Idx = o.Stages.Item(CStr((i - 1))).ID
                o.Stages.Item(CStr(i)).Feed_source_type = eRosaObjects.ROBJ_CONCENTRATE
                o.Stages.Item(CStr(i)).Permeate_Destination_Idx = 0
                o.Stages.Item(CStr(i)).permeate_destination_type = eRosaObjects.ROBJ_PERMEATE
                o.Stages.Item(CStr(i)).Concentrate_destination_type = eRosaObjects.ROBJ_PA_RO_SYS_CONCENTRATE
                o.Stages.Item(CStr(i)).Concentrate_Destination_Idx = 0
                o.Stages.Item(CStr((i - 1))).Concentrate_Destination_Idx = o.Stages.Item(CStr(i)).ID
                o.Stages.Item(CStr((i - 1))).Concentrate_destination_type = eRosaObjects.ROBJ_STAGE
            ElseIf i = NumStage Then
                o.Stages.Item(CStr(i)).permeate_destination_type = eRosaObjects.ROBJ_PRODUCT
                o.Stages.Item(CStr(i)).Concentrate_destination_type = eRosaObjects.ROBJ_PA_RO_SYS_CONCENTRATE
            End If

        Else
            ' A middle stage feeds from the previous stage's concentrate and points that stage's
            ' concentrate at itself.
            o.Stages.Item(CStr(i)).Feed_source_Idx = o.Stages.Item(CStr((i - 1))).ID
            o.Stages.Item(CStr(i)).Feed_source_type = eRosaObjects.ROBJ_CONCENTRATE
            o.Stages.Item(CStr(i)).Permeate_Destination_Idx = 0
            o.Stages.Item(CStr(i)).permeate_destination_type = eRosaObjects.ROBJ_PERMEATE
            o.Stages.Item(CStr(i)).Concentrate_Destination_Idx = 0
            o.Stages.Item(CStr(i)).Concentrate_destination_type = eRosaObjects.ROBJ_STAGE
            o.Stages.Item(CStr((i - 1))).Concentrate_Destination_Idx = o.Stages.Item(CStr(i)).ID
            o.Stages.Item(CStr((i - 1))).Concentrate_destination_type = eRosaObjects.ROBJ_STAGE
        End If

        'If the stage is not the last stage, add convergence
        If NumStage > 1 Then
            ' Every stage except the last gets a new convergence whose ID equals the stage number,
            ' so IDs match collection positions.
            If i < NumStage Then
                Dim oC As New cConvergence
                ' Each of the three streams is passed through GetWaterImpurityDataXML before any
                ' flow value is written to it.
                goRosa.GetWaterImpurityDataXML(oC.Feed1_Stream, goConfigDB)
                goRosa.GetWaterImpurityDataXML(oC.Feed2_Stream, goConfigDB)
                goRosa.GetWaterImpurityDataXML(oC.Out_Stream, goConfigDB)
                oC.ID = i
                oC.Feed1_source_type = eRosaObjects.ROBJ_PERMEATE
                oC.Feed1_source_Idx = o.Stages.Item(CStr(i)).ID
                ' The flows are copied at call time, so stage permeate flows must already be
                ' filled in for the mixer flows to be meaningful.
                oC.Feed1_Stream.Flow.Value = o.Stages.Item(CStr(i)).permeate_stream.Flow.Value
                oC.Feed2_source_type = eRosaObjects.ROBJ_PERMEATE
                oC.Feed2_source_Idx = 0
                oC.Out_Destination_Idx = 0
                oC.Out_Destination_type = eRosaObjects.ROBJ_PRODUCT
                ' This link to the new convergence holds only for stage 1. For i > 1 it is
                ' overwritten below to point at convergence i-1.
                o.Stages.Item(CStr(i)).Permeate_Destination_Idx = oC.ID
                o.Stages.Item(CStr(i)).permeate_destination_type = eRosaObjects.ROBJ_CONVERGE
                ' From stage 2 on, the new mixer's first input is the previous mixer's output. The
                ' previous mixer takes this stage's permeate as its second input and sends its
                ' output into the new mixer.
                If i > 1 Then
                    oC.Feed1_source_type = eRosaObjects.ROBJ_PA_CONVERGE   '' '302
                    oC.Feed1_source_Idx = o.Convergences.Item(i - 1).ID
                    oC.Feed1_Stream.Flow.Value = o.Convergences.Item(i - 1).Out_Stream.Flow.Value
                    o.Convergences.Item(i - 1).Out_Destination_Idx = oC.ID
                    o.Convergences.Item(i - 1).Out_Destination_type = eRosaObjects.ROBJ_CONVERGE
                    o.Convergences.Item(i - 1).Feed2_source_Idx = o.Stages.Item(CStr(i)).ID
                    o.Convergences.Item(i - 1).Feed2_source_type = eRosaObjects.ROBJ_PERMEATE
                    o.Convergences.Item(i - 1).Feed2_Stream.Flow.Value = o.Stages.Item(CStr(i)).permeate_stream.Flow.Value
                    ' CalOutput runs only after Feed2's flow is set, so the previous mixer is
                    ' evaluated with both inputs present.
                    o.Convergences.Item(i - 1).CalOutput("modRosaMain:proAssignPermConvInPass")
                    o.Stages.Item(CStr(i)).Feed_source_Idx = o.Stages.Item(CStr((i - 1))).ID
                    o.Stages.Item(CStr(i)).Permeate_Destination_Idx = o.Convergences.Item(i - 1).ID
                    o.Stages.Item(CStr(i)).permeate_destination_type = eRosaObjects.ROBJ_CONVERGE_FEED
                End If
                ' The Add comes after the i-1 patching, so at step i+1 this mixer is found at
                ' position i.
                o.Convergences.Add(oC)
            Else
                ' The last stage adds no mixer. It finishes the final convergence by giving it
                ' this stage's permeate, evaluating it and sending its output to product.
                o.Convergences.Item(i - 1).Out_Destination_type = eRosaObjects.ROBJ_PRODUCT
                o.Convergences.Item(i - 1).Feed2_source_Idx = o.Stages.Item(CStr(i)).ID
                o.Convergences.Item(i - 1).Feed2_source_type = eRosaObjects.ROBJ_PERMEATE
                o.Convergences.Item(i - 1).Feed2_Stream.Flow.Value = o.Stages.Item(CStr(i)).permeate_stream.Flow.Value
                o.Convergences.Item(i - 1).CalOutput("modRosaMain:proAssignPermConvInPass")
                o.Convergences.Item(i - 1).Out_Destination_Idx = 0
                o.Stages.Item(CStr(i)).Permeate_Destination_Idx = o.Convergences.Item(i - 1).ID
                o.Stages.Item(CStr(i)).permeate_destination_type = eRosaObjects.ROBJ_CONVERGE_FEED
            End If
        End If
        Exit Sub
ErrHandler:
        EH.LogError(Err, "modRosaMain:priAssignPermConvInPass")
    End Sub
    ''' <summary>
    ''' Sets pass i's links in the RO system and chains pass concentrates through system-level
    ''' convergences. Passes are indexed by position. Example with 2 passes: conv1 takes pass1 and
    ''' pass2 concentrate and sends its output to the RO system.
    ''' </summary>
    Private Sub priAssignSystemConvs(ByRef o As cROSAProjItem, ByVal i As Short, ByVal NumPass As Integer)
        On Error GoTo ErrHandler
        Dim oConv As cConvergence
        ' Pass 1 feeds from the system feed. A later pass feeds from the previous pass's product,
        ' and that pass's permeate target is rewritten to point at pass i.
        If i = 1 Or i = NumPass Then    'The first pass or last pass set the source
            If i = 1 Then
                o.RO_System.Passes.Item(i).Feed_source_Idx = o.RO_System.ID
                o.RO_System.Passes.Item(i).Feed_source_type = eRosaObjects.ROBJ_RO_SYS_FEED
                o.RO_System.Passes.Item(i).Permeate_Target_Idx = o.RO_System.ID
                o.RO_System.Passes.Item(i).Permeate_Target_Type = eRosaObjects.ROBJ_FEED
                o.RO_System.Passes.Item(i).Concentrate_Target_type = eRosaObjects.ROBJ_PA_RO_SYS_CONCENTRATE
            End If
            If i = NumPass And NumPass > 1 Then
                o.RO_System.Passes.Item(i).Feed_source_Idx = o.RO_System.Passes.Item(i - 1).ID
                o.RO_System.Passes.Item(i).Feed_source_type = eRosaObjects.ROBJ_PRODUCT
                o.RO_System.Passes.Item(i).Permeate_Target_Idx = o.RO_System.ID
                o.RO_System.Passes.Item(i).Permeate_Target_Type = eRosaObjects.ROBJ_PA_RO_SYS_PRODUCT
                o.RO_System.Passes.Item(i).Concentrate_Target_Idx = o.RO_System.ID
                o.RO_System.Passes.Item(i).Concentrate_Target_type = eRosaObjects.ROBJ_PA_RO_SYS_CONCENTRATE
                o.RO_System.Passes.Item(i - 1).Permeate_Target_Idx = o.RO_System.Passes.Item(i).ID
            ElseIf i = NumPass Then
                o.RO_System.Passes.Item(i).Permeate_Target_Type = eRosaObjects.ROBJ_PA_RO_SYS_PRODUCT
                o.RO_System.Passes.Item(i).Concentrate_Target_type = eRosaObjects.ROBJ_PA_RO_SYS_CONVERGE
            End If
        Else
            o.RO_System.Passes.Item(i).Feed_source_Idx = o.RO_System.Passes.Item(i - 1).ID
            o.RO_System.Passes.Item(i).Feed_source_type = eRosaObjects.ROBJ_PRODUCT
            o.RO_System.Passes.Item(i).Permeate_Target_Idx = 0
            o.RO_System.Passes.Item(i).Permeate_Target_Type = eRosaObjects.ROBJ_PRODUCT
            o.RO_System.Passes.Item(i).Concentrate_Target_Idx = 0
            o.RO_System.Passes.Item(i).Concentrate_Target_type = eRosaObjects.ROBJ_PA_RO_SYS_CONCENTRATE
            o.RO_System.Passes.Item(i - 1).Permeate_Target_Idx = o.RO_System.Passes.Item(i).ID
            ' For a middle pass, stage 1 (if any) is re-pointed to the previous pass. The last
            ' permeate mixer of the previous pass, taken by count k, is also sent to this pass as
            ' its product.
            If o.RO_System.Passes.Item(i).Stages.Count > 0 Then
                o.RO_System.Passes.Item(i).Stages(CStr(1)).Feed_source_type = eRosaObjects.ROBJ_FEED
                o.RO_System.Passes.Item(i).Stages(CStr(1)).Feed_source_Idx = o.RO_System.Passes.Item(i - 1).ID
            End If
            If o.RO_System.Passes.Item(i - 1).Convergences.Count > 0 Then
                Dim k As Short = CShort(o.RO_System.Passes.Item(i - 1).Convergences.Count) 'Get the last point
                o.RO_System.Passes.Item(i - 1).Convergences.Item(k).Out_Destination_type = eRosaObjects.ROBJ_PRODUCT
                o.RO_System.Passes.Item(i - 1).Convergences.Item(k).Out_Destination_Idx = o.RO_System.Passes.Item(i).ID
            End If
        End If

        ' Every pass but the last opens a concentrate mixer with ID i, whose output goes to the RO
        ' system.
        If i < NumPass Then
            'Mixing path created
            oConv = New cConvergence
            oConv.ID = i
            oConv.Feed1_source_type = eRosaObjects.ROBJ_PA_RO_SYS_CONCENTRATE
            oConv.Feed1_source_Idx = o.RO_System.Passes.Item(i).ID
            oConv.Feed1_Stream.Flow.Value = o.RO_System.Passes.Item(i).Concentrate_Stream.Flow.Value
            oConv.Feed2_source_type = eRosaObjects.ROBJ_PA_RO_SYS_CONCENTRATE
            ' The second source index is the current pass ID plus one, which matches the next pass
            ' only if pass IDs run consecutively.
            oConv.Feed2_source_Idx = o.RO_System.Passes.Item(i).ID + 1
            oConv.Out_Destination_Idx = o.RO_System.ID
            oConv.Out_Destination_type = eRosaObjects.ROBJ_PA_RO_SYS_CONVERGE
            o.RO_System.Passes.Item(i).Concentrate_Target_Idx = oConv.ID
            ' From pass 2 on, the new mixer's first input is mixer i-1's output. Mixer i-1 takes
            ' this pass's concentrate as Feed2 and is re-evaluated before being pointed at the new
            ' mixer.
            If i > 1 Then
                oConv.Feed1_source_Idx = o.RO_System.Convergences.Item(i - 1).ID
                oConv.Feed1_Stream.Flow.Value = o.RO_System.Convergences.Item(i - 1).Out_Stream.Flow.Value
                oConv.Feed1_source_type = eRosaObjects.ROBJ_PA_CONVERGE
                o.RO_System.Convergences.Item(i - 1).Feed2_source_Idx = o.RO_System.Passes.Item(i).ID
                o.RO_System.Convergences.Item(i - 1).Feed2_source_type = eRosaObjects.ROBJ_PA_RO_SYS_CONCENTRATE
                o.RO_System.Convergences.Item(i - 1).Feed2_Stream.Flow.Value = o.RO_System.Passes.Item(i).Concentrate_Stream.Flow.Value
                o.RO_System.Convergences.Item(i - 1).CalOutput("modRosaMain:priAssignSystemConvs")
                o.RO_System.Convergences.Item(i - 1).Out_Destination_Idx = oConv.ID
                o.RO_System.Convergences.Item(i - 1).Out_Destination_type = eRosaObjects.ROBJ_PA_CONVERGE
                o.RO_System.Passes.Item(i - 1).Concentrate_Target_type = eRosaObjects.ROBJ_CONVERGE
                o.RO_System.Passes.Item(i - 1).Concentrate_Target_Idx = oConv.ID
            End If
            ' This runs with only Feed1's flow set. The next call, for pass i+1, fills Feed2 and
            ' runs CalOutput on this mixer again.
            oConv.CalOutput("modRosaMain:priAssignSystemConvs")
            o.RO_System.Convergences.Add(oConv)
        Else
            ' The last pass closes the chain: it becomes Feed2 of mixer i-1, which then outputs to
            ' the RO system. Both the last and previous pass concentrates point at that mixer.
            If i > 1 Then
                o.RO_System.Convergences.Item(i - 1).Feed2_source_Idx = o.RO_System.Passes.Item(i).ID
                o.RO_System.Convergences.Item(i - 1).Feed2_Stream.Flow.Value = o.RO_System.Passes.Item(i).Concentrate_Stream.Flow.Value
                o.RO_System.Convergences.Item(i - 1).Feed2_source_type = eRosaObjects.ROBJ_PA_RO_SYS_CONCENTRATE
                o.RO_System.Convergences.Item(i - 1).CalOutput("modRosaMain:priAssignSystemConvs")
                o.RO_System.Convergences.Item(i - 1).Out_Destination_Idx = o.RO_System.ID
                o.RO_System.Convergences.Item(i - 1).Out_Destination_type = eRosaObjects.ROBJ_PA_RO_SYS_CONVERGE
                o.RO_System.Passes.Item(i - 1).Concentrate_Target_type = eRosaObjects.ROBJ_CONVERGE
                o.RO_System.Passes.Item(i - 1).Concentrate_Target_Idx = o.RO_System.Convergences.Item(i - 1).ID
                o.RO_System.Passes.Item(i).Concentrate_Target_type = eRosaObjects.ROBJ_CONVERGE_FEED
                o.RO_System.Passes.Item(i).Concentrate_Target_Idx = o.RO_System.Convergences.Item(i - 1).ID
            End If
        End If
        Exit Sub
ErrHandler:
        EH.LogError(Err, "modRosaMain:priAssignSystemConvs")
    End Sub
    ''' <summary>
    ''' Copies one case into another, field by field, then copies the RO system with its pass data.
    ''' An error leaves oTarget partly filled, because the handler only logs it.
    ''' </summary>
    Public Sub CpCaseData(ByRef oSrc As cROSAProjItem, ByRef oTarget As cROSAProjItem)
        On Error GoTo ErrHandler
        oTarget.ItemNum = oSrc.ItemNum
        oTarget.Parent_ID = oSrc.Parent_ID
        oTarget.Balance_Chem.ID = oSrc.Balance_Chem.ID
        oTarget.Balance_Chem.RName = oSrc.Balance_Chem.RName
        Dim i As Short
        ' Descs items are appended to whatever the target lists already hold, and nothing is
        ' removed first.
        For i = 1 To oSrc.Balance_Chem.Descs.Count
            oTarget.Balance_Chem.Descs.Add(oSrc.Balance_Chem.Descs.Item(i))
        Next i
        oTarget.Dosing_Chem.ID = oSrc.Dosing_Chem.ID
        oTarget.Dosing_Chem.RName = oSrc.Dosing_Chem.RName
        For i = 1 To oSrc.Dosing_Chem.Descs.Count
            oTarget.Dosing_Chem.Descs.Add(oSrc.Dosing_Chem.Descs.Item(i))
        Next i
        oTarget.EnterIons = oSrc.EnterIons
        oTarget.ScalingAcidWater = oSrc.ScalingAcidWater
        oTarget.ScalingRecovery = oSrc.ScalingRecovery
        oTarget.ScalingType = oSrc.ScalingType
        oTarget.SmallCommercial = oSrc.SmallCommercial
        'Match the RO_Sys settings
        oTarget.RO_System.EnablePWTdP = oSrc.RO_System.EnablePWTdP
        oTarget.RO_System.bBlendPermeate = oSrc.RO_System.bBlendPermeate
        oTarget.RO_System.BlendPermeateFlow.Unit = oSrc.RO_System.BlendPermeateFlow.Unit
        oTarget.RO_System.BlendPermeateFlow.Unit_Index = oSrc.RO_System.BlendPermeateFlow.Unit_Index
        oTarget.RO_System.BlendPermeateFlow.Value = oSrc.RO_System.BlendPermeateFlow.Value
        oTarget.SpareSalts = oSrc.SpareSalts

        'Match all feedwater to the values from the case to be replicated
        Dim oWFeed As cWater
        ' Each feed water gets a fresh cWater filled by CpWaterData and stored under key CStr(i),
        ' matching its source position.
        For i = 1 To oSrc.WaterFeeds.Count
            oWFeed = New cWater("modRosaMain:CpCaseData")
            oSrc.CpWaterData(oSrc.WaterFeeds.Item(i), oWFeed)
            oTarget.WaterFeeds.Add(oWFeed, CStr(i))
        Next i
        'Match the net feed data
        oSrc.CpWaterData(oSrc.WaterFed, oTarget.WaterFed)
        oSrc.CpWaterData(oSrc.Fed_Adjusted, oTarget.Fed_Adjusted)
        oSrc.CpWaterData(oSrc.Fed_Rejected, oTarget.Fed_Rejected)
        ' Today carries the date only, with no time of day.
        oTarget.DateLastUpdated = Today
        'System specifics
        CpRosaSys(oSrc.RO_System, oTarget.RO_System)
        Exit Sub
ErrHandler:
        EH.LogError(Err, "modRosaMain:CpCaseData")
    End Sub
    ''' <summary>
    ''' Copies RO system settings and streams, reconciles feed, permeate and recovery, then copies
    ''' passes unless blnNoPassData is True. Because oTarget is ByRef, a system created here is
    ''' returned to the caller.
    ''' </summary>
    Public Sub CpRosaSys(ByRef oSrc As cROSASys, ByRef oTarget As cROSASys, Optional ByVal blnNoPassData As Boolean = False)
        On Error GoTo ErrHandler
        Dim i As Short
        Dim oSPass As cSystemPass
        Dim iCnt
        If oTarget Is Nothing Then oTarget = New cROSASys
        oTarget.ID = oSrc.ID
        oTarget.Description = oSrc.Description
        oTarget.Recovery = oSrc.Recovery
        oTarget.SName = oSrc.SName
        oTarget.Softener = oSrc.Softener
        oTarget.SysRect = oSrc.SysRect
        oTarget.WaterTank = oSrc.WaterTank
        priCpWaters(oSrc.Concentrate_Stream, oTarget.Concentrate_Stream)
        priCpWaters(oSrc.feed_stream, oTarget.feed_stream)
        priCpWaters(oSrc.permeate_stream, oTarget.permeate_stream)
        oTarget.Recovery = oSrc.Recovery
        oTarget.permeate_stream.Flow.Value = oSrc.permeate_stream.Flow.Value
        ' If there is a recovery but no feed flow, feed is derived from permeate: 75 / 0.75 = 100.
        ' Otherwise the source feed is used, and recovery is recomputed when feed > 0 (75 / 100 =
        ' 0.75). With zero feed and zero recovery, both stay zero.
        If oTarget.Recovery > 0 And oTarget.feed_stream.Flow.Value = 0 Then
            oTarget.feed_stream.Flow.Value = oSrc.permeate_stream.Flow.Value / oTarget.Recovery
        Else
            oTarget.feed_stream.Flow.Value = oSrc.feed_stream.Flow.Value
            If oTarget.feed_stream.Flow.Value > 0 Then
                oTarget.Recovery = oTarget.permeate_stream.Flow.Value / oTarget.feed_stream.Flow.Value
            End If
        End If
        ' Uses the target feed flow, e.g. 100 - 75 = 25.
        oTarget.Concentrate_Stream.Flow.Value = oTarget.feed_stream.Flow.Value - oTarget.permeate_stream.Flow.Value
        If Not blnNoPassData Then
            ' Existing target passes are reused and overwritten in place, and only missing
            ' positions get a new cSystemPass keyed CStr(i). Target passes beyond the source count
            ' are left as they are.
            iCnt = oTarget.Passes.Count
            For i = 1 To oSrc.Passes.Count
                If (i) > iCnt Then
                    oSPass = New cSystemPass
                    oTarget.Passes.Add(oSPass, CStr(i))
                End If
                CpSysPasses(oSrc.Passes.Item(i), oTarget.Passes.Item(i))
            Next i
        End If
        Exit Sub
ErrHandler:
        EH.LogError(Err, "modRosaMain:CpRosaSys")
    End Sub
    ''' <summary>
    ''' Replaces the contents of a target collection with copies of the source items, chosen by
    ''' intCase. All calls are late-bound on Object.
    ''' </summary>
    Private Sub CpColObjects(ByVal oSrc As Object, ByVal oTarget As Object, ByVal intCase As ObjType)
        On Error GoTo ErrHandler
        Dim iCnt As Integer
        ' Removing from the end keeps the lower indices valid while the loop runs.
        For iCnt = oTarget.Count To 1 Step -1 'Remove all the old objects in the target container
            oTarget.Remove(iCnt)
        Next iCnt

        Dim oObj, oObjNew As Object
        For iCnt = 1 To oSrc.Count
            oObj = oSrc(iCnt)
            ' Each copy takes its object from the target's matching property after setting it to
            ' Nothing. The object is filled from the source item by the type's copy routine, then
            ' appended.
            If intCase = ObjType.OBJ_CONVERGE Then
                oTarget.Convergence = Nothing
                oObjNew = oTarget.Convergence
                priCpConvergence(oObj, oObjNew)
            ElseIf intCase = ObjType.OBJ_DIVERGE Then
                oTarget.Divergence = Nothing
                oObjNew = oTarget.Divergence
                priCpDivergence(oObj, oObjNew)
            ElseIf intCase = ObjType.OBJ_RECIRCLE Then
            ElseIf intCase = ObjType.OBJ_PASS Then
                oTarget.SysPass = Nothing
                oObjNew = oTarget.SysPass
                CpSysPasses(oObj, oObjNew)
            ElseIf intCase = ObjType.OBJ_STAGE Then
                oTarget.Stage = Nothing
                oObjNew = oTarget.Stage
                CpStages(oObj, oObjNew)
            ElseIf intCase = ObjType.OBJ_PV Then
                oTarget.PV = Nothing
                oObjNew = oTarget.PV
                CpPVs(oObj, oObjNew, True)
            ElseIf intCase = ObjType.OBJ_ELE Then
                oTarget.Element = Nothing
                oObjNew = oTarget.Element
                CpElements("modRosaMain:CpColObjects", oObj, oObjNew, True)

            End If
            oTarget.Add(oObjNew)
            ' Clearing both references keeps one item's objects from carrying over into the next
            ' iteration.
            oObj = Nothing : oObjNew = Nothing
        Next iCnt
        Exit Sub
ErrHandler:
        EH.LogError(Err, "modRosaMain:CpColObjects")
    End Sub

End Module
