''' <summary>
''' Holds the data for one system: feed, permeate and concentrate water streams, a collection of
''' passes, convergence and divergence collections, a layout rectangle, a tank, a softener, and
''' blending and split settings. Most members are plain get/set pairs over private fields, so a
''' setter replaces the object held and later gets return that same reference. The constructor
''' builds the three streams, and the other object fields are built where they are declared.
''' Recovery is the only derived value: a positive stored figure wins, and otherwise it is computed
''' from the permeate and feed flows.
''' </summary>
Public Class cROSASys
    '*** This class contains the information required to 
    'represent each system

    Private mvarPasses As colSysPasses = New colSysPasses
    ''' <summary>
    ''' The three streams are left unassigned here and built in the constructor, each given a label
    ''' string that names its owner and role.
    ''' </summary>
    Private mvarFeed_Stream As cWater
    Private mvarPermeate_Stream As cWater
    Private mvarConcentrate_Stream As cWater
    ''' <summary>
    ''' These object fields are created at declaration, so a new system starts with empty
    ''' collections and default objects; the setters below can still replace them, including with
    ''' Nothing.
    ''' </summary>
    Private mvarConvergences As colConvergences = New colConvergences
    Private mvarDivergences As colDivergences = New colDivergences
    Private mvarSysRect As cRect = New cRect
    Private mvarWaterTank As cTank = New cTank
    Private mvarSoftener As cSoftener = New cSoftener
    ''' <summary>
    ''' Stored recovery; a value of zero or below makes the Recovery getter derive the figure from
    ''' the stream flows instead.
    ''' </summary>
    Private mvarRecovery As Double
    Private mvarID As Integer
    Private mvarSName As String
    Private mvarDescription As String
    Private mvarBlendPermeate As Boolean
    Private mvarBlendPermeateFlow As cQty = New cQty
    Private mvarEnablePWTdP As Boolean
    ''' <summary>
    ''' Declared with Dim, which at class level is private like the fields above.
    ''' </summary>
    Dim mvarPermeateSplitFlow As cQty = New cQty

    Public Sub New()
        ' Initialize 
        mvarFeed_Stream = New cWater("cRosaSys:Feed_Stream")
        mvarPermeate_Stream = New cWater("cRosaSys:Permeate_Stream")
        mvarConcentrate_Stream = New cWater("cRosaSys:Concentrate_Stream")
    End Sub


    Public Property Description() As String
        Get
            Return mvarDescription
        End Get
        Set(ByVal Value As String)
            mvarDescription = Value
        End Set
    End Property


    Public Property SName() As String
        Get
            Return mvarSName
        End Get
        Set(ByVal Value As String)
            mvarSName = Value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return mvarID
        End Get
        Set(ByVal Value As Integer)
            mvarID = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns the stored recovery when it is above zero. Otherwise, when both streams exist and
    ''' the feed flow is positive, it returns permeate flow divided by feed flow: stored 0, permeate
    ''' 75 and feed 100 give 0.75. With a feed flow of 0 or a missing stream it falls back to the
    ''' stored value, so 0 or a negative figure comes back unchanged. The derived ratio is never
    ''' written back to the field.
    ''' </summary>
    Property Recovery() As Double
        Get
            'certain outside parties would prefer to enter Permeate flowrate, then get 
            'recovery instead of entering feed info
            If mvarRecovery <= 0 Then
                If Not mvarPermeate_Stream Is Nothing _
                    And Not mvarFeed_Stream Is Nothing Then
                    If mvarFeed_Stream.Flow.Value > 0 Then
                        Return mvarPermeate_Stream.Flow.Value / mvarFeed_Stream.Flow.Value
                    End If
                End If
            End If
            Return mvarRecovery
        End Get
        Set(ByVal Value As Double)
            mvarRecovery = Value
        End Set
    End Property

    Property Softener() As cSoftener
        Get
            Return mvarSoftener
        End Get
        Set(ByVal value As cSoftener)
            mvarSoftener = value
        End Set
    End Property

    Property WaterTank() As cTank
        Get
            Return mvarWaterTank
        End Get
        Set(ByVal value As cTank)
            mvarWaterTank = value
        End Set
    End Property

    Property SysRect() As cRect
        Get
            ' Unlike the other object properties, a Nothing left by the setter is replaced with a
            ' new rectangle on the next get, so SysRect never returns Nothing.
            If mvarSysRect Is Nothing Then
                mvarSysRect = New cRect
            End If
            Return mvarSysRect
        End Get
        Set(ByVal Value As cRect)
            mvarSysRect = Value
        End Set
    End Property

    Property Divergences() As colDivergences
        Get
            Return mvarDivergences
        End Get
        Set(ByVal Value As colDivergences)
            mvarDivergences = Value
        End Set
    End Property

    Property Convergences() As colConvergences
        Get
            Return mvarConvergences
        End Get
        Set(ByVal Value As colConvergences)
            mvarConvergences = Value
        End Set
    End Property

    Property Concentrate_Stream() As cWater
        Get
            Return mvarConcentrate_Stream
        End Get
        Set(ByVal Value As cWater)
            mvarConcentrate_Stream = Value
        End Set
    End Property

    Property permeate_stream() As cWater
        Get
            Return mvarPermeate_Stream
        End Get
        Set(ByVal Value As cWater)
            mvarPermeate_Stream = Value
        End Set
    End Property

    Property feed_stream() As cWater
        Get
            Return mvarFeed_Stream
        End Get
        Set(ByVal Value As cWater)
            mvarFeed_Stream = Value
        End Set
    End Property

    Property Passes() As colSysPasses
        Get
            Return mvarPasses
        End Get
        Set(ByVal Value As colSysPasses)
            mvarPasses = Value
        End Set
    End Property

    Property bBlendPermeate() As Boolean
        Get
            Return mvarBlendPermeate
        End Get
        Set(ByVal Value As Boolean)
            mvarBlendPermeate = Value
        End Set
    End Property

    Property BlendPermeateFlow() As cQty
        Get
            Return mvarBlendPermeateFlow
        End Get
        Set(ByVal Value As cQty)
            mvarBlendPermeateFlow = Value
        End Set
    End Property

    Property PermeateSplitFlow() As cQty
        Get
            Return mvarPermeateSplitFlow
        End Get
        Set(ByVal Value As cQty)
            mvarPermeateSplitFlow = Value
        End Set
    End Property

    Property EnablePWTdP() As Boolean
        Get
            Return mvarEnablePWTdP
        End Get
        Set(ByVal Value As Boolean)
            mvarEnablePWTdP = Value
        End Set
    End Property
End Class
