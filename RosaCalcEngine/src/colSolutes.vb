''' <summary>
''' Collection of Solute objects keyed by ID, each holding a concentration and the Component it
''' refers to. Add has no error handling, so a duplicate ID throws from the underlying Collection.
''' Item accepts a key or a 1-based position, and enumeration yields solutes in the order they were
''' added. Remove passes straight through, so an unknown key throws.
''' </summary>
Public Class colSolutes
    Implements System.Collections.IEnumerable

    Private mCol As New Collection

    Public Function Add(ByRef ID As String, ByRef ThisComponent As Component, ByRef Concentration As Double) As Solute


        'create a new object
        Dim objNewMember As Solute
        objNewMember = New Solute

        'set the properties passed into the method
        objNewMember.ID = ID
        objNewMember.Concentration = Concentration

        objNewMember.Component = ThisComponent

        mCol.Add(objNewMember, ID)

        'return the object created
        Add = objNewMember


    End Function


    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As Solute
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
            EH.colMsg.Add("*Exception in colSolutes:GetEnumerator " & ex.Message)
        End Try
    End Function


    Public Sub Remove(ByRef vntIndexKey As Object)

        mCol.Remove(vntIndexKey)

    End Sub

End Class
