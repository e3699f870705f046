''' <summary>
''' Pairs a solute's ID and concentration, stored here, with the Component whose Molecular_Weight,
''' Ionic_Charge and Diffusion_Constant are read through on each access.
''' </summary>
Public Class Solute
	
	Private mvarID As String 'local copy
	Private mvarConcentration As Double 'local copy
    ''' <summary>
    ''' Must be set before any read-through property is used, since those getters dereference it
    ''' without a check.
    ''' </summary>
    Private mvarComponent As Component
    Public ReadOnly Property Molecular_Weight() As Double
        Get
            Molecular_Weight = mvarComponent.Molecular_Weight
        End Get
    End Property
    Public ReadOnly Property Ionic_Charge() As Short
        Get
            Ionic_Charge = mvarComponent.Ionic_Charge
        End Get
    End Property

    Public Property ID() As String
        Get
            ID = mvarID
        End Get
        Set(ByVal Value As String)
            mvarID = Value
        End Set
    End Property
    Public ReadOnly Property Diffusion_Constant() As Double
        Get
            Diffusion_Constant = mvarComponent.Diffusion_Constant
        End Get
    End Property
	
	
	Public Property Concentration() As Double
		Get
			Concentration = mvarConcentration
		End Get
		Set(ByVal Value As Double)
			mvarConcentration = Value
		End Set
    End Property
    Public Property Component() As Component
        Get
            Component = mvarComponent
        End Get
        Set(ByVal Value As Component)
            mvarComponent = Value
        End Set
    End Property
End Class
