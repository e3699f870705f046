''' <summary>
''' Collection of Stream objects keyed by ID. Add builds each Stream with a label that includes the
''' ID, sets the ID, stores the stream under it and returns it. A duplicate ID throws from the
''' underlying Collection. Item accepts a key or a 1-based position. GetEnumerator logs any failure
''' to EH.colMsg.
''' </summary>
Public Class colStreams
    Implements System.Collections.IEnumerable

    Private mCol As New Collection

    Public Function Add(ByRef ID As String) As Stream

        Dim objNewMember As Stream
        objNewMember = New Stream("ColStreams.Add ID=" & ID)
        objNewMember.ID = ID
        mCol.Add(objNewMember, ID)

        Return objNewMember

    End Function


    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As Stream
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

        'used when looping through the objects in the collection
        Try
            Return mCol.GetEnumerator
        Catch ex As Exception
            EH.colMsg.Add("*Exception in colStreams:GetEnumerator " & ex.Message)
        End Try
    End Function


    Public Sub Remove(ByRef vntIndexKey As Object)

        mCol.Remove(vntIndexKey)
    End Sub
End Class
