' Combines two water streams into one. CalOutput sets each feed's Feeding_Fraction from its share
' of the flow, hands both feeds to a temporary cROSAProjItem for mixing, and copies the mixed
' water into Out_Stream while keeping that stream's ID. It then sets the output flow to the sum of
' the feed flows. The constructor creates all three streams and zeroes the feed temperatures, so
' CalOutput can run on a fresh instance. Errors are logged and queued in RosaMain.EH.colMsg rather
' than rethrown.
Imports System.Math
Public Class cConvergence
    Private mvarOut_Stream As cWater
    Private mvarFeed1_source_type As Short

    Private mvarFeed1_Stream As cWater
    Private mvarFeed2_Stream As cWater

    Private mvarFeed2_source_type As Short
    Private mvarOut_Destination_type As Short
    Private mvarFeed1_source_Idx As Short
    Private mvarFeed2_source_Idx As Short
    Private mvarOut_Destination_Idx As Short
    Private mvarPos As cRect
    Private mvarCoordinate As cRect
    Private mvarControl_ID As Integer
    Private mvarID As Short

    Public Sub CalOutput(ByVal sFrom As String)
        On Error GoTo EH
        ' Out_Stream can be set to Nothing through its property, so it is recreated before use.
        If mvarOut_Stream Is Nothing Then mvarOut_Stream = New cWater("cConvergence:CalOutput")

        Dim dTotalFlow As Double
        Dim i As Integer

        Dim mvar As cROSAProjItem
        ' Both feeds must be present; otherwise the method returns with Out_Stream unchanged.
        If (Not (mvarFeed1_Stream Is Nothing) And Not (mvarFeed2_Stream Is Nothing)) Then
            mvar = New cROSAProjItem
            dTotalFlow = mvarFeed1_Stream.Flow.Value + mvarFeed2_Stream.Flow.Value

            ' With flows 30 and 10, the total is 40, giving fractions 0.75 and 0.25. When the
            ' total is zero, Feed1 keeps whatever fraction it already had, and Feed2 still gets
            ' one minus that.
            If dTotalFlow <> 0 Then
                mvarFeed1_Stream.Feeding_Fraction = mvarFeed1_Stream.Flow.Value / dTotalFlow
            End If
            mvarFeed2_Stream.Feeding_Fraction = 1 - mvarFeed1_Stream.Feeding_Fraction

            ' The feeds go into the WaterFeeds of a project item created in this call, under the
            ' keys "1" and "2".
            mvar.WaterFeeds.Add(mvarFeed1_Stream, "1")
            mvar.WaterFeeds.Add(mvarFeed2_Stream, "2")
            mvar.CalWaterMixture("cConvergence:CalOutput")

            ' The output's ID is saved before the copy and restored after it, so the output stream
            ' keeps its own ID whatever CpWaterData writes into that field.
            i = mvarOut_Stream.ID
            mvar.CpWaterData(mvar.WaterFed, mvarOut_Stream, False)
            mvarOut_Stream.ID = i
            ' The flow is set after the copy, so the output always carries the sum of the two feed
            ' flows.
            mvarOut_Stream.Flow.Value = dTotalFlow
        End If
        ' Keeps the normal path from falling into the handler below.
        Exit Sub
EH:
        ' On any error, the message is written to the log file and added to the message
        ' collection, and the method returns with Out_Stream updated only as far as the steps got.
        PrintLine(RosaMain.LogFile, "*Exception in cConvergence:CalOutput: " & Err.Description)
        RosaMain.EH.colMsg.Add(Err.Description)
    End Sub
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


    ''' <summary>
    ''' Coordinate and pos are created on first read, so they never return Nothing. The stream
    ''' properties below do no such check.
    ''' </summary>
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


    Public Property Out_Destination_Idx() As Short
        Get
            Out_Destination_Idx = mvarOut_Destination_Idx
        End Get
        Set(ByVal Value As Short)
            mvarOut_Destination_Idx = Value
        End Set
    End Property


    Public Property Feed2_source_Idx() As Short
        Get
            Feed2_source_Idx = mvarFeed2_source_Idx
        End Get
        Set(ByVal Value As Short)
            mvarFeed2_source_Idx = Value
        End Set
    End Property


    Public Property Feed1_source_Idx() As Short
        Get
            Feed1_source_Idx = mvarFeed1_source_Idx
        End Get
        Set(ByVal Value As Short)
            mvarFeed1_source_Idx = Value
        End Set
    End Property


    Public Property Out_Destination_type() As Short
        Get
            Out_Destination_type = mvarOut_Destination_type
        End Get
        Set(ByVal Value As Short)
            mvarOut_Destination_type = Value
        End Set
    End Property


    Public Property Feed2_source_type() As Short
        Get
            Feed2_source_type = mvarFeed2_source_type
        End Get
        Set(ByVal Value As Short)
            mvarFeed2_source_type = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting either feed to Nothing makes CalOutput skip the whole calculation.
    ''' </summary>
    Public Property Feed2_Stream() As cWater
        Get
            Feed2_Stream = mvarFeed2_Stream
        End Get
        Set(ByVal Value As cWater)
            mvarFeed2_Stream = Value
        End Set
    End Property
    Public Property Feed1_Stream() As cWater
        Get
            Feed1_Stream = mvarFeed1_Stream
        End Get
        Set(ByVal Value As cWater)
            mvarFeed1_Stream = Value
        End Set
    End Property

    Public Property Feed1_source_type() As Short
        Get
            Feed1_source_type = mvarFeed1_source_type
        End Get
        Set(ByVal Value As Short)
            mvarFeed1_source_type = Value
        End Set
    End Property


    Public Property Out_Stream() As cWater
        Get
            Out_Stream = mvarOut_Stream
        End Get
        Set(ByVal Value As cWater)
            mvarOut_Stream = Value
        End Set
    End Property

    Public Sub New()
        mvarOut_Stream = New cWater("cConvergence:Out_Stream")
        mvarFeed1_Stream = New cWater("cConvergence:Feed1")
        mvarFeed2_Stream = New cWater("cConvergence:Feed2")
        ' Both feed temperatures start at 0 until callers assign values.
        mvarFeed1_Stream.Temperature.Value = 0
        mvarFeed2_Stream.Temperature.Value = 0
    End Sub
End Class
