''' <summary>
''' Merges two feeds into one outflow. Inside a recycle loop it also reports through LoopClosed
''' whether the loop has converged.
''' </summary>
Class Convergence

    Private mvarFeed1 As Stream
    Private mvarFeed2 As Stream
    Private mvarOutFlow As Stream
    Private mvarID As String
    Private mvarInLoop As Boolean
    Private mvarLoopClosed As Boolean
    Private mvarCalcFlag As Integer = 0
    Public Sub New()
        mvarFeed1 = New Stream("Convergence")
        mvarFeed2 = New Stream("Convergence")
        mvarOutFlow = New Stream("Convergence")
    End Sub

    Public Function perform_calculations() As Short

        Dim save_P As Double
        ' Inside a loop, the feed marked EndLoop gets the other feed's pressure for the merge. If
        ' Feed1 is not marked, Feed2 is treated as the marked one.
        If mvarInLoop Then
            'This is a stage that was part of a recycle loop. mvarLoopClosed 
            'must have been set to true by now.
            'So the inflows will be from within the loop and from outside.
            'Sometimes the ioutside will be present and sometimes not.
            'When the outside stream flow is zero the P will also be zero
            'and the pH will be 7. ISSUE:Will this cause a bug later on if the
            'temperature is not 25 degrees??
            If mvarFeed1.EndLoop Then
                save_P = mvarFeed1.Pressure
                mvarFeed1.Pressure = mvarFeed2.Pressure
            Else
                save_P = mvarFeed2.Pressure
                mvarFeed2.Pressure = mvarFeed1.Pressure
            End If
        End If
        ' Both inputs carry the same pressure during this merge.
        mvarOutFlow.merge_streams(mvarFeed1, mvarFeed2)
        If mvarInLoop Then
            'This is a stage that was part of a recycle loop. mvarLoopClosed 
            'must have been set to true by now.
            'So the inflows will be from within the loop and from outside.
            'Sometimes the ioutside will be present and sometimes not.
            'When the outside stream flow is zero the P will also be zero
            'and the pH will be 7. ISSUE:Will this cause a bug later on if the
            'temperature is not 25 degrees??
            If mvarFeed1.EndLoop Then
                ' Restore the saved pressure so the loop stream keeps its own value after the
                ' merge.
                mvarFeed1.Pressure = save_P
            Else
                mvarFeed2.Pressure = save_P
            End If
        End If

    End Function
    Public ReadOnly Property LoopClosed() As Boolean
        Get
            'Compare outflow with merged Feed 
            'check totals.
            'If flow and conc of each solute = same within 1% 
            'AND pH equal -return TRUE
            Dim test As Stream = New Stream("Convergence.LoopClosed")
            Dim idx As Integer
            ' Merging into a fresh stream leaves OutFlow untouched by the check.
            test.merge_streams(mvarFeed1, mvarFeed2)
            ' Flow must match within 1% of the merged flow. A merged flow of 100 accepts 99 to
            ' 101. A merged flow of zero accepts only an exact match.
            LoopClosed = (Math.Abs(mvarOutFlow.flow - test.flow) <= 0.01 * test.flow)
            ' pH uses an absolute tolerance below 0.01, not a percentage.
            LoopClosed = LoopClosed And (Math.Abs(mvarOutFlow.pH - test.pH) < 0.01)
            ' Solutes are compared by position, so OutFlow must list at least as many solutes, in
            ' the same order, as the merged stream.
            For idx = 1 To test.Solute.Count
                LoopClosed = LoopClosed And (Math.Abs(mvarOutFlow.Solute(idx).Concentration - test.Solute(idx).Concentration) <= 0.01 * test.Solute(idx).Concentration)
            Next
        End Get

    End Property
    Public Property InLoop() As Boolean
        Get
            InLoop = mvarInLoop
        End Get
        Set(ByVal Value As Boolean)
            mvarInLoop = Value
        End Set
    End Property
    Public Property ID() As String
        Get
            ID = mvarID
        End Get
        Set(ByVal Value As String)
            mvarID = Value
        End Set
    End Property
    Public Property OutFlow() As Stream
        Get
            OutFlow = mvarOutFlow
        End Get
        Set(ByVal Value As Stream)
            mvarOutFlow = Value
        End Set
    End Property
    Public Property Feed2() As Stream
        Get
            Feed2 = mvarFeed2
        End Get
        Set(ByVal Value As Stream)
            mvarFeed2 = Value
        End Set
    End Property
    Public Property Feed1() As Stream
        Get
            Feed1 = mvarFeed1
        End Get
        Set(ByVal Value As Stream)
            mvarFeed1 = Value
        End Set
    End Property
    Public Property CalcFlag() As Integer
        Get
            CalcFlag = mvarCalcFlag
        End Get
        Set(ByVal Value As Integer)
            mvarCalcFlag = Value
        End Set
    End Property



End Class
