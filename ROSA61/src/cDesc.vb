''' <summary>
''' Holds an integer ID, a name string and a Collection of descriptions. The constructor creates an
''' empty Collection, so Descs is not Nothing unless a caller assigns Nothing through its setter,
''' which replaces the whole Collection.
''' </summary>
Public Class cDesc
    Private mvarID As Integer
    Private mvarDescription As Collection
    Private mvarRName As String
    Public Property RName() As String
        Get
            RName = mvarRName
        End Get
        Set(ByVal Value As String)
            mvarRName = Value
        End Set
    End Property
    Public Property Descs() As Collection
        Get
            Descs = mvarDescription
        End Get
        Set(ByVal Value As Collection)
            mvarDescription = Value
        End Set
    End Property
    Public Property ID() As Integer
        Get
            ID = mvarID
        End Get
        Set(ByVal Value As Integer)
            mvarID = Value
        End Set
    End Property
    Public Sub New()
        mvarDescription = New Collection
    End Sub
End Class
