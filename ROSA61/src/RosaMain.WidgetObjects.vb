' Numbers every stream in a project's system with sequential IDs, clears and rebuilds the
' convergence and divergence objects that join stages, passes and the system, computes overall
' recovery and maps water-type codes. AssignWidgetObjects2Proj first calls RmWidgets to empty
' every convergence and divergence collection. It then sets each pass's feed source, rebuilds that
' pass's objects through the private helpers, and finishes with recirculation and blend objects.
' AssignStreamID walks the same hierarchy and includes the convergence and divergence streams in
' its sequence, so IDs assigned before a rebuild no longer match the new set of objects. Every
' routine sends runtime errors to EH.LogError and returns its default value.
Option Strict Off
Option Explicit On
imports C1.Win.C1TrueDBGrid
Imports System.io
Imports stdole
Imports System.Drawing.Printing
Partial Module RosaMain

    ''' <summary>
    ''' Gives streams consecutive IDs in a fixed order. The system's feed, permeate and concentrate
    ''' streams come first, then each pass (concentrate, feed, permeate). Each stage of a pass is
    ''' followed by its vessel "1" and that vessel's elements, three streams each. Then come the
    ''' pass's convergences and divergences, and last the system-level ones. Example: one pass, one
    ''' stage, two elements and no convergences or divergences gives system 1-3, pass 4-6, stage
    ''' 7-9, vessel 10-12, and elements 13-15 and 16-18.
    ''' </summary>
    Public Sub AssignStreamID(ByRef oP As cROSAProjItem)
        ' When True, every assignment is also written to LogFile, which must already be open for
        ' output.
        Dim bDebug As Boolean = False ' #### set to True to active file debug code


        Dim j As Short
        Dim i As Short
        Dim k As Short
        Dim v As Short
        Dim count As Short
        Dim cp As Short
        Dim nPasses As Short
        Dim nStages As Short
        Dim nPVs As Short
        Dim nElems As Short
        Dim id As Short
        Dim pID As Short
        Dim sInfo() As String

        If bDebug Then
            PrintLine(LogFile, "")
            PrintLine(LogFile, "modRosaMain:AssignStreamID")
        End If

        On Error GoTo ErrHandler

        ' id always holds the next unused number, because it is incremented right after each
        ' assignment; being Short, it raises an overflow error past 32767.
        id = 1

        oP.RO_System.feed_stream.ID = id
        If bDebug Then PrintLine(LogFile, " oP.RO_System.feed_stream.ID=" & CStr(id))

        id = id + 1
        oP.RO_System.permeate_stream.ID = id
        If bDebug Then PrintLine(LogFile, " oP.RO_System.permeate_stream.ID=" & CStr(id))

        id = id + 1
        oP.RO_System.Concentrate_Stream.ID = id
        If bDebug Then PrintLine(LogFile, " oP.RO_System.Concentrate_stream.ID=" & CStr(id))

        id = id + 1

        ' Passes are indexed by position here, while Stages and PressureVessels below are looked
        ' up by string key, so each stage must be stored under the key equal to its position or
        ' the lookup fails and numbering stops.
        For j = 1 To oP.RO_System.Passes.Count
            oP.RO_System.Passes(j).Concentrate_Stream.ID = id
            If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").Concentrate_Stream.ID=" & CStr(id))
            id = id + 1

            oP.RO_System.Passes(j).feed_stream.ID = id
            If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").feed_Stream.ID=" & CStr(id))

            id = id + 1

            oP.RO_System.Passes(j).permeate_stream.ID = id
            If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").permeate_Stream.ID=" & CStr(id))
            id = id + 1

            For i = 1 To oP.RO_System.Passes(j).Stages.Count
                oP.RO_System.Passes(j).Stages(CStr(i)).Concentrate_Stream.ID = id
                If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").Stages(" & CStr(i) & ").Concentrate_Stream.ID=" & CStr(id))
                id = id + 1

                oP.RO_System.Passes(j).Stages(CStr(i)).feed_stream.ID = id
                If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").Stages(" & CStr(i) & ").feed_Stream.ID=" & CStr(id))
                id = id + 1


                oP.RO_System.Passes(j).Stages(CStr(i)).permeate_stream.ID = id
                If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").Stages(" & CStr(i) & ").permeate_Stream.ID=" & CStr(id))
                id = id + 1

                ' Only the vessel keyed "1" of each stage, with its elements, receives IDs here;
                ' other vessels in the stage are not visited.
                oP.RO_System.Passes(j).Stages(CStr(i)).PressureVessels(CStr(1)).Concentrate_Stream.ID = id
                If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").Stages(" & CStr(i) & ").PressureVessels(1).Concentrate_Stream.ID=" & CStr(id))
                id = id + 1

                oP.RO_System.Passes(j).Stages(CStr(i)).PressureVessels(CStr(1)).feed_stream.ID = id
                If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").Stages(" & CStr(i) & ").PressureVessels(1).feed_Stream.ID=" & CStr(id))
                id = id + 1

                oP.RO_System.Passes(j).Stages(CStr(i)).PressureVessels(CStr(1)).permeate_stream.ID = id
                If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").Stages(" & CStr(i) & ").PressureVessels(1).permeate_Stream.ID=" & CStr(id))
                id = id + 1

                For k = 1 To oP.RO_System.Passes(j).Stages(CStr(i)).PressureVessels(CStr(1)).Elements.Count
                    oP.RO_System.Passes(j).Stages(CStr(i)).PressureVessels(CStr(1)).Elements(k).Concentrate_Stream.ID = id
                    If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").Stages(" & CStr(i) & ").PressureVessels(1).Elements(" & CStr(k) & ").Concentrate_Stream.ID=" & CStr(id))
                    id = id + 1

                    oP.RO_System.Passes(j).Stages(CStr(i)).PressureVessels(CStr(1)).Elements(k).feed_stream.ID = id
                    If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").Stages(" & CStr(i) & ").PressureVessels(1).Elements(" & CStr(k) & ").feed_Stream.ID=" & CStr(id))
                    id = id + 1

                    oP.RO_System.Passes(j).Stages(CStr(i)).PressureVessels(CStr(1)).Elements(k).permeate_stream.ID = id
                    If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").Stages(" & CStr(i) & ").PressureVessels(1).Elements(" & CStr(k) & ").permeate_Stream.ID=" & CStr(id))
                    id = id + 1

                Next k
            Next i

            ' A pass's convergences and divergences are numbered after all of its stages, so their
            ' IDs follow the last element stream of that pass.
            For i = 1 To oP.RO_System.Passes(j).Convergences.Count
                oP.RO_System.Passes(j).Convergences(CShort(i)).Feed1_Stream.ID = id
                If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").Convergences(" & CStr(i) & ").Feed1_Stream.ID=" & CStr(id))
                id = id + 1

                oP.RO_System.Passes(j).Convergences(CShort(i)).Feed2_Stream.ID = id
                If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").Convergences(" & CStr(i) & ").Feed2_Stream.ID=" & CStr(id))
                id = id + 1

                oP.RO_System.Passes(j).Convergences(CShort(i)).Out_Stream.ID = id
                If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").Convergences(" & CStr(i) & ").Out_Stream.ID=" & CStr(id))
                id = id + 1

            Next i
            For i = 1 To oP.RO_System.Passes(j).Divergences.Count
                oP.RO_System.Passes(j).Divergences(CShort(i)).feed_stream.ID = id
                If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").Divergences(" & CStr(i) & ").feed_stream.ID=" & CStr(id))
                id = id + 1

                oP.RO_System.Passes(j).Divergences(CShort(i)).Out1_Stream.ID = id
                If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").Divergences(" & CStr(i) & ").Out1_stream.ID=" & CStr(id))
                id = id + 1

                oP.RO_System.Passes(j).Divergences(CShort(i)).Out2_Stream.ID = id
                If bDebug Then PrintLine(LogFile, " oP.RO_System.Passes(" & CStr(j) & ").Divergences(" & CStr(i) & ").Out2_stream.ID=" & CStr(id))
                id = id + 1

            Next i
        Next j

        ' System-level convergences and divergences are numbered only after every pass, so they
        ' always get the highest IDs.
        For j = 1 To oP.RO_System.Convergences.Count
            oP.RO_System.Convergences(CShort(j)).Feed1_Stream.ID = id
            If bDebug Then PrintLine(LogFile, " oP.RO_System.Convergences(" & CStr(j) & ").Feed1_Stream.ID=" & CStr(id))
            id = id + 1

            oP.RO_System.Convergences(CShort(j)).Feed2_Stream.ID = id
            If bDebug Then PrintLine(LogFile, " oP.RO_System.Convergences(" & CStr(j) & ").Feed2_Stream.ID=" & CStr(id))
            id = id + 1

            oP.RO_System.Convergences(CShort(j)).Out_Stream.ID = id
            If bDebug Then PrintLine(LogFile, " oP.RO_System.Convergences(" & CStr(j) & ").Out_Stream.ID=" & CStr(id))
            id = id + 1

        Next j

        For j = 1 To oP.RO_System.Divergences.Count
            oP.RO_System.Divergences(CShort(j)).feed_stream.ID = id
            If bDebug Then PrintLine(LogFile, " oP.RO_System.Divergences(" & CStr(j) & ").feed_stream.ID=" & CStr(id))
            id = id + 1

            oP.RO_System.Divergences(CShort(j)).Out1_Stream.ID = id
            If bDebug Then PrintLine(LogFile, " oP.RO_System.Divergences(" & CStr(j) & ").Out1_stream.ID=" & CStr(id))
            id = id + 1

            oP.RO_System.Divergences(CShort(j)).Out2_Stream.ID = id
            If bDebug Then PrintLine(LogFile, " oP.RO_System.Divergences(" & CStr(j) & ").Out2_stream.ID=" & CStr(id))
            id = id + 1

        Next j

        Exit Sub

