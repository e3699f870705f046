''' <summary>
''' Stores the state of a point where one feed stream is divided into two outgoing streams: three
''' cWater streams created with their own labels, a source type and index for the feed, and a
''' destination type and index for each output, all as Short. Every member is a plain get/set pair
''' except pos and Coordinate, whose getters create a new cRect when the stored one is Nothing. This
''' means those two never return Nothing, even after Nothing has been assigned to them. No flow
''' calculation is done here, so the values are filled in and read by other code.
''' </summary>
Public Class cDivergence

    Private mvarFeed_Stream As New cWater("cDivergence:Feed_Stream")
    Private mvarOut1_Stream As New cWater("cDivergence:Out1_Stream")
    Private mvarOut2_Stream As New cWater("cDivergence:Out2_Stream")
    Private mvarFeed_source_type As Short
    Private mvarFeed_source_Idx As Short
    Private mvarOut1_Destination_Idx As Short
    Private mvarOut2_Destination_Idx As Short
    Private mvarOut1_Destination_type As Short
    Private mvarOut2_Destination_type As Short
    Private mvarPos As cRect
    Private mvarCoordinate As cRect
    Private mvarControl_ID As Integer
    Private mvarID As Short

    Public Property ID() As Short
        Get
            ID = mvarID
        End Get
        Set(ByVal Value As Short)
            mvarID = Value
        End Set
    End Property

    Public Property Control_ID() As Integer
        Get
            Control_ID = mvarControl_ID
        End Get
        Set(ByVal Value As Integer)
            mvarControl_ID = Value
        End Set
    End Property

    Public Property Coordinate() As cRect
        Get
            If mvarCoordinate Is Nothing Then
                mvarCoordinate = New cRect
            End If
            Coordinate = mvarCoordinate
        End Get
        Set(ByVal Value As cRect)
            mvarCoordinate = Value
        End Set
    End Property

    Public Property pos() As cRect
        Get
            If mvarPos Is Nothing Then
                mvarPos = New cRect
            End If
            pos = mvarPos
        End Get
        Set(ByVal Value As cRect)
            mvarPos = Value
        End Set
    End Property

    Public Property Out2_Destination_type() As Short
        Get
            Out2_Destination_type = mvarOut2_Destination_type
        End Get
        Set(ByVal Value As Short)
            mvarOut2_Destination_type = Value
        End Set
    End Property

    Public Property Out1_Destination_type() As Short
        Get
            Out1_Destination_type = mvarOut1_Destination_type
        End Get
        Set(ByVal Value As Short)
            mvarOut1_Destination_type = Value
        End Set
    End Property

    Public Property Out2_Destination_Idx() As Short
        Get
            Out2_Destination_Idx = mvarOut2_Destination_Idx
        End Get
        Set(ByVal Value As Short)
            mvarOut2_Destination_Idx = Value
        End Set
    End Property

    Public Property Out1_Destination_Idx() As Short
        Get
            Out1_Destination_Idx = mvarOut1_Destination_Idx
        End Get
        Set(ByVal Value As Short)
            mvarOut1_Destination_Idx = Value
        End Set
    End Property

    Public Property Feed_source_Idx() As Short
        Get
            Feed_source_Idx = mvarFeed_source_Idx
        End Get
        Set(ByVal Value As Short)
            mvarFeed_source_Idx = Value
        End Set
    End Property

    Public Property Feed_source_type() As Short
        Get
            Feed_source_type = mvarFeed_source_type
        End Get
        Set(ByVal Value As Short)
            mvarFeed_source_type = Value
        End Set
    End Property

    Public Property Out2_Stream() As cWater
        Get
            Out2_Stream = mvarOut2_Stream
        End Get
        Set(ByVal Value As cWater)
            mvarOut2_Stream = Value
        End Set
    End Property

    Public Property Out1_Stream() As cWater
        Get
            Out1_Stream = mvarOut1_Stream
        End Get
        Set(ByVal Value As cWater)
            mvarOut1_Stream = Value
        End Set
    End Property

    Public Property feed_stream() As cWater
        Get
            feed_stream = mvarFeed_Stream
        End Get
        Set(ByVal Value As cWater)
            mvarFeed_Stream = Value
        End Set
    End Property

End Class
