''' <summary>
''' Holds a membrane system's streams, units and lookup lists, builds the order in which units are
''' calculated, and runs that order until its recycle and pump loops have converged. SetCalcOrder
''' runs first: it walks the stream graph from Feed and fills CalcOrder with unit entries and
''' loop-closing stream entries. DoCalc then steps through CalcOrder, calling each unit's
''' perform_calculations and jumping back to a loop's start position whenever a closing stream finds
''' that loop open. Units are handled as Object through late binding and told apart by TypeName.
''' </summary>
Public Class ROSystem

    Private mvarFeed As Stream
    Private mvarPermeate As Stream
    Private mvarConcentrate As Stream
    Private mFilePath As String
    Private mvarStreamList As colStreams
    Private mvarSoluteList As colComponents
    Private mvarMembraneList As colMembranes
    Private mvarElementTypeList As colElementTypes
    Private mvarCalcOrder As colCalcOrder
    Private mvarSystemName As String
    Private mvarNF As Boolean

    Sub New()
        mvarSoluteList = SysSoluteList
        mvarStreamList = New colStreams
        mvarMembraneList = New colMembranes
        mvarElementTypeList = New colElementTypes
        mvarCalcOrder = New colCalcOrder
    End Sub
    Public ReadOnly Property MembraneList() As colMembranes
        Get
            MembraneList = mvarMembraneList
        End Get

    End Property
    Public ReadOnly Property ElementTypeList() As colElementTypes
        Get
            ElementTypeList = mvarElementTypeList
        End Get

    End Property
    Public ReadOnly Property SoluteList() As colComponents
        Get
            SoluteList = mvarSoluteList
        End Get

    End Property
    Public ReadOnly Property StreamList() As colStreams
        Get
            StreamList = mvarStreamList
        End Get
    End Property
    Public ReadOnly Property CalcOrder() As colCalcOrder
        Get
            CalcOrder = mvarCalcOrder
        End Get
    End Property
    Public Property SystemName() As String
        Get
            SystemName = mvarSystemName
        End Get
        Set(ByVal Value As String)
            mvarSystemName = value
        End Set
    End Property
    Public Property Concentrate() As Stream
        Get
            Concentrate = mvarConcentrate
        End Get
        Set(ByVal Value As Stream)
            mvarConcentrate = value
        End Set
    End Property
    Public Property Permeate() As Stream
        Get
            Permeate = mvarPermeate
        End Get
        Set(ByVal Value As Stream)
            mvarPermeate = value
        End Set
    End Property
    Public Property Feed() As Stream
        Get
            Feed = mvarFeed
        End Get
        Set(ByVal Value As Stream)
            mvarFeed = value
        End Set
    End Property
    Public Property FilePath() As String
        Get
            FilePath = mFilePath
        End Get
        Set(ByVal Value As String)
            mFilePath = value
        End Set
    End Property
	''' <summary>
	''' Runs CalcOrder by position. Each backward jump counts as one iteration, and the walk stops
	''' after 2000 iterations. nErr keeps only the last unit's status, and no status stops the walk.
	''' </summary>
	Public Sub DoCalc()
        Dim cComplexCalc As Boolean
        Dim colCalcOrderObject As CalcUnit
        Dim objUnit As Object
        Dim nErr As Short
        Dim nObjectIndex As Short
        Dim nTmpIndex As Short
        Dim nIteration As Short
        Dim sTypeName As String
        Dim MsgString As String
        Dim tBegin As Single
        Dim tEnd As Single

        On Error GoTo Err_DoCalc

        tBegin = Timer
        cComplexCalc = False
        nErr = 0
        nIteration = 1
        nObjectIndex = 1
        nCurrentIteration = 0
        While nObjectIndex <= mvarCalcOrder.Count And nIteration < 2000
            colCalcOrderObject = mvarCalcOrder.Item(nObjectIndex)
            objUnit = colCalcOrderObject.cObject
            sTypeName = TypeName(objUnit)
            Select Case sTypeName
                Case "Stream"
                    ' A stream entry checks the unit at each stored start position. The first open
                    ' loop sends the walk back to that position (minus 1 because of the increment
                    ' below), so that unit and everything after it are recalculated.
                    For nTmpIndex = 1 To colCalcOrderObject.BeginCount
                        If Not mvarCalcOrder.Item(colCalcOrderObject(nTmpIndex)).cObject.LoopClosed Then
                            nObjectIndex = colCalcOrderObject(nTmpIndex) - 1
                            nIteration = nIteration + 1
                            nCurrentIteration = nIteration
                            Exit For
                        End If
                    Next
                Case "Stage"
                    nErr = objUnit.perform_calculations(cComplexCalc)
                Case "Convergence"
                    nErr = objUnit.perform_calculations
                Case "Divergence"
                    nErr = objUnit.perform_calculations
                Case "pHadjust"
                    nErr = objUnit.perform_calculations
            End Select
            nObjectIndex = nObjectIndex + 1
            ' When mvarNF is set, finishing a rough pass asks the user whether to rerun from
            ' position 1 with ComplexCalc True. This can happen only once, because ComplexCalc
            ' then stays True.
            If nObjectIndex > mvarCalcOrder.Count And mvarNF And Not cComplexCalc Then
                If MsgBox("A rough calculation has been completed.  Would you like to continue refinement of the system calculations? ", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    nObjectIndex = 1
                    cComplexCalc = True
                    tBegin = Timer
                End If
            End If
        End While

        ' With On Error active, this raise jumps to Err_DoCalc, so the non-convergence text goes
        ' to EH.colMsg and the summary below is skipped.
        If nIteration >= 2000 Then Err.Raise(-2147220504, "DoCalc", "*The ROSA calculation engine failed to converge in " & CStr(2000) & " iterations.  Please review your design and make changes to allow ROSA to complete the calculation.")
        ' Each run appends to SystemName, so repeated runs pile up the suffix.
        mvarSystemName = mvarSystemName & "  iter: " & CStr(nIteration) & "  err: " & CStr(nErr)

        tEnd = Timer
        MsgString = "Converged in " & CStr(nIteration) & " iterations. Max set at " & CStr(2000) & ". Elapsed: " & tEnd - tBegin
        EH.colMsg.Add(MsgString)

        Exit Sub

Err_DoCalc:
        EH.colMsg.Add(Err.Description)

    End Sub

    ''' <summary>
    ''' Builds CalcOrder from the system feed, following each stream to the unit that takes it in
    ''' (FlowsTo). A unit is placed once all its feeds are calculated; a convergence whose missing
    ''' feed comes back from its own outflow opens a recycle loop, and that feed is marked EndLoop.
    ''' Each output stream that closes loops (a recycle back to a placed convergence, or the
    ''' control stream of a variable pump) is placed after its unit, with the positions where those
    ''' loops begin. CalcFlag holds a unit's position and marks a stream as calculated.
    ''' </summary>
    Public Sub SetCalcOrder()
        On Error GoTo Err_SetCalcOrder
        mvarCalcOrder = New colCalcOrder
        mvarFeed.CalcFlag = 1
        PlaceUnit(mvarFeed, 0)
        Exit Sub