ErrHandler:
        ' Streams numbered before the error keep their new IDs and the rest keep whatever IDs they
        ' had.
        EH.LogError(Err, "modRosaMain:AssignStreamID")

    End Sub
    ''' <summary>
    ''' Empties the system-level and every pass's convergence and divergence collections, leaving
    ''' passes, stages and streams untouched.
    ''' </summary>
    Public Sub RmWidgets(ByRef oProjItem As cROSAProjItem)

        On Error GoTo ErrHandler

        Dim convS As Short
        Dim divS As Short
        Dim pass As Short

        convS = oProjItem.RO_System.Convergences.Count
        ' Removal runs from Count down to 1 so each index still exists when it is reached;
        ' counting upward would shift later items down past the loop.
        Do While convS >= 1
            oProjItem.RO_System.Convergences.Remove(convS)
            convS = convS - 1
        Loop

        divS = oProjItem.RO_System.Divergences.Count
        Do While divS >= 1
            oProjItem.RO_System.Divergences.Remove(divS)
            divS = divS - 1
        Loop

        ' Each pass carries its own convergence and divergence collections, which are cleared the
        ' same way.
        For pass = 1 To oProjItem.RO_System.Passes.Count

            convS = oProjItem.RO_System.Passes(pass).Convergences.Count
            Do While convS >= 1
                oProjItem.RO_System.Passes(pass).Convergences.Remove(convS)
                convS = convS - 1
            Loop

            divS = oProjItem.RO_System.Passes(pass).Divergences.Count
            Do While divS >= 1
                oProjItem.RO_System.Passes(pass).Divergences.Remove(divS)

                divS = divS - 1
            Loop

        Next pass
        Exit Sub

