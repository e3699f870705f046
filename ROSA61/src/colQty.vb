''' <summary>
''' Keeps cQty objects in a Visual Basic Collection addressed by 1-based position or string key. A
''' failed lookup is logged to RosaMain.LogFile and RosaMain.EH.colMsg and returns Nothing, but Add
''' and Remove raise on a duplicate or missing key. Qty is a separate instance created on first
''' read.
''' </summary>
Public Class colQty
    Implements IEnumerable
    Private mCol As New Collection
    Private mvarQty As cQty
    Public Property Qty() As cQty
        Get
            If mvarQty Is Nothing Then
                mvarQty = New cQty
            End If
            Qty = mvarQty
        End Get
        Set(ByVal Value As cQty)
            mvarQty = Value
        End Set
    End Property
    Default Public Property Item(ByVal vntIndexKey As Object) As cQty
        Get
            Try
                ' vntIndexKey is Object, so an Integer reads by position and a String reads by
                ' key; the log line concatenates it either way.
                Item = mCol.Item(vntIndexKey)
            Catch e As Exception
                PrintLine(RosaMain.LogFile, "*Exception in colQty.Item Key=" & vntIndexKey & " " & e.Message)
                Call RosaMain.EH.colMsg.Add(Err.Description)
            End Try
        End Get
        Set(ByVal Value As cQty)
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
    Public Function Add(ByRef objNewMember As cQty, Optional ByRef sKey As String = "")
        If objNewMember Is Nothing Then
            objNewMember = New cQty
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
