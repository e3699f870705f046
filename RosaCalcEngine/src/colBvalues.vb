''' <summary>
''' Keyed collection of Bvalue objects built on a VB Collection. Add creates a Bvalue from the ID,
''' value and component and stores it under the ID. If that fails, for example on a duplicate ID, it
''' logs to EH.colMsg and returns Nothing. Item takes a key or a 1-based position. A missing entry
''' logs the key and returns Nothing instead of throwing. Remove passes straight to the Collection,
''' so an unknown key throws. Enumeration yields the entries in insertion order.
''' </summary>
Public Class colBvalues
    Implements System.Collections.IEnumerable

    Private mCol As New Collection

    Public Function Add(ByRef ID As String, ByRef Value As Double, ByRef Component As Component) As Bvalue

        On Error GoTo err_Add
        Dim objNewMember As Bvalue
        objNewMember = New Bvalue
        objNewMember.ID = ID
        objNewMember.Value = Value
        objNewMember.Component = Component
        mCol.Add(objNewMember, ID)

        'Return the object created
        Add = objNewMember
        Exit Function
err_Add:
        EH.colMsg.Add("colBvalues:Add: " & Err.Description)

    End Function


    Default Public Property Item(ByVal vntIndexKey As Object) As Bvalue
        Get
            Try
                Item = mCol.Item(vntIndexKey)
            Catch ex As Exception
                EH.colMsg.Add("*Exception in colBvalues:Item(" & vntIndexKey & "): " & ex.Message)
            End Try

        End Get
        Set(ByVal Value As Bvalue)

        End Set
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
            EH.colMsg.Add("*Exception in colBvalue:GetEnumerator " & ex.Message)
        End Try

    End Function

    Public Sub Remove(ByRef vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub


End Class