ErrHandler:
        EH.LogError(Err, "modRosaMain:RmWidgets")

    End Sub

    ''' <summary>
    ''' Returns True only when every step finishes; an error is logged and the function returns the
    ''' default False, possibly with widgets only partly rebuilt.
    ''' </summary>
    Public Function AssignWidgetObjects2Proj(ByRef oProjItem As cROSAProjItem) As Boolean
        ' Deletes all widgets and creates widgets to cohere with system data
        On Error GoTo AssignWidget_Err

        Dim i As Short
        Dim j As Short
        Dim k As Short
        Dim nPass As Short
        Dim nStages As Short
        Dim nConv As Short
        Dim stg As Short
        Dim x As Short
        Dim targetIdx As Short
        Dim watype As Short

        ' The pass count is read once; RmWidgets does not change the passes, so it stays valid for
        ' both loops.
        nPass = oProjItem.RO_System.Passes.Count
        RmWidgets(oProjItem)

        ' First, configure source relationships for widget indexes in the System Passes
        For i = 1 To nPass
            ' Pass i is fed from index i - 1: pass 1 gets 0 with TANK_FEED, and pass 2 gets 1, the
            ' preceding pass, with PASS_FEED.
            oProjItem.RO_System.Passes(i).Feed_source_Idx = i - 1
            If i = 1 Then
                oProjItem.RO_System.Passes(i).Feed_source_type = TANK_FEED

            Else
                oProjItem.RO_System.Passes(i).Feed_source_type = PASS_FEED
            End If
        Next

        ' Loops passes in ROSA System

        ' Append Perm and Conc Mixings
        For i = 1 To nPass

            ' The helper is called once per stage with the stage number and the stage count, so a
            ' pass with no stages adds nothing here.
            nStages = oProjItem.RO_System.Passes(i).Stages.Count
            For stg = 1 To nStages
                ' Assign all Stage-vessel combinations for this pass' Permeate Convergence Point
                priAssignPermConvInPass(oProjItem.RO_System.Passes(i), stg, nStages, oProjItem)
            Next stg

            ' Read after the stage loop, so it counts the convergences that loop produced; the one
            ' at index nConv is the one routed out of the pass.
            nConv = oProjItem.RO_System.Passes(i).Convergences.Count

            ' The last pass sends its permeate, concentrate and final convergence to the system's
            ' ID; any earlier pass routes its final convergence to the next pass's ID as
            ' PASS_PERMEATE_OUTPUT.
            If i = nPass Then
                ' LAST pass in system, special case

                oProjItem.RO_System.Passes(i).Permeate_Target_Idx = oProjItem.RO_System.ID
                oProjItem.RO_System.Passes(i).Concentrate_Target_Idx = oProjItem.RO_System.ID
                If nConv > 0 Then
                    oProjItem.RO_System.Passes(i).Convergences(nConv).Out_Destination_Idx = oProjItem.RO_System.ID
                End If
            ElseIf nConv > 0 Then
                oProjItem.RO_System.Passes(i).Convergences(nConv).Out_Destination_Idx = oProjItem.RO_System.Passes(i + 1).ID
                oProjItem.RO_System.Passes(i).Convergences(nConv).Out_Destination_type = PASS_PERMEATE_OUTPUT
            End If

            ' Assign all Stage-vessel combinations for this pass' concentrate Convergence Point
            priAssignConcDivInPass(oProjItem.RO_System.Passes(i), oProjItem)

            If nStages > 0 Then
                If oProjItem.RO_System.Passes(i).Stages(CStr(nStages)).RecircleFrom > 0 Then
                    If nStages <= oProjItem.RO_System.Passes(i).Divergences.Count Then

                    End If
                End If
            End If

            ' Called inside the pass loop with the current pass index and the pass count, so it
            ' runs once per pass.
            priAssignSystemConvs(oProjItem, i, nPass)
        Next i
        ' Assign Recirc and Blend
        priAssignSysRecircleObjects(oProjItem)
        ' Recirculation and blend objects are assigned once, after every pass has been rebuilt, so
        ' they can refer to any pass's objects.
        priAssignSysBlendObjects(oProjItem)

        AssignWidgetObjects2Proj = True
        Exit Function

