''' <summary>
''' Elements form a series: each element after the first takes the previous element's concentrate
''' stream as its feed, so the order of Add calls sets the flow path.
''' </summary>
Public Class colElements
    Implements System.Collections.IEnumerable

    Private mCol As New Collection

    Public Function Add(ByRef ElementType As ElementType, ByRef Membrane As Membrane) As Element

        On Error GoTo err_Add

        Dim objNewMember As Element
        'If we have to crate a new stream then be sure
        'to set all its para meters sucha s ion concn etc
        'temp,pres and flow will be fine since user will put
        'the values in as no defaults can be used


        objNewMember = New Element
        objNewMember.ElementType = ElementType
        objNewMember.Membrane = Membrane

        ' Must run before the count check, which counts the new element.
        mCol.Add(objNewMember)
        objNewMember.Permeate_Stream = New Stream("colElements.Permeate")
        objNewMember.Concentrate_Stream = New Stream("colElements.Concentrate")

        If mCol.Count = 1 Then
            objNewMember.Feed_Stream = New Stream("colElements.Feed")
        Else
            ' The Collection is 1-based and already holds the new element, so Count - 1 is the one
            ' before it. Both elements share this one stream object.
            objNewMember.Feed_Stream = mCol.Item(mCol.Count - 1).Concentrate_Stream
        End If

        'Return the object created
        Add = objNewMember
        Exit Function
' On any error the message is logged and Nothing is returned.
err_Add:
        EH.colMsg.Add("*Exception in colElements:Add: " & Err.Description)
    End Function

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As Element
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
            EH.colMsg.Add("*Exception in colElements:GetEnumerator " & ex.Message)
        End Try
    End Function


    Public Sub Remove(ByRef vntIndexKey As Object)

        mCol.Remove(vntIndexKey)
    End Sub

End Class