Err_SetCalcOrder:
        EH.colMsg.Add("*Exception in ROSystem:SetCalcOrder: " & Err.Description)
    End Sub
    ''' <summary>
    ''' Depth-first placement: the unit fed by oStream is placed once all its feeds are ready, then
    ''' each of its outputs is followed. nDepth goes up by one for each recycle opened at a
    ''' convergence and for a pumped stage, and down by the number of loops an output closes.
    ''' </summary>
    Private Sub PlaceUnit(ByVal oStream As Stream, ByVal nDepth As Short)
        Dim oUnit As Object = oStream.FlowsTo
        Dim oFeed, oOut As Stream
        Dim oEntry As CalcUnit
        Dim nLoops As Integer
        If oUnit Is Nothing Then Exit Sub
        If oUnit.CalcFlag > 0 Then Exit Sub
        For Each oFeed In UnitFeeds(oUnit)
            If oFeed.CalcFlag = 0 Then
                ' A missing feed is allowed only at a convergence that reaches itself again
                ' through its outflow; any other unit is placed later, when the walk arrives
                ' through its last feed. For Feed → convergence C → stage → divergence whose
                ' OutFlow2 returns to C: C takes position 1 with that return stream marked
                ' EndLoop, the stage takes 2 and the divergence 3, then the return stream is
                ' entered with start position 1.
                If TypeName(oUnit) <> "Convergence" OrElse Not FlowsBackTo(oUnit, oUnit.OutFlow, New Collection) Then Exit Sub
                oFeed.EndLoop = True
                oUnit.InLoop = True
                nDepth = nDepth + 1
            End If
        Next
        If TypeName(oUnit) = "Stage" AndAlso oUnit.InLoop Then nDepth = nDepth + 1
        mvarCalcOrder.Add(nDepth, oUnit, 0)
        ' A unit's CalcFlag is its 1-based position in CalcOrder, which a closing stream entry
        ' stores as the loop start.
        oUnit.CalcFlag = mvarCalcOrder.Count
        For Each oOut In UnitOutputs(oUnit)
            ' Outputs count as calculated as soon as their unit is placed, so the units they feed
            ' see them as ready.
            oOut.CalcFlag = 1
            nLoops = 0
            ' A stream closes a loop when its LoopsTo unit, or for a recycle stream its FlowsTo
            ' convergence, is already placed; its entry then goes right after its unit.
            If Not oOut.LoopsTo Is Nothing AndAlso oOut.LoopsTo.CalcFlag > 0 Then nLoops = nLoops + 1
            If oOut.EndLoop AndAlso oOut.FlowsTo.CalcFlag > 0 Then nLoops = nLoops + 1
            If nLoops > 0 Then
                oEntry = mvarCalcOrder.Add(nDepth, oOut, nLoops)
                If Not oOut.LoopsTo Is Nothing AndAlso oOut.LoopsTo.CalcFlag > 0 Then oEntry(1) = oOut.LoopsTo.CalcFlag
                If oOut.EndLoop AndAlso oOut.FlowsTo.CalcFlag > 0 Then oEntry(1) = oOut.FlowsTo.CalcFlag
            End If
            ' For a closing recycle this call returns at once, because the convergence is already
            ' placed.
            PlaceUnit(oOut, nDepth - nLoops)
        Next
    End Sub
    ''' <summary>
    ''' Depth-first search from oStream along FlowsTo and each unit's outputs that returns True once
    ''' oTarget is reached. colSeen holds the units already expanded, so any other cycle ends that
    ''' path with False instead of recursing forever.
    ''' </summary>
    Private Function FlowsBackTo(ByVal oTarget As Object, ByVal oStream As Stream, ByVal colSeen As Collection) As Boolean
        Dim oUnit As Object = oStream.FlowsTo
        Dim oSeen As Object
        Dim oOut As Stream
        If oUnit Is Nothing Then Return False
        If oUnit Is oTarget Then Return True
        For Each oSeen In colSeen
            If oSeen Is oUnit Then Return False
        Next
        colSeen.Add(oUnit)
        For Each oOut In UnitOutputs(oUnit)
            If FlowsBackTo(oTarget, oOut, colSeen) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Types not named here fall back to a single Feed, and in UnitOutputs to a single OutFlow,
    ''' read through late binding.
    ''' </summary>
    Private Function UnitFeeds(ByVal oUnit As Object) As Stream()
        Select Case TypeName(oUnit)
            Case "Stage" : Return New Stream() {oUnit.Feed_Stream}
            Case "Convergence" : Return New Stream() {oUnit.Feed1, oUnit.Feed2}
            Case Else : Return New Stream() {oUnit.Feed}
        End Select
    End Function
    Private Function UnitOutputs(ByVal oUnit As Object) As Stream()
        Select Case TypeName(oUnit)
            Case "Stage" : Return New Stream() {oUnit.Permeate_Stream, oUnit.Concentrate_Stream}
            Case "Divergence" : Return New Stream() {oUnit.OutFlow1, oUnit.OutFlow2}
            Case Else : Return New Stream() {oUnit.OutFlow}
        End Select
    End Function

End Class
