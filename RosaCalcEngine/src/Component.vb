''' <summary>
''' Charge, molecular weight and diffusion constant of one species. colComponents stores it under
''' its ID.
''' </summary>
Public Class Component

    ''' <summary>
    ''' Stored as given; changing it after the object is filed under its ID leaves the old key in
    ''' place.
    ''' </summary>
    Private mvarID As String
    ''' <summary>
    ''' Held as a Short, so only whole charges from -32768 to 32767 fit, with the sign giving
    ''' polarity.
    ''' </summary>
    Private mvarIonicCharge As Short
    Private mvarMolecularWeight As Double
    Private mvarDiffusionConstant As Double

    ''' <summary>
    ''' Like the other properties, this returns through the property name and stores any value
    ''' without a range check, so zero or negative weights pass through.
    ''' </summary>
    Public Property Molecular_Weight() As Double
        Get
            Molecular_Weight = mvarMolecularWeight
        End Get
        Set(ByVal Value As Double)
            mvarMolecularWeight = Value
        End Set
    End Property
    Public Property Ionic_Charge() As Short
        Get
            Ionic_Charge = mvarIonicCharge
        End Get
        Set(ByVal Value As Short)
            mvarIonicCharge = Value
        End Set
    End Property

    Public Property ID() As String
        Get
            ID = mvarID
        End Get
        Set(ByVal Value As String)
            mvarID = Value
        End Set
    End Property
    Public Property Diffusion_Constant() As Double
        Get
            Diffusion_Constant = mvarDiffusionConstant
        End Get
        Set(ByVal Value As Double)
            mvarDiffusionConstant = Value
        End Set
    End Property

End Class
