''' <summary>
''' Holds a text, a value and a type string that only the constructors set, and read-only properties
''' return them as Object. The two-argument constructor copies the value into the type, so Type
''' equals Value unless a third argument is given.
''' </summary>
Public Class clsListItem
    Private strText As String
    Private strValue As String
    Private strType As String

    Public Sub New(ByVal sText As String, ByVal sValue As String)
        MyBase.New()
        strText = sText
        strValue = sValue
        strType = sValue
    End Sub

    Public Sub New(ByVal sText As String, ByVal sValue As String, ByVal sType As String)
        MyBase.New()
        strText = sText
        strValue = sValue
        strType = sType
    End Sub


    Public ReadOnly Property Text() As Object
        Get
            Text = strText
        End Get
    End Property


    Public ReadOnly Property Value() As Object
        Get
            Value = strValue
        End Get
    End Property


    Public ReadOnly Property [Type]() As Object
        Get
            [Type] = strType
        End Get
    End Property

End Class
