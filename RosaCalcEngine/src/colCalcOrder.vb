''' <summary>
''' Ordered list of CalcUnit entries. Add creates a unit from the loop depth, object and loop count
''' and stores it under sKey. When sKey is empty it is stored with no key, so it can only be reached
''' by 1-based position or by enumeration in insertion order. Add returns the new unit directly.
''' Only a failure such as a duplicate key reaches the handler, which logs to EH.colMsg and returns
''' Nothing. Item and Remove pass straight through, so an unknown key throws.
''' </summary>
Public Class colCalcOrder
    Implements System.Collections.IEnumerable

    Private mCol As New Collection

    Public Function Add(ByRef LoopDepth As Short, ByRef Cobject As Object, ByRef LoopCount As Integer, Optional ByRef sKey As String = "") As CalcUnit

        'create a new object
        On Error GoTo err_Add
        Dim objNewMember As CalcUnit
        objNewMember = New CalcUnit
        objNewMember.LoopDepth = LoopDepth
        If IsReference(Cobject) Then
            objNewMember.Cobject = Cobject
        Else
            objNewMember.Cobject = Cobject
        End If
        objNewMember.LoopCount = LoopCount
        If Len(sKey) = 0 Then
            mCol.Add(objNewMember)
        Else
            mCol.Add(objNewMember, sKey)
        End If

        'return the object created
        Return objNewMember
err_Add:
        EH.colMsg.Add("colCalcOrder:Add: " & Err.Description)

    End Function


    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As CalcUnit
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
            EH.colMsg.Add("*Exception in colCalcOrder:GetEnumerator " & ex.Message)
        End Try
    End Function

    Public Sub Remove(ByRef vntIndexKey As Object)

        mCol.Remove(vntIndexKey)

    End Sub

End Class
