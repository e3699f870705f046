''' <summary>
''' Holds two rectangles, pos and Coordinate, both created in the constructor so they start
''' non-Nothing; beyond that it only stores and returns them.
''' </summary>
Public Class cSoftener
#Region " Property & Variables "
    Private mvarPos As cRect
    Private mvarCoordinate As cRect

    Property Coordinate() As cRect
        Get
            Return mvarCoordinate
        End Get
        Set(ByVal value As cRect)
            mvarCoordinate = value
        End Set
    End Property

    Property pos() As cRect
        Get
            Return mvarPos
        End Get
        Set(ByVal value As cRect)
            mvarPos = value
        End Set
    End Property

#End Region

    Sub New()
        mvarPos = New cRect
        mvarCoordinate = New cRect
    End Sub

End Class
