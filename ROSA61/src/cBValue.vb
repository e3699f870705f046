''' <summary>
''' Pairs an integer ID with a component and a quantity, both created with the instance.
''' </summary>
Public Class cBValue
    Private mvarID As Integer
    Private mvarComponent As New cComponent
    Private mvarValue As New cQty

    ''' <summary>
    ''' If Nothing has been assigned, the getter builds a fresh cQty, so reads never return Nothing.
    ''' Component below follows the same rule.
    ''' </summary>
    Public Property Qty() As cQty
        Get
            If mvarValue Is Nothing Then
                mvarValue = New cQty
            End If
            Qty = mvarValue
        End Get
        Set(ByVal Value As cQty)
            mvarValue = Value
        End Set
    End Property


    Public Property Component() As cComponent
        Get
            If mvarComponent Is Nothing Then
                mvarComponent = New cComponent
            End If
            Component = mvarComponent
        End Get
        Set(ByVal Value As cComponent)
            mvarComponent = Value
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

End Class
