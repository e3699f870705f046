''' <summary>
''' Collects cSolute objects keyed by string. Item logs a missing key to RosaMain.LogFile and
''' returns Nothing. Add ignores a repeated key and keeps the solute already stored, and Remove
''' ignores a key that is not there. Unlike the other collections, Add does not replace a Nothing
''' member, so Nothing can be stored. Solute is a separate instance created with the collection.
''' </summary>
Public Class colSolutes
    Implements IEnumerable
    Private mCol As New Collection
    Private mvarSolute As New cSolute
    Public Property Solute() As cSolute
        Get
            If mvarSolute Is Nothing Then
                mvarSolute = New cSolute
            End If
            Solute = mvarSolute
        End Get
        Set(ByVal Value As cSolute)
            mvarSolute = Value
        End Set
    End Property
    Default Public Property Item(ByVal vntIndexKey As Object) As cSolute
        Get
            Try
                ' CStr makes every lookup a key lookup, so a number is matched as text rather than
                ' as a position.
                Item = mCol.Item(CStr(vntIndexKey))
            Catch e As Exception
                PrintLine(RosaMain.LogFile, "*Exception in colSolutes.Item Key=" & vntIndexKey & " " & e.Message)
            End Try
        End Get
        Set(ByVal Value As cSolute)
        End Set
    End Property
    Public Function Add(ByRef objNewMember As cSolute, ByRef sKey As String, ByVal sFrom As String)
        If Len(sKey) = 0 Then
            mCol.Add(objNewMember)
        Else
            Try
                mCol.Add(objNewMember, sKey)
            Catch e As Exception
                'this generally means the solute is already in the list
            End Try
        End If
    End Function
    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count
        End Get
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function
    Public Sub Remove(ByRef vntIndexKey As Object)
        Try
            mCol.Remove(vntIndexKey)
        Catch e As Exception
        End Try
    End Sub
End Class
