Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Xml
Partial Module RosaMain
	
    Private Sub priAssignConcDivInPass(ByRef o As cSystemPass, ByRef oP As cROSAProjItem)
        'Recirculates concentrate from one or more pass to a previous pass
        'The recirculated flow is placed in a divergence and the recirculated stream is
        'passed into a convergence to mix the recirculated with the inlet feed stream
        'creates objects to represent recirculate flows and then sets objects defining system recirculate
        '************************************************************************
        'Called by:  Rosat_Main
        'Calls: priFndDivinCurStage
        '*************************************************************************
        Dim i As Short, oConv As cConvergence, oDiv As cDivergence, lcurDiv As Short, a As Double
        Dim recVsfeed As Double, count As Short, astrRecFromPass() As Short
        Dim idx As Short


        On Error GoTo ErrHan
        If Not o Is Nothing Then
            '***********************************************************************
            'First determine if any recirculates exist.
            'recirculates force the formation of convergences in the passes.  If no
            'recirculates are present, no objects are built.
            ReDim astrRecFromPass(o.Stages.Count - 1)
            For idx = 1 To o.Stages.Count
                ' Maps each stage to the stage its recirculation comes from. Values above the
                ' stage count are clamped to the last stage, and values of 0 or less are skipped
                ' by the test below. Array slot idx belongs to stage idx + 1, which is the stage
                ' that receives the flow.
                astrRecFromPass(idx - 1) = IIf(o.Stages(CStr(idx)).RecircleFrom <= o.Stages.Count, o.Stages(CStr(idx)).RecircleFrom, o.Stages.Count)
            Next idx
            For idx = LBound(astrRecFromPass) To UBound(astrRecFromPass)
                ' The recirculated flow is read from the receiving stage. For example, if stage 2
                ' takes 10 from stage 3 and stage 3's concentrate is 40, then Out1 carries 30 on
                ' to the old destination and Out2 carries 10 to the convergence in front of stage
                ' 2.
                recVsfeed = o.Stages(CStr(idx + 1)).RecircleStream.Flow.Value
                a = o.Stages(CStr(idx + 1)).RecircleRatio
                If astrRecFromPass(idx) > 0 And recVsfeed > 0 Then
                    '*********************************************************************
                    'if any recirculates exist for the stage, create new objects to do
                    'for them
                    '*********************************************************************
                    oDiv = New cDivergence
                    goRosa.GetWaterImpurityDataXML(oDiv.feed_stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(oDiv.Out1_Stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(oDiv.Out2_Stream, goConfigDB)
                    count = o.Divergences.Count
                    ' New IDs are Count + 1, and each ID is also used as the collection key. Items
                    ' are looked up both by loop position and by stored IDs, so IDs must run
                    ' 1..Count with no gaps.
                    oDiv.ID = count + 1
                    If o.Stages(CStr(astrRecFromPass(idx))).Concentrate_destination_type <> eStage.divergence Then
                        'code here for buides that don't have recirculates, need to set
                        'divergence feed source, divergence feed source, exit source
                        'Also need to set up recirculate/partial system return to bring
                        'recirculate back to system.  If system return already exists, modify
                        'recirculate return to route selected flow around recirculate return
                        '*************************************************************************
                        'note:  if partial system exist, the streams with the same direction
                        'will have one side stream going to the parital system and the
                        'other equal side stream will return to system.  In these cases
                        'must match feed and divergence stream to exit stream to original
                        'feed to recirculate return stream
                        '****************************************************************************
                        oDiv.Feed_source_type = eStage.concentrate
                        oDiv.Feed_source_Idx = o.Stages(CStr(astrRecFromPass(idx))).ID

                        ' The old concentrate destination is copied to Out1 before the lines below
                        ' overwrite it. Swapping this order would lose the downstream link.
                        oDiv.feed_stream.Flow.Value = o.Stages(CStr(astrRecFromPass(idx))).Concentrate_Stream.Flow.Value
                        oDiv.Out1_Destination_type = o.Stages(CStr(astrRecFromPass(idx))).Concentrate_destination_type
                        oDiv.Out1_Destination_Idx = o.Stages(CStr(astrRecFromPass(idx))).Concentrate_Destination_Idx
                        ' The recirculated flow must not be larger than the concentrate flow, or
                        ' Out1 is set to a negative flow.
                        oDiv.Out1_Stream.Flow.Value = oDiv.feed_stream.Flow.Value - recVsfeed
                        o.Stages(CStr(astrRecFromPass(idx))).Concentrate_Destination_Idx = oDiv.ID
                        o.Stages(CStr(astrRecFromPass(idx))).Concentrate_destination_type = eStage.divergence
                    Else
                        '******************************************************************************
                        'now handle it if a side stream already does exist for a partial system,
                        'the recirculate may go around or some part of it could recirculated before
                        'entering the partial system.  Need to match the new divergence and convergence
                        'up to the original feed to and exit from the partial system
                        '******************************************************************************
                        For lcurDiv = 1 To o.Divergences.Count
                            If o.Divergences.Item(lcurDiv).Feed_source_type = eStage.concentrate And _
                                o.Divergences.Item(lcurDiv).Feed_source_Idx = o.Stages(CStr(astrRecFromPass(idx))).ID And _
                                (o.Divergences.Item(lcurDiv).Out1_Destination_type = eStage.concentrate Or _
                                o.Divergences.Item(lcurDiv).Out1_Destination_type = eStage.passConcentrate) Then
                                oDiv.Feed_source_type = eStage.divergenceOut1
                                oDiv.Feed_source_Idx = o.Divergences.Item(lcurDiv).ID

                                oDiv.feed_stream.Flow.Value = o.Divergences.Item(lcurDiv).Out1_Stream.Flow.Value

                                oDiv.Out1_Destination_type = o.Divergences.Item(lcurDiv).Out1_Destination_type
                                oDiv.Out1_Destination_Idx = o.Divergences.Item(lcurDiv).Out1_Destination_Idx
                                oDiv.Out1_Stream.Flow.Value = oDiv.feed_stream.Flow.Value - recVsfeed

                                o.Divergences.Item(lcurDiv).Out1_Destination_type = eStage.divergence
                                o.Divergences.Item(lcurDiv).Out1_Destination_Idx = oDiv.ID
                                Exit For
                            Else
                                'note astrRecFromPass(idx) is the idx of the stage
                                'First need to find the divergence at that stage
                                i = priFndDivinCurStage(o, astrRecFromPass(idx))
                                If i > 0 And i <= o.Divergences.Count Then
                                    oDiv.Feed_source_type = eStage.divergenceOut1
                                    oDiv.Feed_source_Idx = o.Divergences.Item(i).ID

                                    oDiv.feed_stream.Flow.Value = o.Divergences.Item(i).Out1_Stream.Flow.Value

                                    oDiv.Out1_Destination_type = o.Divergences.Item(i).Out1_Destination_type
                                    oDiv.Out1_Destination_Idx = o.Divergences.Item(i).Out1_Destination_Idx
                                    oDiv.Out1_Stream.Flow.Value = oDiv.feed_stream.Flow.Value - recVsfeed

                                    o.Divergences.Item(i).Out1_Destination_type = eStage.divergence
                                    o.Divergences.Item(i).Out1_Destination_Idx = oDiv.ID
                                End If

                            End If
                        Next
                    End If
                    ' In this routine Out2 carries the recirculated part and Out1 carries the
                    ' remainder. The system-level routine below uses the opposite legs.
                    oDiv.Out2_Destination_type = eStage.system
                    oDiv.Out2_Destination_Idx = 0
                    oDiv.Out2_Stream.Flow.Value = recVsfeed
                    'note astrRecFromPass(idx + 1) is the stage to which it goes
                    If astrRecFromPass(idx) < o.Stages.Count Then
                        'do the normal situation of passing the flow to the next stage
                        'always set the source to the next stage equal to the divergence
                        If o.Stages(CStr(astrRecFromPass(idx) + 1)).Feed_source_type = eStage.concentrate Or _
                            (o.Stages(CStr(astrRecFromPass(idx) + 1)).Feed_source_type = eStage.divergenceOut1 And _
                            oDiv.Feed_source_type = eStage.divergenceOut1 And _
                            o.Stages(CStr(astrRecFromPass(idx) + 1)).Feed_source_Idx = oDiv.Feed_source_Idx) Then
                            o.Stages(CStr(astrRecFromPass(idx) + 1)).Feed_source_type = eStage.divergenceOut1
                            o.Stages(CStr(astrRecFromPass(idx) + 1)).Feed_source_Idx = oDiv.ID

                        End If

                    End If

                    oConv = New cConvergence
                    goRosa.GetWaterImpurityDataXML(oConv.Feed1_Stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(oConv.Feed2_Stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(oConv.Out_Stream, goConfigDB)
                    ' Both convergence legs take the temperature of stage 1's feed, whichever
                    ' stage they come from.
                    oConv.Feed1_Stream.Temperature.Value = o.Stages("1").feed_stream.Temperature.Value
                    oConv.Feed2_Stream.Temperature.Value = o.Stages("1").feed_stream.Temperature.Value

                    ' The ID is computed here but the object is added only at the end. Searches
                    ' made in the meantime do not see the new convergence or divergence.
                    oConv.ID = o.Convergences.Count + 1
                    oConv.Feed2_source_Idx = oDiv.ID
                    '***********************************************************************
                    'ID 1 to 5 are reserved for partial system source types/idx 1 and 11
                    'to 15 are reserved for the partial system return.  Thus, a recirculate
                    'convergence added later has a source type (21 to 25) equal to the pass
                    'because the Idx relates to a pass
                    '***********************************************************************
                    oConv.Feed2_source_type = eStage.divergenceOut2
                    oConv.Feed2_Stream.Flow.Value = oDiv.Out2_Stream.Flow.Value
                    If idx = 0 Then
                        '***********************************************************************************
                        'This section accounts for the feed 2 convergence straddling the first stage of
                        'a full I/O partial system.  In this case, feed will get recirculated to the
                        'second stage.  Feed to the first stage will be the convergence and the feed
                        'for the second stage will be the divergence
                        '***********************************************************************************
                        oConv.Feed1_source_Idx = o.Stages(CStr(idx + 1)).Feed_source_Idx
                        oConv.Feed1_source_type = o.Stages(CStr(idx + 1)).Feed_source_type
                        oConv.Feed1_Stream.Flow.Value = o.Stages(CStr(idx + 1)).feed_stream.Flow.Value
                    ElseIf o.Stages(CStr(idx)).Concentrate_destination_type = eStage.divergence Then
                        For lcurDiv = 1 To o.Divergences.Count
                            If o.Divergences.Item(lcurDiv).Feed_source_type = eStage.concentrate And _
                                o.Divergences.Item(lcurDiv).Feed_source_Idx = o.Stages(CStr(idx)).ID Then
                                'note this extra code is here because straddling concentrate divergences messes this
                                'code up.  It automatically assigns the divergence for the concentrate to the
                                'feed 1 stream.  It correctly assigns the feed 2 for the next pass, but it assigns
                                'the divergence from the conc to feed 1 for the next pass which is incorrect.
                                'Needs a convergence for each straddled divergence.  Have the interstage divergences
                                'feeding the partial system recalculate first.   Hard part is getting it into the
                                'ID number schema and adding the the collection.  Need to scan rest of system for

                                oConv.Feed1_source_Idx = o.Divergences.Item(lcurDiv).ID
                                oConv.Feed1_source_type = eStage.divergenceOut1
                                oConv.Feed1_Stream.Flow.Value = o.Divergences.Item(lcurDiv).Out1_Stream.Flow.Value
                                o.Divergences.Item(lcurDiv).Out1_Destination_type = eStage.convergence
                                o.Divergences.Item(lcurDiv).Out1_Destination_Idx = oConv.ID
                                Exit For
                            End If
                        Next
                    Else
                        ' The receiving stage's current feed becomes Feed1, and whatever produced
                        ' it is then redirected into the convergence.
                        oConv.Feed1_source_Idx = o.Stages(CStr(idx + 1)).Feed_source_Idx
                        oConv.Feed1_source_type = o.Stages(CStr(idx + 1)).Feed_source_type
                        oConv.Feed1_Stream.Flow.Value = o.Stages(CStr(idx + 1)).feed_stream.Flow.Value
                        If o.Stages(CStr(idx + 1)).Feed_source_type = eStage.concentrate Then
                            o.Stages(CStr(idx)).Concentrate_destination_type = eStage.convergence
                            o.Stages(CStr(idx)).Concentrate_Destination_Idx = oConv.ID
                        ElseIf o.Stages(CStr(idx + 1)).Feed_source_type = eStage.divergenceOut1 Then
                            i = priFndDivinCurStage(o, idx)
                            If i > 0 And i <= o.Divergences.Count Then
                                o.Divergences.Item(i).Out1_Destination_type = eStage.convergence
                                o.Divergences.Item(i).Out1_Destination_Idx = oConv.ID
                            End If
                        End If
                    End If
                    '*****************************************************************************
                    oConv.CalOutput("modRosaMain:priAssignConcDivInPass")
                    oConv.Out_Destination_Idx = o.Stages(CStr(idx + 1)).ID

                    oConv.Out_Destination_type = eStage.feed
                    o.Stages(CStr(idx + 1)).Feed_source_Idx = oConv.ID
                    o.Stages(CStr(idx + 1)).Feed_source_type = eStage.convergenceOut

                    o.Stages(CStr(idx + 1)).feed_stream.Flow.Value = oConv.Out_Stream.Flow.Value
                    ' Out2 keeps destination type system while its index points at the new
                    ' convergence.
                    oDiv.Out2_Destination_Idx = oConv.ID
                    o.Convergences.Add(oConv, CStr(oConv.ID))

                    o.Divergences.Add(oDiv, CStr(oDiv.ID))
                End If
            Next idx
        End If
        Exit Sub
ErrHan:
        ' Any runtime error jumps here. It is logged and the sub returns, so later stages get no
        ' objects and links already changed stay as they are.
        EH.LogError(Err(), "modRosaMain:priAssignConcDivInPass")

    End Sub
    ''' <summary>
    ''' Returns the position in o.Divergences of the divergence at the end of the chain that starts
    ''' at stage idxStage's concentrate, or 0 if there is none. An error is logged and also gives 0,
    ''' so callers check the result is between 1 and Count.
    ''' </summary>
    Private Function priFndDivinCurStage(ByRef o As cSystemPass, ByVal idxStage As Short) As Short

        '******************************************************************************
        'This function determines in which divergence a stage originates
        'Used in 1 to N pass systems
        '******************************************************************************
        'Called by:  priAssignConcDivInPass
        'Calls: None
        '*******************************************************************************

        Dim i As Short, Src As Short, idxDiv As Short, loopcount As Short
        On Error GoTo ErrHan

        ' Only chain tails are examined, meaning divergences whose Out1 leaves as stage or pass
        ' concentrate.
        For i = 1 To o.Divergences.Count
            If o.Divergences.Item(i).Out1_Destination_type = eStage.concentrate Or _
                o.Divergences.Item(i).Out1_Destination_type = eStage.passConcentrate Then
                idxDiv = i
                Src = 0
                loopcount = 0
                ' Walks back along the feed sources. When a concentrate source is reached, idxDiv
                ' holds the originating stage's ID. Each Feed_source_Idx is used as a position in
                ' o.Divergences.
                While Src <> eStage.concentrate
                    'step backwards through the divergence stack to see if any divergence
                    'is an output of the current stage
                    Src = o.Divergences.Item(idxDiv).Feed_source_type
                    idxDiv = o.Divergences.Item(idxDiv).Feed_source_Idx
                    loopcount = loopcount + 1
                    ' The cap of 50 stops a loop of links from running forever. After the cap is
                    ' hit, the comparison below uses whatever index was reached.
                    If loopcount > 50 Then
                        Exit While
                    End If
                End While
                ' Compares a stage ID with the stage number passed in, so stage IDs must equal
                ' stage numbers.
                If idxDiv = idxStage Then
                    priFndDivinCurStage = i
                    Exit Function
                End If
            End If
        Next
        Exit Function

ErrHan:
        EH.LogError(Err(), "modRosaMain:priFndDivinCurStage")
    End Function
    Private Sub priAssignSysRecircleObjects(ByRef o As cROSAProjItem)
        'Recirculates concentrate from one or more pass to a previous pass
        'The recirculated flow is placed into a divergence and the recirculated stream is
        'passed into a convergence to mix the recirculated with the inlet feed stream
        'creates objects to represent recirculate flows and then sets objects defining system recirculate
        '************************************************************************
        'Called by:  Rosat_Main
        '*************************************************************************
        'note:  recirculate can be from a divergence or the system
        '*************************************************************************
        Dim passFrom As Short, passReturn As Short, oConv As cConvergence
        Dim oDiv As cDivergence


        Dim recVsfeed As Double, count As Short
        Dim passRead As Short
        Dim a As Double
        Dim idxFrom As Short
        Dim ConcTypeTo As Short, ConTypeFrom As Short
        On Error GoTo ErrHan
        If Not o Is Nothing Then
            '***********************************************************************
            'First determine if any recirculates exist.
            'recirculates force the formation of convergences in the passes.  If no
            'recirculates are present, no objects are built.
            For idxFrom = 1 To o.RO_System.Passes.Count
                ' Reset for each pass, so a RecircOption not listed below leaves passReturn at 0
                ' and no objects are built.
                passReturn = 0
                recVsfeed = o.RO_System.Passes.Item(idxFrom).SideStream
                a = o.RO_System.Passes.Item(idxFrom).Conc_Ratio
                ConcTypeTo = eStage.sysFeed
                ConTypeFrom = eStage.passFeed
                ' recirc_from_to sends a pass's concentrate back to its own feed.
                ' recirc_rt_last_pass sends the last pass's concentrate to pass 1.
                ' recirc_same_pass and recirc_none take it from the next pass, or from the same
                ' pass when it is the last one.
                Select Case o.RO_System.Passes.Item(idxFrom).RecircOption

                    Case eRSTYPE.recirc_from_to
                        passReturn = idxFrom

                        passFrom = idxFrom
                    Case eRSTYPE.recirc_rt_last_pass
                        passReturn = 1
                        passFrom = o.RO_System.Passes.Count
                    Case eRSTYPE.recirc_same_pass, eRSTYPE.recirc_none
                        If idxFrom < o.RO_System.Passes.Count Then
                            passFrom = idxFrom + 1
                        Else
                            passFrom = idxFrom
                        End If
                        passReturn = idxFrom
                End Select


                If recVsfeed > 0 And passReturn > 0 Then
                    '*********************************************************************
                    'if any recirculates exist for the stage, create new objects to do
                    'for them
                    '*********************************************************************
                    oDiv = New cDivergence
                    goRosa.GetWaterImpurityDataXML(oDiv.feed_stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(oDiv.Out1_Stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(oDiv.Out2_Stream, goConfigDB)
                    count = o.RO_System.Divergences.Count
                    oDiv.ID = count + 1

                    '******************************************************************************
                    'all full system recirculates/side streams return to the system hence both legs
                    'of the divergence are set to return to the system
                    '******************************************************************************

                    oDiv.Feed_source_type = eStage.passConcentrate
                    oDiv.Feed_source_Idx = o.RO_System.Passes.Item(passFrom).ID

                    oDiv.feed_stream.Flow.Value = o.RO_System.Passes.Item(passFrom).Concentrate_Stream.Flow.Value
                    oDiv.Out1_Destination_type = eStage.system

                    oDiv.Out1_Destination_Idx = 0
                    ' Here Out1 carries the recirculated part. For example, a side stream of 5 on
                    ' a concentrate of 25 gives Out1 = 5 and Out2 = 20.
                    oDiv.Out1_Stream.Flow.Value = recVsfeed
                    oDiv.Out2_Stream.Flow.Value = oDiv.feed_stream.Flow.Value - recVsfeed
                    If o.RO_System.Passes.Count > 1 Then
                        oDiv.Out2_Destination_type = eStage.system
                        '*****************************************************************************
                        'second leg of the divergence returns to the system and goes to the convergence
                        'which contains any partial system returns connected to that stage
                        'Block below finds the convergence
                        'System with Partial system returns have a memory stack where the original
                        'feed replace the divergence with the convergence so the system
                        'does not terminate at the system.  The system feed should
                        'always be identified by the
                        '*****************************************************************************
                        For passRead = 1 To o.RO_System.Convergences.Count
                            ' Finds an existing convergence fed by passFrom's concentrate and
                            ' moves it onto divergence Out2. If none matches, Out2_Destination_Idx
                            ' keeps its initial value.
                            If o.RO_System.Convergences.Item(passRead).Feed2_source_type = eStage.passConcentrate And _
                                    o.RO_System.Convergences.Item(passRead).Feed2_source_Idx = o.RO_System.Passes.Item(passFrom).ID Then
                                'note this double ID has to be done here and can''t be
                                'put into tep.all for partial system feed convergences.
                                'it takes the future convergence ID though the first pass
                                'is an increment to the next point because FindConvDivInSys
                                'keeps adding to the existent convergence ID instead 
                                'of adjusting up at each new stage
                                o.RO_System.Convergences.Item(passRead).Feed2_source_type = eStage.divergenceOut2
                                o.RO_System.Convergences.Item(passRead).Feed2_source_Idx = oDiv.ID
                                o.RO_System.Convergences.Item(passRead).Feed2_Stream.Flow.Value = oDiv.Out2_Stream.Flow.Value
                                oDiv.Out2_Destination_Idx = o.RO_System.Convergences.Item(passRead).ID
                                ' Recalculated because its Feed2 flow has just changed.
                                o.RO_System.Convergences.Item(passRead).CalOutput("modRosaMain:priAssignSysRecircleObjects")
                                Exit For
                            End If
                        Next
                    Else

                        ' With a single pass, the remainder leaves as system concentrate.
                        oDiv.Out2_Destination_type = eStage.sysConcentrate

                    End If
                    '**********************************************************************
                    'adds a convergence that has any partial system return and any stage/system
                    'recirculate return
                    'Note: if a partial system exists, it intereacts with both the 
                    'divergence creating from the side stream and the convergence for the
                    'partial system.
                    '**********************************************************************
                    oConv = New cConvergence
                    goRosa.GetWaterImpurityDataXML(oConv.Feed1_Stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(oConv.Feed2_Stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(oConv.Out_Stream, goConfigDB)
                    oConv.ID = o.RO_System.Convergences.Count + 1

                    '**************************************************************
                    'all stage/system recirculates have a convergence and thus
                    'gets the next ID
                    '***************************************************************

                    oConv.Feed2_source_Idx = oDiv.ID
                    'ID 1 to 5 are reserved for partial system source types/idx 1 and 11
                    'to 15 are reserved for the partial system return.  Thus, a recirculate
                    'convergence added later has a source type (21 to 25) equal to the pass
                    'because the Idx relates to a pass

                    oConv.Feed2_source_type = eStage.divergenceOut1
                    oConv.Feed2_Stream.Flow.Value = oDiv.Out1_Stream.Flow.Value
                    'note passTo must be less than passFrom due to the initial setting
                    'It must also be less than passTo due to pass definition
                    ''***********************************************************************
                    'This section accounts for the feed 2 convergence straddling the first stage of
                    'a full I/O partial system.  In this case, feed will get recirculated to the
                    'second stage.  Feed to the first stage will be the convergence and the feed
                    'for the second stage will be the divergence
                    '***********************************************************************
                    oConv.Feed1_source_Idx = o.RO_System.Passes.Item(passReturn).Feed_source_Idx
                    oConv.Feed1_source_type = o.RO_System.Passes.Item(passReturn).Feed_source_type
                    oConv.Feed1_Stream.Flow.Value = o.RO_System.Passes.Item(passReturn).feed_stream.Flow.Value
                    oConv.CalOutput("modRosaMain:proAssignSysRecircleObjects")
                    oConv.Out_Destination_Idx = o.RO_System.Passes.Item(passReturn).ID

                    oConv.Out_Destination_type = eStage.passFeed

                    o.RO_System.Passes.Item(passReturn).Feed_source_Idx = oConv.ID
                    o.RO_System.Passes.Item(passReturn).Feed_source_type = eStage.convergenceOut
                    o.RO_System.Passes.Item(passFrom).Concentrate_Target_Idx = oDiv.ID
                    o.RO_System.Passes.Item(passFrom).Concentrate_Target_type = eStage.divergence

                    oDiv.Out1_Destination_Idx = oConv.ID

                    o.RO_System.Convergences.Add(oConv, CStr(oConv.ID))
                    o.RO_System.Divergences.Add(oDiv, CStr(oDiv.ID))
                End If
            Next idxFrom

        End If
        Exit Sub
ErrHan:
        EH.LogError(Err(), "modRosaMain:priAssignSysRecircleObjects")

    End Sub
    Private Sub priAssignSysBlendObjects(ByRef o As cROSAProjItem)
        'Recirculates concentrate from one or more pass to a previous pass
        'The recirculated flow is placed into a divergence and the recirculated stream is
        'passed into a convergence to mix the recirculated with the inlet feed stream
        'creates objects to represent recirculate flows and then sets objects defining system recirculate
        '************************************************************************
        'Called by:  Rosat_Main
        '*************************************************************************
        'note:  recirculate can be from a divergence or the system
        '*************************************************************************

        Dim oConv As cConvergence, oDiv As cDivergence, lcurDiv As Short

        Dim count As Short, ocursys As cSystemPass, intPropType As Short, ocurConv As cConvergence
        Dim a, b As Double
        Dim idxTo As Short
        Dim intType As Short
        On Error GoTo ErrHan
        If Not o Is Nothing Then
            '***********************************************************************
            'First determine if any recirculates exist.
            'recirculates force the formation of convergences in the passes.  If no
            'recirculates are present, no objects are built.
            If o.RO_System.bBlendPermeate = True Then
                b = o.RO_System.BlendPermeateFlow.Value
                count = o.RO_System.Passes.Count
                ' Blending is defined only for one or two passes. With one pass the system feed is
                ' split, and with two passes pass 1's permeate is split.
                Select Case count
                    Case 1
                        intType = eStage.sysFeed
                        idxTo = 1
                        a = o.RO_System.feed_stream.Flow.Value
                    Case 2
                        intType = eStage.permeate
                        idxTo = o.RO_System.Passes(count - 1).ID
                        a = o.RO_System.Passes(count - 1).permeate_stream.Flow.Value
                    Case Else
                        ' Err.Raise jumps to ErrHan, which logs the error and builds nothing. This
                        ' runs before the blend flow is checked, so three or more passes log an
                        ' error even when the blend flow is 0.
                        Err.Raise(1010, "ROSAMain:priAssignSysBlendObjects", "Blend not defined for " & count & " passes.")
                End Select
                If b > 0 Then

                    '*********************************************************************
                    'if any blend divergences exist for the system, create new objects
                    oDiv = New cDivergence
                    goRosa.GetWaterImpurityDataXML(oDiv.feed_stream, goConfigDB)

                    goRosa.GetWaterImpurityDataXML(oDiv.Out1_Stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(oDiv.Out2_Stream, goConfigDB)
                    lcurDiv = o.RO_System.Divergences.Count
                    ' The ID must be computed before the Add below, since Add raises Count.
                    oDiv.ID = lcurDiv + 1

                    '******************************************************************************
                    'all full system recirculates/side streams return to the system hence both legs
                    'of the divergence are set to return to the system                    

                    o.RO_System.Divergences.Add(oDiv, CStr(oDiv.ID))
                    oDiv.Feed_source_type = intType
                    oDiv.Feed_source_Idx = idxTo
                    oDiv.feed_stream.Flow.Value = a
                    ' For example, with pass 1 permeate at 100 and a blend of 10, Out2 sends 10
                    ' around the last pass to the product convergence, and Out1 feeds the last
                    ' pass.
                    oDiv.Out2_Destination_type = eStage.convergence
                    oDiv.Out2_Destination_Idx = 0
                    oDiv.Out2_Stream.Flow.Value = b
                    oDiv.Out1_Stream.Flow.Value = a - b
                    oDiv.Out1_Destination_Idx = o.RO_System.Passes(count).ID
                    oDiv.Out1_Destination_type = eStage.passFeed
                    intPropType = o.RO_System.Passes(count).Feed_source_type
                    ' Whatever fed the last pass is rerouted through divergence Out1. Any other
                    ' feed type raises error 1011, which is logged with nothing more built.
                    Select Case intPropType
                        Case eStage.sysFeed
                            o.RO_System.Passes(count).Feed_source_type = eStage.divergenceOut1
                            o.RO_System.Passes(count).Feed_source_Idx = oDiv.ID

                        Case eStage.convergenceOut
                            ' In convergences built by priAssignSysRecircleObjects, Feed1 holds
                            ' the pass's former feed, so that is the leg replaced here.
                            ' Feed_source_Idx is used as a position.
                            ocurConv = o.RO_System.Convergences(o.RO_System.Passes(count).Feed_source_Idx)
                            If ocurConv.Feed1_source_type = eStage.permeate Then
                                ocursys = o.RO_System.Passes(ocurConv.Feed1_source_Idx)
                                ocursys.Permeate_Target_Type = eStage.divergence
                                ocursys.Permeate_Target_Idx = oDiv.ID
                            End If
                            ocurConv.Feed1_source_type = eStage.divergenceOut1
                            ocurConv.Feed1_source_Idx = oDiv.ID
                        Case eStage.permeate
                            ' In a two-pass system the last pass is fed by an earlier pass's
                            ' permeate. That permeate now goes to the divergence instead.
                            ocursys = o.RO_System.Passes(o.RO_System.Passes(count).Feed_source_Idx)
                            ocursys.Permeate_Target_Type = eStage.divergence
                            ocursys.Permeate_Target_Idx = oDiv.ID
                            ocursys = o.RO_System.Passes(count)
                            ocursys.Feed_source_type = eStage.divergenceOut1
                            ocursys.Feed_source_Idx = oDiv.ID
                        Case Else
                            Err.Raise(1011, "ROSAMain:priAssignSysBlendObjects", "Invalid pass " & count & " feed source type")
                    End Select
                    '**********************************************************************
                    'adds a convergence that has any partial system return and any stage/system
                    'recirculate return
                    'Note: if a partial system exists, it intereacts with both the 
                    'divergence creating from the side stream and the convergence for the
                    'partial system.
                    '**********************************************************************

                    oConv = New cConvergence
                    goRosa.GetWaterImpurityDataXML(oConv.Feed1_Stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(oConv.Feed2_Stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(oConv.Out_Stream, goConfigDB)

                    ' The ID is taken before the Add on the next line for the same reason.
                    oConv.ID = o.RO_System.Convergences.Count + 1
                    o.RO_System.Convergences.Add(oConv, CStr(oConv.ID))
                    oConv.Feed1_source_Idx = oDiv.ID
                    oConv.Feed1_source_type = eStage.divergenceOut2
                    oDiv.Out2_Destination_Idx = oConv.ID
                    oConv.Feed2_source_Idx = o.RO_System.Passes.Item(count).ID
                    oConv.Feed2_source_type = eStage.permeate
                    oConv.Feed2_Stream.Flow.Value = o.RO_System.Passes.Item(count).permeate_stream.Flow.Value
                    oConv.Feed1_Stream.Flow.Value = oDiv.Out2_Stream.Flow.Value
                    oConv.CalOutput("modRosaMain:priAssignSysBlendObjects")
                    ' The product convergence mixes the blend (Feed1) with the last pass's
                    ' permeate (Feed2).
                    oConv.Out_Destination_Idx = 1
                    oConv.Out_Destination_type = eStage.product

                    o.RO_System.Passes.Item(count).Permeate_Target_Type = eStage.system
                    o.RO_System.Passes.Item(count).Permeate_Target_Idx = oConv.ID
                End If
            End If
        End If
        Exit Sub
ErrHan:
        EH.LogError(Err(), "modRosaMain:priAssignSysBlendObjects")

    End Sub
End Module
