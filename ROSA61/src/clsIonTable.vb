''' <summary>
''' Builds an in-memory DataTable named "Ions" with thirteen typed columns, one row per ion, and
''' provides ways to append rows and write them to a log. The constructor defines the schema and
''' must run before AddRow, which fills every column by name from its thirteen arguments. The column
''' names in AddRow and List must match the constructor's names exactly, or the lookup fails at run
''' time. The table is a public field, so other code can read it, add to it or change it without
''' going through AddRow.
''' </summary>
Public Class clsIonTable
    ''' <summary>
    ''' Assigned only in the constructor; a caller that replaces or clears it also changes what
    ''' AddRow and List work on.
    ''' </summary>
    Public IonTable As System.Data.DataTable

    Public Sub New()
        MyBase.New()

        '   Create new DataTable.
        IonTable = New System.Data.DataTable("Ions")

        Dim col As System.Data.DataColumn

        '   Create IonID column.
        col = New System.Data.DataColumn
        ' GetType resolves the core type by name, and the column then converts each assigned value
        ' to Int32; a value that cannot be converted makes the assignment fail.
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "COL_MAT_ID"
        IonTable.Columns.Add(col)

        '   Create Ion Name column.
        col = New System.Data.DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "COL_MAT_NAME"
        IonTable.Columns.Add(col)

        '   Create Ion Charge column.
        col = New System.Data.DataColumn
        col.DataType = System.Type.GetType("System.Single")
        col.ColumnName = "COL_CHARGE"
        IonTable.Columns.Add(col)

        '   Create Ion Concentration column.
        col = New System.Data.DataColumn
        col.DataType = System.Type.GetType("System.Single")
        col.ColumnName = "COL_MAT_CONC"
        IonTable.Columns.Add(col)

        '   Create Ion ppm as CaCO3 column.
        col = New System.Data.DataColumn
        ' Several derived quantities here and below (ppm as CaCO3, meq/L, the factor, equivalent
        ' weight, total concentration) are String columns while the others are Single, so callers
        ' pass text for them and must parse it back before doing arithmetic.
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "COL_MAT_PPM_CACO3"
        IonTable.Columns.Add(col)

        '   Create Conc unit column
        col = New System.Data.DataColumn
        ' Stored as a Single, so the unit is carried as a number rather than as a label.
        col.DataType = System.Type.GetType("System.Single")
        col.ColumnName = "COL_CONC_UNIT"
        IonTable.Columns.Add(col)

        '   Create Ion Concentration in MEQ_L column.
        col = New System.Data.DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "COL_MAT_CONC_MEGL"
        IonTable.Columns.Add(col)

        'Create element factor
        col = New System.Data.DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "COL_CA_FACTOR"
        IonTable.Columns.Add(col)

        '   Create Ion Weight in gm_mole column.
        col = New System.Data.DataColumn
        col.DataType = System.Type.GetType("System.Single")
        col.ColumnName = "COL_MAT_WM"
        IonTable.Columns.Add(col)

        '   Create Ion Equivalent Weight column.
        col = New System.Data.DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "COL_MAT_EQWM"
        IonTable.Columns.Add(col)

        '   Create Ion Strength column.
        col = New System.Data.DataColumn
        col.DataType = System.Type.GetType("System.Single")
        col.ColumnName = "COL_MAT_ION_STRENGTH"
        IonTable.Columns.Add(col)

        '   Create Ion Balanced Concentration column.
        col = New System.Data.DataColumn
        col.DataType = System.Type.GetType("System.Single")
        col.ColumnName = "COL_MAT_BALANCED_CONC"
        IonTable.Columns.Add(col)

        '   Create Ion Total Concentration column.
        col = New System.Data.DataColumn
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "COL_TOTAL_CONC"
        IonTable.Columns.Add(col)

    End Sub

    ''' <summary>
    ''' NewRow gives a detached row with the table's schema. It becomes part of the table only at
    ''' Rows.Add. No primary key is defined, so the same nID can be added more than once.
    ''' </summary>
    Public Sub AddRow(ByVal nID As Integer, ByVal strMAT_NAME As String, ByVal sngCHARGE As Single, ByVal sngMAT_CONC As Single, _
    ByVal strMAT_PPM_CACO3 As String, ByVal sngCONC_UNIT As Single, ByVal strMAT_CONC_MEGL As String, ByVal strCA_FACTOR As String, ByVal sngMAT_WM As Single, _
    ByVal strMAT_EQWM As String, ByVal sngMAT_ION_STRENGTH As Single, ByVal sngMAT_BALANCED_CONC As Single, ByVal strTOTAL_CONC As String)

        Dim TRow As System.Data.DataRow = IonTable.NewRow()
        TRow("COL_MAT_ID") = nID
        TRow("COL_MAT_NAME") = strMAT_NAME
        TRow("COL_CHARGE") = sngCHARGE
        TRow("COL_MAT_CONC") = sngMAT_CONC
        TRow("COL_MAT_PPM_CACO3") = strMAT_PPM_CACO3
        TRow("COL_CONC_UNIT") = sngCONC_UNIT
        TRow("COL_MAT_CONC_MEGL") = strMAT_CONC_MEGL
        TRow("COL_CA_FACTOR") = strCA_FACTOR
        TRow("COL_MAT_WM") = sngMAT_WM
        TRow("COL_MAT_EQWM") = strMAT_EQWM
        TRow("COL_MAT_ION_STRENGTH") = sngMAT_ION_STRENGTH
        TRow("COL_MAT_BALANCED_CONC") = sngMAT_BALANCED_CONC
        TRow("COL_TOTAL_CONC") = strTOTAL_CONC
        ' Added last, so if any earlier assignment throws, the table is left without a half-filled
        ' row.
        IonTable.Rows.Add(TRow)

    End Sub

    ''' <summary>
    ''' Writes a header naming the caller in sFrom, then one line per row. RosaMain.LogFile must
    ''' already refer to an open file when this is called.
    ''' </summary>
    Public Sub List(ByVal sFrom As String) 'DEBUG***

        Dim i As Short

        PrintLine(RosaMain.LogFile, New Object() {" Ion Table List: Called from: " & sFrom})


        For i = 0 To IonTable.Rows.Count - 1
            ' For example, row 0 with name "Na", concentration 100 and total "120" writes "
            ' TRow(0) Na conc=100 t-conc=120".
            PrintLine(RosaMain.LogFile, New Object() {" TRow(" & CStr(i) & ") " & IonTable.Rows(i)("COL_MAT_NAME") & " conc=" & _
            IonTable.Rows(i)("COL_MAT_CONC") & " t-conc=" & IonTable.Rows(i)("COL_TOTAL_CONC")})
        Next i

    End Sub

End Class
