''' <summary>
''' Describes one entry in a calculation order: a loop depth, the object to compute (Cobject), a
''' loop count and an end stream. The default BeginLoop property keeps up to ten numbers in slots 1
''' to 10 in descending order. The setter ignores its index. It walks the filled slots, swapping the
''' incoming value with any smaller entry, and carries the smaller one onward before appending it.
''' For example, slots 5, 2 plus 3 become 5, 3, 2. Once ten are stored the count stops growing and
''' slot 10 takes the smallest value. Reading an index outside 1 to 10 returns 0.
''' </summary>
Public Class CalcUnit

    Private mvarLoopDepth As Integer
    Private mvarCobject As Object
    Private mvarLoopCount As Integer
    Private mvarBeginLoopCount As Integer
    Private mvarEndStream As Stream
    Private mvarBeginLoopCol(10) As Integer
    Public Property LoopCount() As Integer
        Get
            LoopCount = mvarLoopCount
        End Get
        Set(ByVal Value As Integer)
            mvarLoopCount = Value
        End Set
    End Property
    Public Property Cobject() As Object
        Get
            Cobject = mvarCobject
        End Get
        Set(ByVal Value As Object)
            mvarCobject = Value
        End Set
    End Property
    Public Property LoopDepth() As Short
        Get
            LoopDepth = CShort(mvarLoopDepth)
        End Get
        Set(ByVal Value As Short)
            mvarLoopDepth = Value
        End Set
    End Property
    Public Property EndStream() As Stream
        Get
            EndStream = mvarEndStream
        End Get
        Set(ByVal Value As Stream)
            mvarEndStream = Value
        End Set
    End Property
    Default Public Property BeginLoop(ByVal idx As Short) As Short
        'Insert the value in descending order in 
        'an array of size 10.
        Get
            If (0 < idx) And (idx < 11) Then
                BeginLoop = CShort(mvarBeginLoopCol(idx))
            Else
                BeginLoop = 0
            End If
        End Get

        Set(ByVal Value As Short)

            Dim idx_idx As Short
            Dim x As Object 'value temporarily moved down array

            For idx_idx = 1 To CShort(mvarBeginLoopCount)
                If mvarBeginLoopCol(idx_idx) < Value Then
                    x = mvarBeginLoopCol(idx_idx)
                    mvarBeginLoopCol(idx_idx) = Value
                    Value = CShort(x)
                End If

            Next
            If mvarBeginLoopCount < 10 Then
                mvarBeginLoopCount = mvarBeginLoopCount + 1
            End If
            mvarBeginLoopCol(mvarBeginLoopCount) = Value
        End Set
    End Property

    Public ReadOnly Property BeginCount() As Short
        Get
            BeginCount = CShort(mvarBeginLoopCount)
        End Get
    End Property

End Class
