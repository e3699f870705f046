''' <summary>
''' Holds cSpareSalt objects in a Visual Basic Collection, read by 1-based position or string key.
''' There is no error handling, so missing and duplicate keys raise. Item is not the default
''' property here, so callers must write .Item(...) explicitly. Solute is a separate cSpareSalt
''' created on first read.
''' </summary>
Public Class colSpareSalts
    Implements IEnumerable
    Private mCol As New Collection
    Private mvarSolute As cSpareSalt
    Public Property Solute() As cSpareSalt
        Get
            If mvarSolute Is Nothing Then
                mvarSolute = New cSpareSalt
            End If
            Solute = mvarSolute
        End Get
        Set(ByVal Value As cSpareSalt)
            mvarSolute = Value
        End Set
    End Property
    Public Property Item(ByVal vntIndexKey As Object) As cSpareSalt
        Get
            Item = mCol.Item(vntIndexKey)
        End Get
        Set(ByVal Value As cSpareSalt)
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
    ''' An empty key adds the salt unkeyed. A Nothing member is replaced and handed back through the
    ''' ByRef parameter.
    ''' </summary>
    Public Function Add(ByRef objNewMember As cSpareSalt, Optional ByRef sKey As String = "")
        If objNewMember Is Nothing Then
            objNewMember = New cSpareSalt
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
    Public Sub New()
        MyBase.New()
    End Sub
End Class
