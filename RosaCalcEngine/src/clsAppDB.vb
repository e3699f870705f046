''' <summary>
''' Builds an OLE DB connection string for a database file in the given folder and tries to open it.
''' The connection object is returned even when opening fails, and the failure message is added to
''' EH.colMsg.
''' </summary>
Public Class clsAppDB
    Public Shared Function GetConnection(ByVal sPath As String) As System.Data.OleDb.OleDbConnection
        Dim conString As String = "Provider=Microsoft.Jet.OLEDB.4.0;" & " Data Source=" & sPath & "\r61.mdb" & "; Jet OLEDB:Database Password=<db-password>"
        Dim oCon As New System.Data.OleDb.OleDbConnection(conString)
        Try
            oCon.Open()
        Catch ex As Exception
            EH.colMsg.Add(ex.Message)
        End Try
        GetConnection = oCon
    End Function
End Class
