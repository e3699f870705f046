''' <summary>
''' Keeps one water analysis as Shared fields, so every part of the program sees the same single
''' profile without creating an instance. Clear sets the name to empty, sets all concentrations, pH
''' and temperatures to zero, and sets bHasValues to False. clsWaterTypes separately builds a
''' DataTable whose constructor defines the Index, Description and sys_idx columns that AddRow then
''' fills. Rows can therefore be added only after construction.
''' </summary>
Public Class cWaterProfile
    Public Shared sName As String
    Public Shared dNH4 As Double
    Public Shared dK As Double
    Public Shared dNa As Double
    Public Shared dMg As Double
    Public Shared dCa As Double
    Public Shared dSr As Double
    Public Shared dBa As Double
    Public Shared dCO3 As Double
    Public Shared dHCO3 As Double
    Public Shared dNO3 As Double
    Public Shared dCl As Double
    Public Shared dF As Double
    Public Shared dSO4 As Double
    Public Shared dSiO2 As Double
    Public Shared dH3BO3 As Double
    Public Shared dPh As Double
    Public Shared dTempC As Double
    Public Shared dTempF As Double
    ''' <summary>
    ''' Only Clear touches this here, and it sets it to False; setting it to True after filling the
    ''' fields is left to callers.
    ''' </summary>
    Public Shared bHasValues As Boolean
    Public Shared Sub Clear()
        sName = ""
        dNH4 = 0
        dK = 0
        dNa = 0
        dMg = 0
        dCa = 0
        dSr = 0
        dBa = 0
        dCO3 = 0
        dHCO3 = 0
        dNO3 = 0
        dCl = 0
        dF = 0
        dSO4 = 0
        dSiO2 = 0
        dH3BO3 = 0
        dPh = 0
        dTempC = 0
        dTempF = 0

        bHasValues = False
    End Sub
End Class

Public Class clsWaterTypes
    Public WatersTable As DataTable

    Public Sub New()
        Dim col As DataColumn

        WatersTable = New DataTable("WaterTypes")

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "Index"
        WatersTable.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Description"
        WatersTable.Columns.Add(col)

        col = New DataColumn
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "sys_idx"
        WatersTable.Columns.Add(col)
    End Sub
    ''' <summary>
    ''' There is no check for a repeated Index, so adding the same number twice gives two rows.
    ''' </summary>
    Public Sub AddRow(ByVal nIndex As Integer, ByVal strDesc As String, ByVal nSysIndex As Integer)
        Dim row As DataRow

        row = WatersTable.NewRow
        row.Item("Index") = nIndex
        row.Item("Description") = strDesc
        row.Item("sys_idx") = nSysIndex
        WatersTable.Rows.Add(row)
    End Sub
End Class
