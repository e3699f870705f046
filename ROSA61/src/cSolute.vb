''' <summary>
''' Holds one solute entry: an ID, a component, concentration quantities and two numeric factors.
''' The object-valued properties create their value on the first get while the field is Nothing, so
''' a get never returns Nothing, even after a caller sets Nothing; the numeric properties are plain
''' storage. cSpareSalt below is a bare record of a name and four numbers with no behaviour.
''' </summary>
Public Class cSolute
#Region " Property & Variables "
    Private mvarID As Short
    ''' <summary>
    ''' Created at declaration and also lazily in its getter, so the getter's check only matters
    ''' after Nothing has been assigned.
    ''' </summary>
    Private mvarComponent As cComponent = New cComponent
    Private mvarConcentration As cQty
    Private mvarIon_Strength_Factor As Double
    Private mvarCACO3_Factor As Double
    Private mvarBalance_Conc As cQty
    Private mvarEquiv_Conc As cQty

    Property ID() As Short
        Get
            Return mvarID
        End Get
        Set(ByVal value As Short)
            mvarID = value
        End Set
    End Property

    ''' <summary>
    ''' Equiv_Conc, Balance_Conc and Concentration start as Nothing and are created on first read;
    ''' one that is never read stays unallocated.
    ''' </summary>
    Property Equiv_Conc() As cQty
        Get
            If mvarEquiv_Conc Is Nothing Then
                mvarEquiv_Conc = New cQty
            End If
            Return mvarEquiv_Conc
        End Get
        Set(ByVal value As cQty)
            mvarEquiv_Conc = value
        End Set
    End Property


    Property Balance_Conc() As cQty
        Get
            If mvarBalance_Conc Is Nothing Then
                mvarBalance_Conc = New cQty
            End If
            Return mvarBalance_Conc
        End Get
        Set(ByVal value As cQty)
            mvarBalance_Conc = value
        End Set
    End Property

    Property CACO3_Factor() As Double
        Get
            Return mvarCACO3_Factor
        End Get
        Set(ByVal value As Double)
            mvarCACO3_Factor = value
        End Set
    End Property

    Property Ion_Strength_Factor() As Double
        Get
            Return mvarIon_Strength_Factor
        End Get
        Set(ByVal value As Double)
            mvarIon_Strength_Factor = value
        End Set
    End Property

    Property Concentration() As cQty
        Get
            If mvarConcentration Is Nothing Then
                mvarConcentration = New cQty
            End If
            Return mvarConcentration
        End Get
        Set(ByVal value As cQty)
            mvarConcentration = value
        End Set
    End Property


    Property Component() As cComponent
        Get
            If mvarComponent Is Nothing Then
                mvarComponent = New cComponent
            End If
            Return mvarComponent
        End Get
        Set(ByVal value As cComponent)
            mvarComponent = value
        End Set
    End Property

#End Region

End Class

Public Class cSpareSalt
    Public SaltName As String
    Public A_KSP As Double
    Public B_KSP As Double
    Public C_KSP As Double
    Public SafetyFactor As Double
End Class
