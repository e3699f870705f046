''' <summary>
''' Holds cDivergence objects in a Visual Basic Collection that can be enumerated and read by
''' 1-based position or string key; missing or duplicate keys raise to the caller. Divergence is
''' read-only and created on first read, so callers can change that instance's contents but never
''' replace it.
''' </summary>
Public Class colDivergences
    Implements IEnumerable
    Private mCol As New Collection
    Private mvarDivergence As cDivergence
    Public ReadOnly Property Divergence() As cDivergence
        Get
            If mvarDivergence Is Nothing Then
                mvarDivergence = New cDivergence
            End If
            Divergence = mvarDivergence
        End Get
    End Property
    Default Public Property Item(ByVal vntIndexKey As Object) As cDivergence
        Get
            Item = mCol.Item(vntIndexKey)
        End Get
        Set(ByVal Value As cDivergence)
        End Set
    End Property
    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count
        End Get
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function
    ''' <summary>
    ''' The key must be passed, but an empty string is accepted and adds the item unkeyed.
    ''' </summary>
    Public Function Add(ByRef objNewMember As cDivergence, ByRef sKey As String)
        If objNewMember Is Nothing Then
            objNewMember = New cDivergence
        End If
        If Len(sKey) = 0 Then
            mCol.Add(objNewMember)
        Else
            mCol.Add(objNewMember, sKey)
        End If
    End Function
    Public Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub
End Class
