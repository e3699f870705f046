''' <summary>
''' Builds a fixed three-column cost worksheet as a DataTable for one design: ID (the primary key),
''' Item (a label) and Current (a value), all held as strings. The constructor adds 44 rows with IDs
''' "0" to "43" in display order. Design figures taken from the arguments come first, followed by
''' the CAPEX, OPEX, POWER, membrane and life-cycle sections, with spacer rows between them. Only a
''' few cells get values here, and this class computes none of the empty ones. Because every value
''' is text, numbers must be parsed before any arithmetic.
''' </summary>
Public Class clsCostTable

    ''' <summary>
    ''' Public and created anew by each constructor call, so callers can read and edit it directly.
    ''' </summary>
    Public CostTable As DataTable

    ''' <summary>
    ''' Arguments are formatted into text once, at construction, and the table keeps no link back to
    ''' them; a changed design therefore needs a new instance. Labels name fixed units (gpm, psi,
    ''' kWh/kgal), and values are written as passed, with no conversion.
    ''' </summary>
    Public Sub New(ByVal sElement As String, ByVal dPermeate As Double, ByVal dRecovery As Double, ByVal dP1FP As Double, ByVal dP1CP As Double, ByVal dP1Rec As Double, ByVal dTotalPower As Double, ByVal dTotalEnergy As Double, ByVal nTotalPV As Short, ByVal nTotalElements As Short)
        CostTable = New DataTable("Eva")

        Dim col As New DataColumn
        ' Type.GetType with the full name resolves to String, so every cell holds text. Sorting by
        ' ID therefore puts "10" before "2"; rows stay in insertion order unless re-sorted.
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "ID"
        CostTable.Columns.Add(col)
        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Item"
        CostTable.Columns.Add(col)
        col = New DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Current"
        CostTable.Columns.Add(col)

        ' The one-column key lets Rows.Find("23") return a row by ID, and adding a duplicate ID
        ' throws a ConstraintException, so each new row needs an unused ID.
        Dim pk(0) As DataColumn
        pk(0) = CostTable.Columns("ID")
        CostTable.PrimaryKey = pk

        Dim row As DataRow

        row = CostTable.NewRow()
        row("ID") = "0"
        row("Item") = "Product"
        ' Row 0 holds the product name exactly as passed, with no formatting.
        row("Current") = sElement
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "1"
        row("Item") = "System Water Production (gpm)"
        ' The "0.0" format rounds to one decimal in the current culture; for example, 123.456
        ' gives "123.5", or "123,5" where the decimal separator is a comma.
        row("Current") = dPermeate.ToString("0.0")
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "2"
        row("Item") = "System Recovery (%)"
        row("Current") = dRecovery.ToString("0.0")
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "3"
        row("Item") = "Pass 1 feed pressure (psi)"
        row("Current") = dP1FP.ToString("0.0")
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "4"
        row("Item") = "Pass 1 concentrate pressure (psi)"
        row("Current") = dP1CP.ToString("0.0")
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "5"
        row("Item") = "Pass 1 recovery (%)"
        row("Current") = dP1Rec.ToString("0.0")
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "6"
        row("Item") = "Pass 1 energy recovery efficiency (%)"
        ' Rows with an empty Current are placeholders, because the constructor has no argument for
        ' them.
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "7"
        ' Spacer rows use a single space as Item rather than empty text; rows 7, 17, 21, 32 and 39
        ' are all spacers.
        row("Item") = " "
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "8"
        ' Section headers such as CAPEX, OPEX, POWER and Membrane Cost carry a label but no value.
        row("Item") = "CAPEX"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "9"
        row("Item") = "Pressure Vessels"
        ' Short.ToString() writes the count with no decimals; for example, 12 gives "12".
        row("Current") = nTotalPV.ToString()
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "10"
        row("Item") = "Total System Elements"
        row("Current") = nTotalElements.ToString()
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "11"
        row("Item") = "$ per element"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "12"
        row("Item") = "$ per PV"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "13"
        row("Item") = "Element $"
        ' Element $ and PV $ start at "0" rather than empty text, so they parse as numbers
        ' straight away.
        row("Current") = "0"
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "14"
        row("Item") = "PV $"
        row("Current") = "0"
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "15"
        row("Item") = "Capital"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "16"
        row("Item") = "Capital/kgal"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "17"
        row("Item") = " "
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "18"
        row("Item") = "OPEX"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "19"
        row("Item") = "Years"
        ' Years and Interest % both start at "10", and the interest is held as the percent figure,
        ' not as 0.10.
        row("Current") = "10"
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "20"
        row("Item") = "Interest %"
        row("Current") = "10"
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "21"
        row("Item") = " "
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "22"
        row("Item") = "POWER"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "23"
        row("Item") = "Pumping Power (kW)"
        row("Current") = dTotalPower.ToString("0.0")
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "24"
        row("Item") = "Pump specific energy (kWh/kgal)"
        ' Specific energy keeps four decimals, unlike the one-decimal power figure above; for
        ' example, 2.34567 gives "2.3457".
        row("Current") = dTotalEnergy.ToString("0.0000")
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "25"
        row("Item") = "Brine energy recovery (kgal)"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "26"
        row("Item") = "Net energy consumption (KWh/kgal)"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "27"
        row("Item") = "Power cost ($/kWh)"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "28"
        row("Item") = "Net energy cost ($/kgal)"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "29"
        row("Item") = "Net energy cost ($/yr)"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "30"
        row("Item") = "Energy expense NPV ($)"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "31"
        row("Item") = "Energy expense ($/kgal)"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "32"
        row("Item") = " "
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "33"
        row("Item") = "Membrane Cost"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "34"
        row("Item") = "Replacement Rate"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "35"
        row("Item") = "Replacement Price $ per element"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "36"
        row("Item") = "Replacement Cost $"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "37"
        row("Item") = "Replacement Membrane NPV $"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "38"
        row("Item") = "Replacement membrane expense ($/kgal)"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "39"
        row("Item") = " "
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "40"
        row("Item") = "OPEX $ NPV"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "41"
        row("Item") = "OPEX per kgal"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "42"
        ' The last rows, 40 to 43, hold the OPEX and life-cycle totals and are left empty here.
        row("Item") = "Life Cycle Cost NPV ($)"
        row("Current") = ""
        CostTable.Rows.Add(row)

        row = CostTable.NewRow()
        row("ID") = "43"
        row("Item") = "Life Cycle Cost ($/kgal)"
        row("Current") = ""
        CostTable.Rows.Add(row)

    End Sub

End Class
