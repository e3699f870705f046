''' <summary>
''' Plain data holder for one element type's geometry and hydraulic coefficients. Nothing here is
''' validated, converted or derived, so values keep whatever units the caller supplies.
''' </summary>
Public Class ElementType
    'A general class for specific membrane element types
    Dim mvarID As String
    ''' <summary>
    ''' Fields are declared with Dim at class level, so they are Private and reachable only through
    ''' the matching properties. Each Double starts at 0 until its setter runs, so reading a
    ''' property on a fresh object returns 0 rather than raising an error.
    ''' </summary>
    Dim mvarEffective_Surface_Area As Double
    Dim mvarHydraulic_Diameter As Double
    Dim mvarBrine_Thickness As Double
    Dim mvarLeaf_Length As Double
    Dim mvarPath_Length As Double
    ''' <summary>
    ''' Pressure_Drop_Coefficient and Pressure_Drop_Exponent are set independently. Assigning one
    ''' leaves the other at its stored value, which is 0 if it was never set.
    ''' </summary>
    Dim mvarPressure_Drop_Coefficient As Double
    Dim mvarPressure_Drop_Exponent As Double
    ''' <summary>
    ''' Coefficient and exponent pairs are stored as separate values; this class does not combine
    ''' them.
    ''' </summary>
    Dim mvarPolarization_Coefficient As Double
    Dim mvarPolarization_Exponent As Double
    Dim mvarBypass_Flow_factor As Double
    '
    Dim mvarPWTID As Double
    ''' <summary>
    ''' All fields from here down are Doubles, including those ending in ID. They hold numbers only
    ''' and are unrelated to the String field mvarID.
    ''' </summary>
    Dim mvarPWTLength As Double
    Dim mvarInterConnID As Double
    Dim mvarInterConnLength As Double
    Dim mvarAdapterID As Double
    Dim mvarAdapterLength As Double
    Dim mvarPermOutletID As Double
    Dim mvarAvgLengthFactor As Double
    '

    Public Property Bypass_Flow_Factor() As Double
        Get
            ' Getters return the stored value unchanged, so reading a property never depends on
            ' any other property.
            Bypass_Flow_Factor = mvarBypass_Flow_factor
        End Get
        Set(ByVal Value As Double)
            ' Setters store the value exactly as given. Zero, negative, NaN and infinite values
            ' are all accepted, so any range rule must be kept by the code that fills the object.
            mvarBypass_Flow_factor = Value
        End Set
    End Property

    Public Property Polarization_Exponent() As Double
        Get
            ' Get blocks use the Visual Basic convention of assigning to the property's own name
            ' to set the return value, instead of a Return statement.
            Polarization_Exponent = mvarPolarization_Exponent
        End Get
        Set(ByVal Value As Double)
            mvarPolarization_Exponent = Value
        End Set
    End Property

    Public Property Polarization_Coefficient() As Double
        Get
            Polarization_Coefficient = mvarPolarization_Coefficient
        End Get
        Set(ByVal Value As Double)
            mvarPolarization_Coefficient = Value
        End Set
    End Property

    Public Property Pressure_Drop_Exponent() As Double
        Get
            Pressure_Drop_Exponent = mvarPressure_Drop_Exponent
        End Get
        Set(ByVal Value As Double)
            mvarPressure_Drop_Exponent = Value
        End Set
    End Property

    Public Property Pressure_Drop_Coefficient() As Double
        Get
            Pressure_Drop_Coefficient = mvarPressure_Drop_Coefficient
        End Get
        Set(ByVal Value As Double)
            mvarPressure_Drop_Coefficient = Value
        End Set
    End Property

    Public Property Path_Length() As Double
        Get
            Path_Length = mvarPath_Length
        End Get
        Set(ByVal Value As Double)
            mvarPath_Length = Value
        End Set
    End Property

    Public Property Leaf_Length() As Double
        Get
            Leaf_Length = mvarLeaf_Length
        End Get
        Set(ByVal Value As Double)
            mvarLeaf_Length = Value
        End Set
    End Property

    Public Property Brine_Thickness() As Double
        Get
            Brine_Thickness = mvarBrine_Thickness
        End Get
        Set(ByVal Value As Double)
            mvarBrine_Thickness = Value
        End Set
    End Property

    Public Property Hydraulic_Diameter() As Double
        Get
            Hydraulic_Diameter = mvarHydraulic_Diameter
        End Get
        Set(ByVal Value As Double)
            mvarHydraulic_Diameter = Value
        End Set
    End Property

    ''' <summary>
    ''' Effective_Surface_Area is not computed from Leaf_Length, Path_Length or any other member. A
    ''' caller changing those must update this value itself if it depends on them.
    ''' </summary>
    Public Property Effective_Surface_Area() As Double
        Get
            Effective_Surface_Area = mvarEffective_Surface_Area
        End Get
        Set(ByVal Value As Double)
            mvarEffective_Surface_Area = Value
        End Set
    End Property

    Public Property ID() As String
        Get
            ' mvarID is Nothing until assigned, so callers comparing or concatenating ID on a
            ' fresh object should expect Nothing.
            ID = mvarID
        End Get
        Set(ByVal Value As String)
            ' Strings are immutable in .NET, so reassigning the caller's variable afterwards does
            ' not change the stored ID.
            mvarID = Value
        End Set
    End Property

    ''' <summary>
    ''' PWTID is a Double, so it cannot hold text the way ID can. An unset value reads as 0.
    ''' </summary>
    Public Property PWTID() As Double
        Get
            PWTID = mvarPWTID
        End Get
        Set(ByVal Value As Double)
            mvarPWTID = Value
        End Set
    End Property

    Public Property PWTLength() As Double
        Get
            PWTLength = mvarPWTLength
        End Get
        Set(ByVal Value As Double)
            mvarPWTLength = Value
        End Set
    End Property

    Public Property InterConnID() As Double
        Get
            InterConnID = mvarInterConnID
        End Get
        Set(ByVal Value As Double)
            mvarInterConnID = Value
        End Set
    End Property

    Public Property InterConnLength() As Double
        Get
            InterConnLength = mvarInterConnLength
        End Get
        Set(ByVal Value As Double)
            mvarInterConnLength = Value
        End Set
    End Property

    Public Property AdapterID() As Double
        Get
            AdapterID = mvarAdapterID
        End Get
        Set(ByVal Value As Double)
            mvarAdapterID = Value
        End Set
    End Property

    Public Property AdapterLength() As Double
        Get
            AdapterLength = mvarAdapterLength
        End Get
        Set(ByVal Value As Double)
            mvarAdapterLength = Value
        End Set
    End Property

    Public Property PermOutletID() As Double
        Get
            PermOutletID = mvarPermOutletID
        End Get
        Set(ByVal Value As Double)
            mvarPermOutletID = Value
        End Set
    End Property

    ''' <summary>
    ''' AvgLengthFactor is stored with no link to PWTLength, InterConnLength or AdapterLength.
    ''' Changing any of those lengths leaves this factor as it was.
    ''' </summary>
    Public Property AvgLengthFactor() As Double
        Get
            AvgLengthFactor = mvarAvgLengthFactor
        End Get
        Set(ByVal Value As Double)
            ' This is the last setter, and like the others it triggers no recalculation. An object
            ' copied field by field must include every property listed here, or the missing ones
            ' silently read as 0.
            mvarAvgLengthFactor = Value
        End Set
    End Property

End Class
