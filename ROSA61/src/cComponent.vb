''' <summary>
''' Stores a component's names, charge, numeric ID, a cQty and a double coefficient as plain
''' properties. Only the cQty is created on demand, and DataEntry starts at 1 rather than 0.
''' </summary>
Public Class cComponent
    Private mvarC_Name As String
    Private mvarShort_Name As String
    Private mvarCharge As Short
    Private mvarWM As cQty
    Private mvarID As Short
    Private mvarDiffusionCnst As Double
    ''' <summary>
    ''' Defaults to 1. As a Byte it can hold only 0 to 255.
    ''' </summary>
    Private mvarDataEntry As Byte = 1

    Public Property DataEntry() As Byte
        Get
            DataEntry = mvarDataEntry
        End Get
        Set(ByVal Value As Byte)
            mvarDataEntry = Value
        End Set
    End Property

    Public Property Short_Name() As String
        Get
            Short_Name = mvarShort_Name
        End Get
        Set(ByVal Value As String)
            mvarShort_Name = Value
        End Set
    End Property


    Public Property DiffusionCnst() As Double
        Get
            DiffusionCnst = mvarDiffusionCnst
        End Get
        Set(ByVal Value As Double)
            mvarDiffusionCnst = Value
        End Set
    End Property

    ''' <summary>
    ''' As a Short, values outside -32768 to 32767 cannot be assigned; Charge uses the same type.
    ''' </summary>
    Public Property ID() As Short
        Get
            ID = mvarID
        End Get
        Set(ByVal Value As Short)
            mvarID = Value
        End Set
    End Property


    ''' <summary>
    ''' Created on first read when unset or set to Nothing, so callers can use the returned object
    ''' directly without a null check.
    ''' </summary>
    Public Property WM() As cQty
        Get
            If mvarWM Is Nothing Then
                mvarWM = New cQty
            End If
            WM = mvarWM
        End Get
        Set(ByVal Value As cQty)
            mvarWM = Value
        End Set
    End Property

    Public Property Charge() As Short
        Get
            Charge = mvarCharge
        End Get
        Set(ByVal Value As Short)
            mvarCharge = Value
        End Set
    End Property


    Public Property C_Name() As String
        Get
            C_Name = mvarC_Name
        End Get
        Set(ByVal Value As String)
            mvarC_Name = Value
        End Set
    End Property


End Class
