''' <summary>
''' Collection of Component objects keyed by ID, the components that Bvalue and Solute entries refer
''' to. Add sets the ionic charge, molecular weight and diffusion constant and then stores the
''' component under its ID. A failure, such as a duplicate ID, is logged to EH.colMsg and Add
''' returns Nothing. Item and Remove throw on an unknown key, and enumeration follows insertion
''' order.
''' </summary>
Public Class colComponents
    Implements System.Collections.IEnumerable

    Private mCol As New Collection

    Public Function Add(ByRef ID As String, ByRef IonicCharge As Short, ByRef MolecularWeight As Double, ByRef DiffusionConstant As Double) As Component

        Dim objNewMember As Component
        objNewMember = New Component
        On Error GoTo err_add
        objNewMember.ID = ID
        objNewMember.Ionic_Charge = IonicCharge
        objNewMember.Molecular_Weight = MolecularWeight
        objNewMember.Diffusion_Constant = DiffusionConstant

        mCol.Add(objNewMember, ID)

        Return objNewMember

err_add:
        EH.colMsg.Add("*Exception in colComponents:Add " & Err.Description)

    End Function

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As Component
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
            EH.colMsg.Add("*Exception in colComponents:GetEnumerator " & ex.Message)
        End Try


    End Function


    Public Sub Remove(ByRef vntIndexKey As Object)

        mCol.Remove(vntIndexKey)

    End Sub

End Class
