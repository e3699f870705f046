''' <summary>
''' Stores cPV objects in a Visual Basic Collection keyed by string. Both Item and Add swallow
''' errors: a missing key returns Nothing, and a duplicate key leaves the collection unchanged.
''' Callers must therefore check for Nothing themselves. PVs is a single separate cPV created with
''' the collection, not an entry in it.
''' </summary>
Public Class colPVs
    Implements IEnumerable
    Private mCol As New Collection
    Private mvarPV As New cPV
    Public Property PVs() As cPV
        Get
            If mvarPV Is Nothing Then
                mvarPV = New cPV
            End If
            PVs = mvarPV
        End Get
        Set(ByVal Value As cPV)
            mvarPV = Value
        End Set
    End Property
    Default Public Property Item(ByVal vntIndexKey As String) As cPV
        Get
            Try
                Item = mCol.Item(vntIndexKey)
            Catch e As Exception
            End Try
        End Get
        Set(ByVal Value As cPV)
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
    ''' A Nothing member is replaced by a new cPV, which the ByRef parameter passes back to the
    ''' caller.
    ''' </summary>
    Public Function Add(ByRef objNewMember As cPV, ByVal sKey As String)
        If objNewMember Is Nothing Then
            objNewMember = New cPV
        End If
        On Error GoTo ERR_ADD
        If Len(sKey) = 0 Then
            mCol.Add(objNewMember)
        Else
            mCol.Add(objNewMember, sKey)
        End If
        Exit Function
ERR_ADD:
    End Function
    Public Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub
End Class
