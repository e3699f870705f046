''' <summary>
''' Wraps a Visual Basic Collection of cBValue objects that can be enumerated and looked up by
''' string key. A failed lookup is logged to RosaMain.LogFile and RosaMain.EH.colMsg and yields
''' Nothing instead of throwing. Add turns a Nothing member into a new cBValue, and it logs a
''' duplicate key rather than raising it. Bvalue is one separate instance that is never placed in
''' the collection.
''' </summary>
Public Class colBValues
    Implements IEnumerable
    Private mCol As New Collection
    Private mvarBvalue As New cBValue
    Public Property Bvalue() As cBValue
        Get
            If mvarBvalue Is Nothing Then
                mvarBvalue = New cBValue
            End If
            Bvalue = mvarBvalue
        End Get
        Set(ByVal Value As cBValue)
            mvarBvalue = Value
        End Set
    End Property
    Default Public Property Item(ByVal vntIndexKey As String) As cBValue
        Get
            Try
                ' The String parameter makes this a key lookup, so "1" finds the item keyed "1",
                ' not the first item.
                Item = mCol.Item(vntIndexKey)
            Catch e As Exception
                PrintLine(RosaMain.LogFile, "*Exception in colBValues.Item Key=" & vntIndexKey & " " & e.Message)
                Call RosaMain.EH.colMsg.Add(e.Message)
            End Try
        End Get
        Set(ByVal Value As cBValue)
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
    Public Function Add(ByRef objNewMember As cBValue, ByRef sKey As String)
        If objNewMember Is Nothing Then
            objNewMember = New cBValue
        End If
        On Error GoTo ERR_ADD

        If Len(sKey) = 0 Then
            mCol.Add(objNewMember)
        Else
            mCol.Add(objNewMember, sKey)
        End If
        Exit Function
ERR_ADD:
        PrintLine(RosaMain.LogFile, "*Exception in colBValues:Add: " & Err.Description)
    End Function

    Public Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub
End Class