AssignWidget_Err:
        EH.LogError(Err, "modRosaMain:AssignWidgetObjects2Proj")

    End Function

    ''' <summary>
    ''' Recovery in percent is the last pass's permeate flow over the first pass's feed flow: feed
    ''' 100 and final permeate 45 give 45. It returns 0 for Nothing, an empty collection or a feed
    ''' flow of zero or less, which avoids dividing by zero.
    ''' </summary>
    Public Function CalcSystemRecovery(ByRef o As colSysPasses) As Double

        On Error GoTo CalcSystemRecovery_Err

        Dim Fout As Double
        Dim Fin As Double
        Dim idx As Integer

        If o Is Nothing Then Exit Function

        idx = o.Count

        If idx > 0 Then
            Fin = o(1).feed_stream.Flow.Value
            If Fin > 0.0# Then
                Fout = o(idx).permeate_stream.Flow.Value
                Fout = (Fout) / Fin
                CalcSystemRecovery = Fout * 100.0#
            End If
        End If

        Exit Function

CalcSystemRecovery_Err:
        EH.LogError(Err, "modRosaMain:CalcSystemRecovery")

    End Function

    ''' <summary>
    ''' Looks up the water type whose ID equals iW and returns 0 when its first Desc converts to 0
    ''' or 1, and 1 for any other number, so a first Desc of "3" gives 1. It also returns 0 if no
    ''' water type matches or the match has no Descs. A first Desc that CShort cannot convert raises
    ''' an error, which is logged, and the function returns 0.
    ''' </summary>
    Public Function SmallCommSys(ByVal iW As Short) As Short

        On Error GoTo SmallCommSys_Err

        Dim i As Short

        For i = 1 To goWaterType.Count
            If goWaterType(i).ID = iW Then
                If goWaterType(i).Descs.Count > 0 Then
                    If (CShort(goWaterType(i).Descs(1)) = 0 Or CShort(goWaterType(i).Descs(1)) = 1) Then
                        Return 0
                    Else
                        Return 1
                    End If

                End If
                Exit Function
            End If
        Next i

        Exit Function

SmallCommSys_Err:
        EH.LogError(Err, "modRosaMain:SmallCommSys")

    End Function

    ''' <summary>
    ''' Maps 1 and 2 to 1, 3 to 2, 4 to 3, 5 to 4, 6 to 6 and 7 to 8; any other value leaves the
    ''' default 0.
    ''' </summary>
    Private Function priConvWatype(ByVal idx As Short) As Short

        Select Case idx
            Case 1, 2
                priConvWatype = 1
            Case 3
                priConvWatype = 2
            Case 4
                priConvWatype = 3
            Case 5
                priConvWatype = 4
            Case 6
                priConvWatype = 6
            Case 7
                priConvWatype = 8
        End Select

    End Function
End Module
