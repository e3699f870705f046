''' <summary>
''' Holds colMsg, a public Collection created empty with each instance.
''' </summary>
Public Class clsErrors

    Public colMsg As Collection = New Collection

End Class
