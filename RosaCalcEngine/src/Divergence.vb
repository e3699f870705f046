''' <summary>
''' Splits one feed stream into two outflows. perform_calculations first copies the feed into both
''' outputs with copy_from, then limits FixedFlow to the feed's flow. OutFlow2 takes that limited
''' amount and OutFlow1 keeps the rest. For example, a feed of 10 with FixedFlow 4 gives OutFlow1 6
''' and OutFlow2 4. FixedFlow 12 gives OutFlow1 0 and OutFlow2 10. Only flow is adjusted after the
''' copy, so any other stream values come from copy_from. The constructor creates all three streams,
''' but the setters let a caller put other Stream objects in their place. CalcFlag starts at 0 and
''' is only stored here.
''' </summary>
Class Divergence

    Private mvarFeed As Stream
    Private mvarOutFlow1 As Stream
    Private mvarOutFlow2 As Stream
    Private mvarFixedFlow As Double
    Private mvarID As String
    Private mvarCalcFlag As Integer = 0
    Public Sub New()
        mvarFeed = New Stream("Divergence")
        mvarOutFlow1 = New Stream("Divergence")
        mvarOutFlow2 = New Stream("Divergence")
    End Sub
    Public Function perform_calculations() As Short

        'This divides an inflow into two. One is a fixed flow
        'The other is the remainder.

        mvarOutFlow1.copy_from(mvarFeed, "Divergence.perform_calcs")
        mvarOutFlow2.copy_from(mvarFeed, "Divergence.perform_calcs")
        Dim limitedFlow As Double
        limitedFlow = mvarFixedFlow

        If limitedFlow > mvarFeed.flow Then limitedFlow = mvarFeed.flow
        mvarOutFlow1.flow = mvarOutFlow1.flow - limitedFlow
        mvarOutFlow2.flow = limitedFlow
    End Function
    Public Property ID() As String
        Get
            ID = mvarID
        End Get
        Set(ByVal Value As String)
            mvarID = Value
        End Set
    End Property
    Public Property FixedFlow() As Double
        Get
            FixedFlow = mvarFixedFlow
        End Get
        Set(ByVal Value As Double)
            mvarFixedFlow = Value
        End Set
    End Property
    Public Property OutFlow2() As Stream
        Get
            OutFlow2 = mvarOutFlow2
        End Get
        Set(ByVal Value As Stream)
            mvarOutFlow2 = Value
        End Set
    End Property
    Public Property OutFlow1() As Stream
        Get
            OutFlow1 = mvarOutFlow1
        End Get
        Set(ByVal Value As Stream)
            mvarOutFlow1 = Value
        End Set
    End Property
    Public Property Feed() As Stream
        Get
            Feed = mvarFeed
        End Get
        Set(ByVal Value As Stream)
            mvarFeed = Value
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
