''' <summary>
''' Follows the same keyed-collection pattern for cDesc objects: Item takes a 1-based position or a
''' string key, and every error, such as a missing or duplicate key, raises to the caller. Desc is a
''' separate instance that is created on first read and not kept in the collection.
''' </summary>
Public Class colDesc
    Implements IEnumerable
    Private mCol As New Collection
    Private mvarDesc As cDesc
    Public Property Desc() As cDesc
        Get
            If mvarDesc Is Nothing Then
                mvarDesc = New cDesc
            End If
            Desc = mvarDesc
        End Get
        Set(ByVal Value As cDesc)
            mvarDesc = Value
        End Set
    End Property
    Default Public Property Item(ByVal vntIndexKey As Object) As cDesc
        Get
            Item = mCol.Item(vntIndexKey)
        End Get
        Set(ByVal Value As cDesc)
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
    Public Function Add(ByRef objNewMember As cDesc, Optional ByRef sKey As String = "")
        If objNewMember Is Nothing Then
            objNewMember = New cDesc
        End If
        ' An empty key, which is the default, adds the item without a key, so it can be reached
        ' only by position or enumeration.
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
