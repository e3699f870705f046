''' <summary>
''' Keeps cElement objects in a Visual Basic Collection keyed by string. A failed lookup shows a
''' message box, writes to RosaMain.LogFile, adds to RosaMain.EH.colMsg and returns Nothing. Add
''' discards every exception, so a duplicate key leaves the first element in place and the caller
''' gets no sign of it. Element is a separate instance created with the collection.
''' </summary>
Public Class colElements
    Implements IEnumerable
    Private mCol As New Collection
    Private mvarElement As New cElement
    Public Property Element() As cElement
        Get
            If mvarElement Is Nothing Then
                mvarElement = New cElement
            End If
            Element = mvarElement
        End Get
        Set(ByVal Value As cElement)
            mvarElement = Value
        End Set
    End Property
    Default Public Property Item(ByVal vntIndexKey As Object) As cElement
        Get
            Try
                ' CStr turns any index into a key, so Item(2) looks for the key "2" rather than
                ' the second element.
                Item = mCol.Item(CStr(vntIndexKey))
            Catch e As Exception
                Call MessageBox.Show(Err.Description, "colElements:Item(" & vntIndexKey & ")")
                PrintLine(RosaMain.LogFile, "*Exception in colElements:Item(" & vntIndexKey & ") " & Err.Description)
                Call RosaMain.EH.colMsg.Add(Err.Description)
            End Try
        End Get
        Set(ByVal Value As cElement)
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
    Public Function Add(ByRef objNewMember As cElement, Optional ByRef sKey As String = "")
        If objNewMember Is Nothing Then
            objNewMember = New cElement
        End If
        Try
            If Len(sKey) = 0 Then
                mCol.Add(objNewMember)
            Else
                mCol.Add(objNewMember, sKey)
            End If
        Catch e As Exception
        End Try
    End Function
    Public Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub
End Class
