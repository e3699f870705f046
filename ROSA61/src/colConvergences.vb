''' <summary>
''' Wraps a Visual Basic Collection of cConvergence objects for enumeration and for lookup by
''' 1-based position or string key. There is no error handling, so a missing key, an out-of-range
''' index or a duplicate key on Add raises to the caller. The Convergence property holds one
''' separate instance, created on first read, that is not part of the collection.
''' </summary>
Public Class colConvergences
    Implements IEnumerable
    Private mCol As New Collection
    Private mvarConvergence As cConvergence
    Public Property Convergence() As cConvergence
        Get
            If mvarConvergence Is Nothing Then
                mvarConvergence = New cConvergence
            End If
            Convergence = mvarConvergence
        End Get
        Set(ByVal Value As cConvergence)
            mvarConvergence = Value
        End Set
    End Property
    Default Public Property Item(ByVal vntIndexKey As Object) As cConvergence
        Get
            Item = mCol.Item(vntIndexKey)
        End Get
        Set(ByVal Value As cConvergence)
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
    ''' A Nothing member is replaced by a new cConvergence. Because the parameter is ByRef, the
    ''' caller's variable then refers to the stored object.
    ''' </summary>
    Public Function Add(ByRef objNewMember As cConvergence, Optional ByRef sKey As String = "")
        If objNewMember Is Nothing Then
            objNewMember = New cConvergence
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
