''' <summary>
''' Formats the current Err description and number, tagged with the given location, into one line
''' that is printed to LogFile and added to EH.colMsg.
''' </summary>
Public Class clsErrors
    Public colMsg As New Collection

    Public Sub LogError(ByVal E As ErrObject, ByVal sLocation As String)
        Dim sMsg As String
        ' Produces "*Exception in <location>: <description> [#<number>]".
        sMsg = "*Exception in " & sLocation & ": " & Err.Description & " [#" & CStr(Err.Number) & "]"
        PrintLine(LogFile, sMsg)
        EH.colMsg.Add(sMsg)
    End Sub

End Class
