''' <summary>
''' Collection of ElementType objects keyed by ID. Add has no error handler, so a duplicate ID
''' raises the Collection's exception to the caller. Item accepts a key or a 1-based position, and
''' Remove passes straight through. Only GetEnumerator catches failures, logging them to EH.colMsg.
''' </summary>
Public Class colElementTypes
    Implements System.Collections.IEnumerable

    Private mCol As New Collection

    Public Function Add(ByRef ID As String) As ElementType

        Dim objNewMember As ElementType
        objNewMember = New ElementType
        objNewMember.ID = ID
        mCol.Add(objNewMember, ID)

        'Return the object created
        Add = objNewMember
    End Function

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As ElementType
        Get
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Try
            Return mCol.GetEnumerator
        Catch ex As Exception
            EH.colMsg.Add("*Exception in colElementTypes:GetEnumerator " & ex.Message)
        End Try
    End Function


    Public Sub Remove(ByRef vntIndexKey As Object)

        mCol.Remove(vntIndexKey)

    End Sub
End Class
