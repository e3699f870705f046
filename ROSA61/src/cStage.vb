' Holds one stage's setup and its computed water streams: the pressure vessels, the feed,
' concentrate, permeate and recirculation streams, a booster pump, plumbing pressure drop, back
' pressure, average flux, and the indices and types that say where feed comes from and where
' permeate and concentrate go. The constructor creates the vessel collection, all four streams and
' a default plumbing pressure drop. The other object-valued properties are created on their first
' Get. The stream properties are never created on read, so a stream set to Nothing stays Nothing.
' Scalar properties only store what they are given.
Option Strict Off
Option Explicit On 
Public Class cStage
    Sub New()
        ' The default pressure drop is Value 5 with Unit_Index 1, and index 1 is the one
        ' cState.PressUnit maps to "psig". If the field is later reset to Nothing, the getter
        ' rebuilds a bare cQty without these defaults.
        mvarPressDropInPlumbing = New cQty
        mvarPressDropInPlumbing.Value = 5
        mvarPressDropInPlumbing.Unit_Index = 1
        mvarPressureVessels = New colPVs
        ' Each stream is built with its own label argument, so the feed, concentrate, permeate and
        ' recirculation streams are four separate objects from the start.
        mvarFeed_Stream = New cWater("cStage:Feed_Stream")
        mvarConcentrate_Stream = New cWater("cStage:Concentrate_Stream")
        mvarPermeate_Stream = New cWater("cStage:Permeate_Stream")
        mvarRecircleFlow = New cWater("cStage:RecircleFlow")
    End Sub
    ''' <summary>
    ''' The ratio is stored as given, with no range check and no link to RecircleStream or
    ''' RecircleFrom.
    ''' </summary>
    Public Property RecircleRatio() As Double
        Get
            RecircleRatio = mvarRecircleRatio
        End Get
        Set(ByVal val As Double)
            mvarRecircleRatio = val
        End Set
    End Property
    Public Property Num_PVs() As Short
        Get
            Num_PVs = mvarNum_PVs
        End Get
        Set(ByVal val As Short)
            mvarNum_PVs = val
        End Set
    End Property
    ''' <summary>
    ''' The value is only stored here and is not checked against the stage count.
    ''' </summary>
    Public Property RecircleFrom() As Short
        'This feature will allow the stage to recircle
        'stream to the other stage or back to itself.
        Get
            RecircleFrom = mvarRecircleFrom
        End Get
        Set(ByVal val As Short)
            mvarRecircleFrom = val
        End Set
    End Property
    ''' <summary>
    ''' The property name differs from its backing field mvarRecircleFlow, which the constructor
    ''' fills first.
    ''' </summary>
    Public Property RecircleStream() As cWater
        Get
            RecircleStream = mvarRecircleFlow
        End Get
        Set(ByVal val As cWater)
            mvarRecircleFlow = val
        End Set
    End Property
    Public Property Ave_Flux() As cQty 'gal/ft²/d
        Get
            ' The getter never returns Nothing. If a caller sets Ave_Flux to Nothing, the next
            ' read stores and returns a new empty cQty.
            If mvarAve_Flux Is Nothing Then
                mvarAve_Flux = New cQty
            End If
            Ave_Flux = mvarAve_Flux
        End Get
        Set(ByVal Val As cQty)
            mvarAve_Flux = Val
        End Set
    End Property
    Public Property BackPressure() As cQty
        Get
            ' BackPressure uses the same create-on-read rule, so callers can write to its members
            ' without checking for Nothing.
            If mvarBackPressure Is Nothing Then
                mvarBackPressure = New cQty
            End If
            BackPressure = mvarBackPressure
        End Get
        Set(ByVal Val As cQty)
            mvarBackPressure = Val
        End Set
    End Property
    Public Property PressDropInPlumbing() As cQty  'Plumbing pressure drop assumption in psi
        Get
            ' A cQty rebuilt here does not get the constructor's Value 5 and Unit_Index 1.
            If mvarPressDropInPlumbing Is Nothing Then
                mvarPressDropInPlumbing = New cQty
            End If
            PressDropInPlumbing = mvarPressDropInPlumbing
        End Get
        Set(ByVal Val As cQty)
            mvarPressDropInPlumbing = Val
        End Set
    End Property
    Public Property Control_ID() As Integer
        Get
            Control_ID = mvarControl_ID
        End Get
        Set(ByVal Val As Integer)
            mvarControl_ID = Val
        End Set
    End Property
    Public Property Coordinate() As cRect
        Get
            ' Coordinate and pos are backed by separate cRect fields, so changing one does not
            ' change the other.
            If mvarCoordinate Is Nothing Then
                mvarCoordinate = New cRect
            End If
            Coordinate = mvarCoordinate
        End Get
        Set(ByVal Val As cRect)
            mvarCoordinate = Val
        End Set
    End Property
    Public Property Stage_Name() As String
        Get
            Stage_Name = mvarS_Name
        End Get
        Set(ByVal Val As String)
            mvarS_Name = Val
        End Set
    End Property
    Public Property ID() As Short
        Get
            ID = mvarID
        End Get
        Set(ByVal Val As Short)
            mvarID = Val
        End Set
    End Property
    Public Property pos() As cRect
        Get
            If mvarPos Is Nothing Then
                mvarPos = New cRect
            End If
            pos = mvarPos
        End Get
        Set(ByVal Val As cRect)
            mvarPos = Val
        End Set
    End Property
    ''' <summary>
    ''' The three index properties and the three type properties are plain Short values. This class
    ''' gives them no meaning and no bounds.
    ''' </summary>
    Public Property Permeate_Destination_Idx() As Short
        Get
            Permeate_Destination_Idx = mvarPermeate_Destination_Idx
        End Get
        Set(ByVal Val As Short)
            mvarPermeate_Destination_Idx = Val
        End Set
    End Property
    Public Property Concentrate_Destination_Idx() As Short
        Get
            Concentrate_Destination_Idx = mvarConcentrate_Destination_Idx
        End Get
        Set(ByVal Val As Short)
            mvarConcentrate_Destination_Idx = Val
        End Set
    End Property
    Public Property Feed_source_Idx() As Short
        Get
            Feed_source_Idx = mvarFeed_source_Idx
        End Get
        Set(ByVal Val As Short)
            mvarFeed_source_Idx = Val
        End Set
    End Property
    Public Property Concentrate_destination_type() As Short
        Get
            Concentrate_destination_type = mvarConcentrate_desctination_type
        End Get
        Set(ByVal Val As Short)
            mvarConcentrate_desctination_type = Val
        End Set
    End Property
    Public Property permeate_destination_type() As Short
        Get
            permeate_destination_type = mvarpermeate_destination_type
        End Get
        Set(ByVal Val As Short)
            mvarpermeate_destination_type = Val
        End Set
    End Property
    Public Property Feed_source_type() As Short
        Get
            Feed_source_type = mvarFeed_source_type
        End Get
        Set(ByVal Val As Short)
            mvarFeed_source_type = Val
        End Set
    End Property
    Public Property BoosterPump() As cPump
        Get
            ' The pump object is created on first read and is separate from BoosterPumpOption,
            ' which is only a string.
            If mvarBoosterPump Is Nothing Then
                mvarBoosterPump = New cPump
            End If
            BoosterPump = mvarBoosterPump
        End Get
        Set(ByVal Val As cPump)
            mvarBoosterPump = Val
        End Set
    End Property
    Public Property BoosterPumpOption() As String
        Get
            BoosterPumpOption = mvarBoosterPumpOption
        End Get
        Set(ByVal Val As String)
            mvarBoosterPumpOption = Val
        End Set
    End Property
    Public Property permeate_stream() As cWater
        Get
            ' The stream getters return the field directly, so callers share and change the same
            ' cWater instance the stage holds.
            permeate_stream = mvarPermeate_Stream
        End Get
        Set(ByVal Val As cWater)
            mvarPermeate_Stream = Val
        End Set
    End Property
    Public Property Concentrate_Stream() As cWater
        Get
            Concentrate_Stream = mvarConcentrate_Stream
        End Get
        Set(ByVal Val As cWater)
            mvarConcentrate_Stream = Val
        End Set
    End Property
    Public Property feed_stream() As cWater
        Get
            feed_stream = mvarFeed_Stream
        End Get
        Set(ByVal Val As cWater)
            mvarFeed_Stream = Val
        End Set
    End Property
    Public Property PressureVessels() As colPVs
        Get
            ' The collection is made in the constructor and again here only if it was set to
            ' Nothing, so the getter always returns a collection.
            If mvarPressureVessels Is Nothing Then
                mvarPressureVessels = New colPVs
            End If
            PressureVessels = mvarPressureVessels
        End Get
        Set(ByVal Val As colPVs)
            mvarPressureVessels = Val
        End Set
    End Property
    Private mvarPressureVessels As colPVs
    Private mvarFeed_Stream As cWater
    Private mvarConcentrate_Stream As cWater
    Private mvarPermeate_Stream As cWater
    Private mvarBoosterPump As cPump
    Private mvarBoosterPumpOption As String
    Private mvarFeed_source_type As Short
    Private mvarpermeate_destination_type As Short
    Private mvarConcentrate_desctination_type As Short
    Private mvarFeed_source_Idx As Short
    Private mvarConcentrate_Destination_Idx As Short
    Private mvarPermeate_Destination_Idx As Short
    Private mvarPos As cRect
    Private mvarID As Short
    Private mvarS_Name As String
    Private mvarCoordinate As cRect
    Private mvarControl_ID As Integer
    Private mvarPressDropInPlumbing As cQty
    Private mvarBackPressure As cQty
    Private mvarAve_Flux As cQty
    Private mvarRecircleFlow As cWater
    Private mvarRecircleFrom As Short
    ''' <summary>
    ''' mvarNum_PVs is kept apart from the vessel collection. This class does not keep it equal to
    ''' the number of vessels held.
    ''' </summary>
    Private mvarNum_PVs As Short
    Private mvarRecircleRatio As Double

End Class
