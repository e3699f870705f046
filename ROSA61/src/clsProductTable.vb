' Builds an in-memory "Products" DataTable of eight String columns and appends one row per call to
' AddRow. The constructor defines the schema and must run first, and AddRow must use exactly the
' same column names.
Option Strict Off
Option Explicit On 

Public Class clsProductTable

    Public ProductTable As System.Data.DataTable

    Public Sub New()
        MyBase.New()

        '   Create new DataTable called Products.
        ProductTable = New System.Data.DataTable("Products")

        Dim col As DataColumn

        '   Create and add new product table columns.

        col = New DataColumn
        ' Every column is String, so numbers arrive already formatted and are neither validated
        ' nor usable in arithmetic without parsing.
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Element"
        ProductTable.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Active Area"
        ProductTable.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Pressure"
        ProductTable.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Flow"
        ProductTable.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Rejection(%)"
        ProductTable.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Conc(ppm)"
        ProductTable.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Salt"
        ProductTable.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Recovery(%)"
        ProductTable.Columns.Add(col)

    End Sub

    ''' <summary>
    ''' The parameter order differs from the column order. For example, AddRow("A", "25", "99.5",
    ''' "10", "37", "15", "S", "200") sets Flow "25", Rejection(%) "99.5", Pressure "10", Active
    ''' Area "37", Recovery(%) "15", Salt "S" and Conc(ppm) "200".
    ''' </summary>
    Public Sub AddRow(ByVal sProductName As String, ByVal sPF As String, ByVal sSalt As String, _
        ByVal sFP As String, ByVal sActiveArea As String, ByVal sRecovery As String, ByVal sSolute As String, ByVal sConc As String)

        '   Create a new row and store in product table.

        Dim row As DataRow = ProductTable.NewRow()

        row("Element") = sProductName
        row("Pressure") = sFP
        row("Rejection(%)") = sSalt
        row("Flow") = sPF
        row("Active Area") = sActiveArea
        row("Recovery(%)") = sRecovery
        row("Salt") = sSolute
        row("Conc(ppm)") = sConc

        ' The row joins the table only here, after all eight columns are set.
        ProductTable.Rows.Add(row)
    End Sub

End Class
