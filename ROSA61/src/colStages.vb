''' <summary>
''' Keeps cStage objects in a Visual Basic Collection keyed by string. Item returns Nothing for a
''' missing key, and Add silently drops a duplicate key, so neither one raises. Stage is a separate
''' cStage created with the collection and not stored in it.
''' </summary>
Public Class colStages
    Implements IEnumerable
    Private mCol As New Collection
    Private mvarStage As New cStage
    Public Property Stage() As cStage
        Get
            If mvarStage Is Nothing Then
                mvarStage = New cStage
            End If
            Stage = mvarStage
        End Get
        Set(ByVal Value As cStage)
            mvarStage = Value
        End Set
    End Property
    ''' <summary>
    ''' The String parameter means stage numbers must be passed as their key text; "2" is found only
    ''' if it was used as a key when the stage was added.
    ''' </summary>
    Default Public Property Item(ByVal vntIndexKey As String) As cStage
        Get
            Try
                Item = mCol.Item(vntIndexKey)
            Catch e As Exception
            End Try
        End Get
        Set(ByVal Value As cStage)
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
    Public Function Add(ByRef objNewMember As cStage, Optional ByRef sKey As String = "")
        If objNewMember Is Nothing Then
            objNewMember = New cStage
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
