''' <summary>
''' Stores rows of scaling values as strings in a DataTable named Scaling and can print them to the
''' log file. The constructor defines five string columns. AddRow fills one new row with a value for
''' each column, and List writes the rows in table order.
''' </summary>
Public Class clsScalingTable
    Public ScalingTable As DataTable
    Sub New()
        ScalingTable = New DataTable("Scaling")
        Dim datac As DataColumn

        datac = New DataColumn
        ' Type.GetType("System.String") yields the same type as GetType(String), so every column
        ' holds text.
        datac.DataType = Type.GetType("System.String")
        datac.ColumnName = "COL_SCALE_HEADER"

        ScalingTable.Columns.Add(datac)

        datac = New DataColumn
        datac.DataType = Type.GetType("System.String")
        datac.ColumnName = "COL_SCALE_FEED"

        ScalingTable.Columns.Add(datac)

        datac = New DataColumn
        datac.DataType = Type.GetType("System.String")
        datac.ColumnName = "COL_SCALE_ADJUST"

        ScalingTable.Columns.Add(datac)

        datac = New DataColumn
        datac.DataType = Type.GetType("System.String")
        datac.ColumnName = "COL_SCALE_REJECT"

        ScalingTable.Columns.Add(datac)

        datac = New DataColumn
        datac.DataType = Type.GetType("System.String")
        datac.ColumnName = "TOTAL_SCALE_COL"

        ScalingTable.Columns.Add(datac)

    End Sub

    Sub AddRow(ByVal strHeader As String, ByVal strFeed As String, _
               ByVal strAdjust As String, ByVal strReject As String, _
               ByVal strTotal As String)

        Dim datarow As DataRow

        datarow = ScalingTable.NewRow
        datarow("COL_SCALE_HEADER") = strHeader
        datarow("COL_SCALE_FEED") = strFeed
        datarow("COL_SCALE_ADJUST") = strAdjust
        datarow("COL_SCALE_REJECT") = strReject
        ' The total column is stored, but List does not print it.
        datarow("TOTAL_SCALE_COL") = strTotal
        ScalingTable.Rows.Add(datarow)

    End Sub

    Sub List(ByVal sFrom As String)
        ' Select with no filter returns every row in the table.
        Dim dtR() As DataRow = ScalingTable.Select()
        Dim dtR2 As DataRow
        PrintLine(LogFile, "")
        PrintLine(LogFile, "From " & sFrom)

        PrintLine(LogFile, "FEED", "ADJF", "REJF")
        For Each dtR2 In dtR
            ' The header prints last on each line. PrintLine places each argument in its own print
            ' zone, and LogFile must be open for output.
            PrintLine(LogFile, dtR2("COL_SCALE_FEED"), dtR2("COL_SCALE_ADJUST"), dtR2("COL_SCALE_REJECT"), dtR2("COL_SCALE_HEADER"))
        Next dtR2
    End Sub

End Class
