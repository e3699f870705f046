''' <summary>
''' Holds one Double value tagged with a string ID and the Component it belongs to. colBvalues
''' creates these and stores each under its ID, and every property here is plain field access with
''' no checks.
''' </summary>
Public Class Bvalue

    Private mvarID As String
    Private mvarValue As Double
    Private mvarComponent As Component

    Public Property Component() As Component
        Get
            Component = mvarComponent
        End Get
        Set(ByVal Value As Component)
            mvarComponent = Value
        End Set
    End Property
    Public Property Value() As Double
        Get
            Value = mvarValue
        End Get
        Set(ByVal Value As Double)
            mvarValue = Value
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

End Class
