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

    ''' <summary>
    ''' The solute list comes from SysSoluteList; the other lists start empty.
    ''' </summary>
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
	''' Walks the calc order, solving each unit in turn. A Stream entry closes a pump loop: if any
	''' unit it lists has not closed, control jumps back to that unit and the iteration count rises.
	''' Iterations are capped at 2000.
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
                    For nTmpIndex = 1 To colCalcOrderObject.BeginCount
                        ' Reading LoopClosed resets or widens the pump search, so extra reads
                        ' change the outcome.
                        If Not mvarCalcOrder.Item(colCalcOrderObject(nTmpIndex)).cObject.LoopClosed Then
                            ' Minus one because the index is incremented at the end of the pass.
                            nObjectIndex = colCalcOrderObject(nTmpIndex) - 1
                            nIteration = nIteration + 1
                            nCurrentIteration = nIteration
                            Exit For
                        End If
                    Next
                Case "Stage"
                    ' Stages get the ComplexCalc flag by reference; the other unit types take no
                    ' arguments. All calls are late bound.
                    nErr = objUnit.perform_calculations(cComplexCalc)
                Case "Convergence"
                    nErr = objUnit.perform_calculations
                Case "Divergence"
                    nErr = objUnit.perform_calculations
                Case "pHadjust"
                    nErr = objUnit.perform_calculations
            End Select
            ' nErr holds only the status of the last unit run.
            nObjectIndex = nObjectIndex + 1
            ' With mvarNF set, the first full pass is a rough one. A Yes answer restarts from the
            ' first unit with ComplexCalc on and resets the timer but keeps the iteration count,
            ' so both passes share the 2000 cap.
            If nObjectIndex > mvarCalcOrder.Count And mvarNF And Not cComplexCalc Then
                If MsgBox("A rough calculation has been completed.  Would you like to continue refinement of the system calculations? ", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    nObjectIndex = 1
                    cComplexCalc = True
                    tBegin = Timer
                End If
            End If
        End While

        ' The raised error goes to Err_DoCalc, which logs only its description and skips the
        ' convergence message.
        If nIteration >= 2000 Then Err.Raise(-2147220504, "DoCalc", "*The ROSA calculation engine failed to converge in " & CStr(2000) & " iterations.  Please review your design and make changes to allow ROSA to complete the calculation.")
        mvarSystemName = mvarSystemName & "  iter: " & CStr(nIteration) & "  err: " & CStr(nErr)

        tEnd = Timer
        MsgString = "Converged in " & CStr(nIteration) & " iterations. Max set at " & CStr(2000) & ". Elapsed: " & tEnd - tBegin
        EH.colMsg.Add(MsgString)

        Exit Sub

Err_DoCalc:
        EH.colMsg.Add(Err.Description)

    End Sub

End Class
