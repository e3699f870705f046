''' <summary>
''' Holds a postal address as six independent strings, each read and written through its own
''' property with no validation, trimming or formatting. Unset parts stay Nothing, so code that
''' joins or prints them must handle that itself.
''' </summary>
Public Class cAddress
    Private mvarLine1 As String
    Private mvarLine2 As String
    Private mvarCity As String
    Private mvarState_Province As String
    Private mvarCountry As String
    Private mvarPostal_Code As String

    ''' <summary>
    ''' Each getter uses the VB form of assigning to the property name, which returns the backing
    ''' field. Setters store the value as given, including Nothing or an empty string.
    ''' </summary>
    Public Property Postal_Code() As String
        Get
            Postal_Code = mvarPostal_Code
        End Get
        Set(ByVal Value As String)
            mvarPostal_Code = Value
        End Set
    End Property


    Public Property Country() As String
        Get
            Country = mvarCountry
        End Get
        Set(ByVal Value As String)
            mvarCountry = Value
        End Set
    End Property


    Public Property State_Province() As String
        Get
            State_Province = mvarState_Province
        End Get
        Set(ByVal Value As String)
            mvarState_Province = Value
        End Set
    End Property


    Public Property City() As String
        Get
            City = mvarCity
        End Get
        Set(ByVal Value As String)
            mvarCity = Value
        End Set
    End Property


    Public Property Line2() As String
        Get
            Line2 = mvarLine2
        End Get
        Set(ByVal Value As String)
            mvarLine2 = Value
        End Set
    End Property


    Public Property Line1() As String
        Get
            Line1 = mvarLine1
        End Get
        Set(ByVal Value As String)
            mvarLine1 = Value
        End Set
    End Property

End Class
