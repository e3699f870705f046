''' <summary>
''' Holds one membrane's parameters: plain public fields for limits, factors and B-value
''' coefficients, plus properties over private fields for identity, type codes and flags. The three
''' stream collections (Na, Mg, Ca) exist from construction, while the A_value cQty is created on
''' first read. Each of these four getters rebuilds its object if a caller has stored Nothing, so a
''' read never returns Nothing. Every setter stores whatever it is given, with no checks.
''' </summary>
Public Class cMembrane
    'sys_idx,A_value,B_value,pressure_limit,initial_performance_factor,fouling_factor,
    'leakage_factor,A_Temperature_Correction_Factor,B_Temperature_Correction_Factor

    Public initial_performance_factor As Double
    Public pressure_limit As Double
    Public dPercentPolySulfoneSolids As Double
    ''' <summary>
    ''' MgIndex, CaIndex and NaIndex are only stored here; nothing in this class reads or sets them.
    ''' </summary>
    Public MgIndex As Short
    Public CaIndex As Short
    Public NaIndex As Short
    Public fouling_factor As Double
    Public leakage_factor As Double
    'BVal_pH_CO_A,BVal_pH_CO_B,BVal_pH_CO_C,BVal_pH_CO_D,BVal_pH_CO_E,BVal_pH_CO_F,BVal_pH_CO_G
    Public BVal_pH_CO_A As Double
    Public BVal_pH_CO_B As Double
    Public BVal_pH_CO_C As Double
    Public BVal_pH_CO_D As Double
    Public BVal_pH_CO_E As Double
    Public BVal_pH_CO_F As Double
    Public BVal_pH_CO_G As Double
    Public BVal_pH_CO_CalcType As Integer

    ''' <summary>
    ''' Left as Nothing until the first read of A_value fills it with a new cQty; a caller that sets
    ''' A_value first supplies the object itself.
    ''' </summary>
    Private mA_value As cQty
    ''' <summary>
    ''' These are created with the membrane, unlike mA_value, so the stream getters rebuild them
    ''' only after a setter has stored Nothing.
    ''' </summary>
    Private mvarBNaS As New colBValues
    Private mvarBMgS As New colBValues
    Private mvarBCaS As New colBValues
    Public A_TCF_Factor_Lo As Double
    Public A_TCF_Factor_Hi As Double
    Public B_TCF_Factor_Lo As Double
    Public B_TCF_Factor_Hi As Double
    Private mvarID As Short
    Private mvarMType As String
    Private mvarMTypeCode As String
    Private mvarCanCalcBoron As Short
    Private mvarCanCalcPhos As Short
    Private mvarMiscCheck As Short

    Public Property MiscCheck() As Short
        Get
            MiscCheck = mvarMiscCheck
        End Get
        Set(ByVal Value As Short)
            mvarMiscCheck = Value
        End Set
    End Property
    Public Property CanCalcPhos() As Short
        Get
            CanCalcPhos = mvarCanCalcPhos
        End Get
        Set(ByVal Value As Short)
            mvarCanCalcPhos = Value
        End Set
    End Property
    Public Property CanCalcBoron() As Short
        Get
            CanCalcBoron = mvarCanCalcBoron
        End Get
        Set(ByVal Value As Short)
            mvarCanCalcBoron = Value
        End Set
    End Property
    Public Property A_value() As cQty
        Get
            ' After A_value = Nothing, the next read hands back a fresh, empty cQty rather than
            ' Nothing, so earlier values are not restored.
            If mA_value Is Nothing Then
                mA_value = New cQty
            End If
            A_value = mA_value
        End Get
        Set(ByVal Value As cQty)
            mA_value = Value
        End Set
    End Property
    Public Property B_value_Ca_stream() As colBValues
        Get
            If mvarBCaS Is Nothing Then
                mvarBCaS = New colBValues
            End If
            B_value_Ca_stream = mvarBCaS
        End Get
        Set(ByVal Value As colBValues)
            ' Stores the caller's reference, so later edits made through either reference change
            ' the same collection.
            mvarBCaS = Value
        End Set
    End Property
    Public Property B_value_Mg_stream() As colBValues
        Get
            If mvarBMgS Is Nothing Then
                mvarBMgS = New colBValues
            End If
            B_value_Mg_stream = mvarBMgS
        End Get
        Set(ByVal Value As colBValues)
            mvarBMgS = Value
        End Set
    End Property
    Public Property B_value_Na_stream() As colBValues
        Get
            If mvarBNaS Is Nothing Then
                mvarBNaS = New colBValues
            End If
            B_value_Na_stream = mvarBNaS
        End Get
        Set(ByVal Value As colBValues)
            mvarBNaS = Value
        End Set
    End Property
    Public Property MTypeCode() As String
        Get
            MTypeCode = mvarMTypeCode
        End Get
        Set(ByVal Value As String)
            mvarMTypeCode = Value
        End Set
    End Property
    Public Property MType() As String
        Get
            MType = mvarMType
        End Get
        Set(ByVal Value As String)
            mvarMType = Value
        End Set
    End Property
    Public Property ID() As Short
        Get
            ID = mvarID
        End Get
        Set(ByVal Value As Short)
            mvarID = Value
        End Set
    End Property
End Class
