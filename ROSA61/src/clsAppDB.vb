''' <summary>
''' Loads the stored design data for one membrane element from a Jet database file into a cElement
''' and its cMembrane. AssignElementDataAccess drives the load. It opens a connection with
''' GetConnection and reads the tExperimentalElements row that matches the product name. It hands
''' that open reader to ConstructionDataFromAccess, AValuesFromAccess and BValuesFromAccess in turn,
''' then closes it and passes the still-open connection to MemDependence for the XREF_MEM_DEPENDENCE
''' row. Each helper traps its own errors by logging to LogFile and adding the text to EH.colMsg, so
''' a failure in one stops only that helper and the load carries on with the next. Only
''' AssignElementDataAccess closes the connection, after MemDependence returns.
''' </summary>
Public Class clsAppDB
    '  All database routines used for data access are defined here.
    Public Shared Function GetConnection(ByRef conn As OleDb.OleDbConnection) As Boolean
        '  Open the OleDB connection passed in
        Dim sConn As String

        ' Points the Jet 4.0 provider at r61.mdb in the application's startup folder, so the file
        ' must sit beside the executable.
        sConn = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Application.StartupPath & "\r61.mdb; Jet OLEDB:Database Password=<DATABASE_PASSWORD>"

        ' The connection is assigned to the ByRef argument before Open is tried, so the caller
        ' gets a non-Nothing object even when opening fails.
        conn = New OleDb.OleDbConnection(sConn)
        Dim bRet As Boolean = True
        ' Only OleDbException is trapped here; it is logged, queued in EH.colMsg and turned into a
        ' False result, while any other exception type reaches the caller.
        Try
            conn.Open()
        Catch exp As OleDb.OleDbException
            PrintLine(LogFile, "Database Error: " & exp.Message)
            EH.colMsg.Add(exp.Message)
            bRet = False
        End Try
        Return bRet
    End Function
    ''' <summary>
    ''' Any runtime error in this routine's own statements, such as reading a column when no row
    ''' matched, jumps to the handler at the end. Errors inside the four helpers are handled there
    ''' and do not reach this handler.
    ''' </summary>
    Public Shared Sub AssignElementDataAccess(ByRef E As cElement)
        '  This routine is used to assign all database values for an Element to the
        '  passed element object.
        On Error GoTo AssignElementDataAccessErr

        ' A blank line followed by the routine name marks where each element's entries begin in
        ' the log.
        PrintLine(LogFile, "")
        PrintLine(LogFile, "clsAppDB:AssignElementDataAccess")
        '  First Open the Database
        Dim conn As OleDb.OleDbConnection
        GetConnection(conn)
        '  Now get all General information about the product
        Dim sCmd As String
        sCmd = "SELECT * FROM tExperimentalElements WHERE Element=?"
        Dim cmd As New OleDb.OleDbCommand(sCmd, conn)
        ' Appending an empty string turns a Nothing product name into an empty parameter value
        ' instead of a null.
        cmd.Parameters.Add(New OleDb.OleDbParameter("Element", E.ProdName & ""))
        Dim dr As OleDb.OleDbDataReader
        dr = cmd.ExecuteReader()

        '  Only Read once because unique Element entries
        dr.Read()

        ' These columns are assigned without null checks, unlike the optional columns in
        ' ConstructionDataFromAccess.
        E.sBaseProduct = dr("BaseElement")
        Dim sMembrane As String
        Dim sType As String
        sMembrane = dr("Membrane")
        sType = dr("Ele_Type")
        E.Ele_Type = sType
        ' Assign an internal membran ID number.
        E.Membrane.ID = 1
        ' BValuesFromAccess writes into existing entries keyed "1" to "18" of each stream. Any
        ' stream that is still empty is therefore first filled by priAssignMemBvalsXML with "BW
        ' MIDSIZE", and this must happen before the B-values are read further down.
        If E.Membrane.B_value_Na_stream.Count = 0 Then
            Call priAssignMemBvalsXML(E.Membrane, "BW MIDSIZE")
        End If
        If E.Membrane.B_value_Mg_stream.Count = 0 Then
            Call priAssignMemBvalsXML(E.Membrane, "BW MIDSIZE")
        End If
        If E.Membrane.B_value_Ca_stream.Count = 0 Then
            Call priAssignMemBvalsXML(E.Membrane, "BW MIDSIZE")
        End If
        E.Membrane.MTypeCode = sMembrane
        ' Get all other data
        PrintLine(LogFile, " E.ProdName=" & E.ProdName)
        PrintLine(LogFile, " E.BaseProduct=" & E.sBaseProduct)
        PrintLine(LogFile, " Membrane=" & sMembrane)
        PrintLine(LogFile, " Type=" & sType)
        '  Construction
        ConstructionDataFromAccess(E, dr)
        '  A-Values
        AValuesFromAccess(E.Membrane, dr)
        '  B-Values
        BValuesFromAccess(E.Membrane, dr)
        ' The reader is closed only after all three helpers have used it, and before MemDependence
        ' runs its own command on the same connection.
        dr.Close()
        cmd.Dispose()

        ' MemDependence uses conn but never closes it, which is why the Close call follows it
        ' here.
        MemDependence(sMembrane, E, conn)
        '  Close the connection
        conn.Close()
        Exit Sub
AssignElementDataAccessErr:
        ' Either object may still be unassigned if the error came before it was created, hence the
        ' checks before closing.
        If Not dr Is Nothing AndAlso Not dr.IsClosed Then dr.Close()
        If Not conn Is Nothing Then conn.Close()
        ' Only this routine shows a dialog; the helpers just log. The SQL text is appended so the
        ' user sees which query was running.
        MessageBox.Show("*Exception in clsAppDB:AssignElementDataAccess: " & Err.Description & vbNewLine & sCmd, "SPECIAL ELEMENTS", MessageBoxButtons.OK, MessageBoxIcon.Error)
        EH.colMsg.Add(Err.Description)
    End Sub
    ''' <summary>
    ''' Each nullable column is guarded, so a null keeps the element's current value. Any other
    ''' error jumps to the handler and skips every later assignment, including the unit relabelling
    ''' at the end.
    ''' </summary>
    Public Shared Sub ConstructionDataFromAccess(ByRef E As cElement, ByVal dr As OleDb.OleDbDataReader)
        '  This routine assigns element spacer screen data to the specified element
        On Error GoTo ConstructionDataFromAccessErr

        '  Brine Split Thickness
        If Not IsDBNull(dr("brineThickness")) Then
            E.brineThickness.Value = dr("brineThickness")
            E.brineThickness.Unit_Index = CDbl(dr("Thickness_Unit"))
            ' The conversion runs straight after the unit index is set from Thickness_Unit,
            ' because it reads that index to know the source unit.
            E.brineThickness.Value = goRosa.ConvertUnit(2, cROSAMain.QtyType.LengthUnit, E.brineThickness.Value, E.brineThickness.Unit_Index, "frmMain:ConstructionDataFromAccess")
        End If
        If Not IsDBNull(dr("PressDropCo")) Then
            E.PressDropCoefficient = CDbl(dr("PressDropCo"))
        End If
        If Not IsDBNull(dr("PressDropExponent")) Then
            E.PressDropExponent = CDbl(dr("PressDropExponent"))
        End If
        If Not IsDBNull(dr("PolarizationCo")) Then
            E.PolarizationCoefficient = CDbl(dr("PolarizationCo"))
        End If
        If Not IsDBNull(dr("PolarizationExpo")) Then
            E.PolarizationExponent = CDbl(dr("PolarizationExpo"))
        End If
        If Not IsDBNull(dr("ByPassFlowFactor")) Then
            E.ByPassFlowFactor = CDbl(dr("ByPassFlowFactor"))
        End If
        If Not IsDBNull(dr("Effective_SArea")) Then
            E.Effective_Surface_Area.Value = CDbl(dr("Effective_SArea"))
        End If
        If Not IsDBNull(dr("SArea_Unit")) Then
            E.Effective_Surface_Area.Unit_Index = CDbl(dr("SArea_Unit"))
        End If
        If Not IsDBNull(dr("Leaf_Len")) Then
            E.Leaf_Length.Value = CDbl(dr("Leaf_Len"))
        End If
        If Not IsDBNull(dr("Len_Unit")) Then
            ' Len_Unit supplies the unit index for both leaf length and path length.
            E.Leaf_Length.Unit_Index = CInt(dr("Len_Unit"))
        End If
        ' This conversion runs even when Leaf_Len and Len_Unit are null, acting on whatever value
        ' and unit index the element already held; the same holds for the path length below.
        E.Leaf_Length.Value = goRosa.ConvertUnit(2, cROSAMain.QtyType.LengthUnit, E.Leaf_Length.Value, E.Leaf_Length.Unit_Index, "frmMain:ConstructionDataFromAccess")
        If Not IsDBNull(dr("PathLen")) Then
            E.pathLength.Value = CDbl(dr("PathLen"))
        End If
        If Not IsDBNull(dr("Len_Unit")) Then
            E.pathLength.Unit_Index = CInt(dr("Len_Unit"))
        End If
        E.pathLength.Value = goRosa.ConvertUnit(2, cROSAMain.QtyType.LengthUnit, E.pathLength.Value, E.pathLength.Unit_Index, "frmMain:ConstructionDataFromAccess")
        If Not IsDBNull(dr("Fouling_Factor")) Then
            E.Membrane.fouling_factor = CDbl(dr("Fouling_Factor"))
        End If
        If Not IsDBNull(dr("PWTID")) Then
            E.PWTID = CDbl(dr("PWTID"))
        End If
        If Not IsDBNull(dr("PWTLength")) Then
            E.PWTLength = CDbl(dr("PWTLength"))
        End If
        If Not IsDBNull(dr("InterConnID")) Then
            E.InterConnID = CDbl(dr("InterConnID"))
        End If
        If Not IsDBNull(dr("InterConnLength")) Then
            E.InterConnLength = CDbl(dr("InterConnLength"))
        End If
        If Not IsDBNull(dr("AdapterID")) Then
            E.AdapterID = CDbl(dr("AdapterID"))
        End If
        If Not IsDBNull(dr("AdapterLength")) Then
            E.AdapterLength = CDbl(dr("AdapterLength"))
        End If
        If Not IsDBNull(dr("PermOutletID")) Then
            E.PermOutletID = CDbl(dr("PermOutletID"))
        End If
        If Not IsDBNull(dr("AvgLengthFactor")) Then
            E.AvgLengthFactor = CDbl(dr("AvgLengthFactor"))
        End If

        ' Set effective surface area to ft^2 since that is the base unit and change all units to be ft if (length is meter - sq meter else sq feet
        E.Effective_Surface_Area.Value = goRosa.ConvertUnit(2, cROSAMain.QtyType.AreaUnit, E.Effective_Surface_Area.Value, E.Effective_Surface_Area.Unit_Index, "modRosaMain:priAssignElementDataXML")
        Dim i As Short
        ' Once the values are converted, only the unit labels are rewritten. Each loop searches
        ' its global unit list for index 2 and stops at the first match.
        For i = 1 To goAreaUnit.Count Step 1
            If goAreaUnit(i).Unit_Index = 2 Then ' area is sq feet
                E.Effective_Surface_Area.Unit = goAreaUnit(i).Unit
                E.Effective_Surface_Area.Unit_Index = goAreaUnit(i).Unit_Index
                Exit For
            End If
        Next
        ' Brine thickness, leaf length and path length all take the same index-2 length label.
        For i = 1 To goLenUnit.Count Step 1
            If goLenUnit(i).Unit_Index = 2 Then ' length is feet
                E.pathLength.Unit = goLenUnit(i).Unit
                E.pathLength.Unit_Index = goLenUnit(i).Unit_Index
                E.Leaf_Length.Unit = goLenUnit(i).Unit
                E.Leaf_Length.Unit_Index = goLenUnit(i).Unit_Index
                E.brineThickness.Unit = goLenUnit(i).Unit
                E.brineThickness.Unit_Index = goLenUnit(i).Unit_Index
                Exit For
            End If
        Next
        ' The hydraulic diameter is derived after the brine thickness was converted and
        ' relabelled, so it shares that unit. For example, a thickness of 0.06 yields 0.03.
        E.Hydraulic_Diameter.Unit = E.brineThickness.Unit
        E.Hydraulic_Diameter.Value = E.brineThickness.Value / 2 ' half the brine feed spacer
        Exit Sub
ConstructionDataFromAccessErr:
        PrintLine(LogFile, "*Exception in clsAppDB:ConstructionDataFromAccess: " & Err.Description)
        EH.colMsg.Add(Err.Description)
    End Sub
    ''' <summary>
    ''' Assigning a column straight to a Double or membrane field raises on a null, such as a null
    ''' A_Val. That jumps to the handler and skips the remaining assignments, leaving A_value
    ''' unchanged.
    ''' </summary>
    Public Shared Sub AValuesFromAccess(ByRef M As cMembrane, ByVal dr As OleDb.OleDbDataReader)
        '  This routine is used to assign all membrane and brine stream A-values from database
        On Error GoTo AValuesFromAccessErr
        PrintLine(LogFile, "clsAppDB:AValuesFromAccess")
        Dim dVal As Double
        dVal = dr("A_Val")
        M.dPercentPolySulfoneSolids = dr("Pct_Poly_Sulflon")
        M.leakage_factor = dr("Leakage_Factor")
        M.A_TCF_Factor_Lo = dr("A_TCF_Factor_Lo")
        M.A_TCF_Factor_Hi = dr("A_TCF_Factor_Hi")
        M.B_TCF_Factor_Lo = dr("B_TCF_Factor_Lo")
        M.B_TCF_Factor_Hi = dr("B_TCF_Factor_Hi")

        ' The stored value is divided by 1440 and tagged with unit index 1. For example, an A_Val
        ' of 2880 becomes 2.
        M.A_value.Value = dVal / 1440
        M.A_value.Unit_Index = 1
        Exit Sub
AValuesFromAccessErr:
        PrintLine(LogFile, "*Exception in clsAppDB:AValuesFromAccess: " & Err.Description)
        EH.colMsg.Add(Err.Description)
    End Sub
    ''' <summary>
    ''' Each of the three streams gets 18 entries in the same ion order, from NH4 at key "1" to
    ''' H2CO3 at key "18", each divided by 1440 as in AValuesFromAccess. A null column makes CDbl
    ''' fail, which skips every later entry in all streams.
    ''' </summary>
    Public Shared Sub BValuesFromAccess(ByRef M As cMembrane, ByVal dr As OleDb.OleDbDataReader)
        '  This routine is used to assign all membrane and brine stream B-values from database
        On Error GoTo BValuesFromAccessErr
        PrintLine(LogFile, "clsAppDB:BValuesFromAccess")
        Dim i As Short
        i = 1
        ' Sodium Stream
        M.B_value_Na_stream(CStr(1)).Qty.Value = CDbl(dr("Na_NH4")) / 1440
        M.B_value_Na_stream(CStr(2)).Qty.Value = CDbl(dr("Na_K")) / 1440
        M.B_value_Na_stream(CStr(3)).Qty.Value = CDbl(dr("Na_Na")) / 1440
        M.B_value_Na_stream(CStr(4)).Qty.Value = CDbl(dr("Na_Mg")) / 1440 'this wasn't on the A-vals table
        M.B_value_Na_stream(CStr(5)).Qty.Value = CDbl(dr("Na_Ca")) / 1440
        M.B_value_Na_stream(CStr(6)).Qty.Value = CDbl(dr("Na_Sr")) / 1440
        M.B_value_Na_stream(CStr(7)).Qty.Value = CDbl(dr("Na_Ba")) / 1440
        M.B_value_Na_stream(CStr(8)).Qty.Value = CDbl(dr("Na_CO3")) / 1440
        M.B_value_Na_stream(CStr(9)).Qty.Value = CDbl(dr("Na_HCO3")) / 1440
        M.B_value_Na_stream(CStr(10)).Qty.Value = CDbl(dr("Na_NO3")) / 1440
        M.B_value_Na_stream(CStr(11)).Qty.Value = CDbl(dr("Na_Cl")) / 1440
        M.B_value_Na_stream(CStr(12)).Qty.Value = CDbl(dr("Na_F")) / 1440
        M.B_value_Na_stream(CStr(13)).Qty.Value = CDbl(dr("Na_SO4")) / 1440
        M.B_value_Na_stream(CStr(14)).Qty.Value = CDbl(dr("Na_SiO2")) / 1440
        M.B_value_Na_stream(CStr(15)).Qty.Value = CDbl(dr("Na_H3BO3")) / 1440
        M.B_value_Na_stream(CStr(16)).Qty.Value = CDbl(dr("Na_H2BO3")) / 1440
        M.B_value_Na_stream(CStr(17)).Qty.Value = CDbl(dr("Na_OH")) / 1440
        M.B_value_Na_stream(CStr(18)).Qty.Value = CDbl(dr("Na_H2CO3")) / 1440
        ' MG Brine stream
        M.B_value_Mg_stream(CStr(1)).Qty.Value = CDbl(dr("Mg_NH4")) / 1440
        M.B_value_Mg_stream(CStr(2)).Qty.Value = CDbl(dr("Mg_K")) / 1440
        M.B_value_Mg_stream(CStr(3)).Qty.Value = CDbl(dr("Mg_Na")) / 1440
        M.B_value_Mg_stream(CStr(4)).Qty.Value = CDbl(dr("Mg_Mg")) / 1440
        M.B_value_Mg_stream(CStr(5)).Qty.Value = CDbl(dr("Mg_Ca")) / 1440
        M.B_value_Mg_stream(CStr(6)).Qty.Value = CDbl(dr("Mg_Sr")) / 1440
        M.B_value_Mg_stream(CStr(7)).Qty.Value = CDbl(dr("Mg_Ba")) / 1440
        M.B_value_Mg_stream(CStr(8)).Qty.Value = CDbl(dr("Mg_CO3")) / 1440
        M.B_value_Mg_stream(CStr(9)).Qty.Value = CDbl(dr("Mg_HCO3")) / 1440
        M.B_value_Mg_stream(CStr(10)).Qty.Value = CDbl(dr("Mg_NO3")) / 1440
        M.B_value_Mg_stream(CStr(11)).Qty.Value = CDbl(dr("Mg_Cl")) / 1440
        M.B_value_Mg_stream(CStr(12)).Qty.Value = CDbl(dr("Mg_F")) / 1440
        M.B_value_Mg_stream(CStr(13)).Qty.Value = CDbl(dr("Mg_SO4")) / 1440
        M.B_value_Mg_stream(CStr(14)).Qty.Value = CDbl(dr("Mg_SiO2")) / 1440
        M.B_value_Mg_stream(CStr(15)).Qty.Value = CDbl(dr("Mg_H3BO3")) / 1440
        M.B_value_Mg_stream(CStr(16)).Qty.Value = CDbl(dr("Mg_H2BO3")) / 1440
        M.B_value_Mg_stream(CStr(17)).Qty.Value = CDbl(dr("Mg_OH")) / 1440
        M.B_value_Mg_stream(CStr(18)).Qty.Value = CDbl(dr("Mg_H2CO3")) / 1440
        'CA Brine Stream
        M.B_value_Ca_stream(CStr(1)).Qty.Value = CDbl(dr("Ca_NH4")) / 1440
        M.B_value_Ca_stream(CStr(2)).Qty.Value = CDbl(dr("Ca_K")) / 1440
        M.B_value_Ca_stream(CStr(3)).Qty.Value = CDbl(dr("Ca_Na")) / 1440
        M.B_value_Ca_stream(CStr(4)).Qty.Value = CDbl(dr("Ca_Mg")) / 1440
        M.B_value_Ca_stream(CStr(5)).Qty.Value = CDbl(dr("Ca_Ca")) / 1440
        M.B_value_Ca_stream(CStr(6)).Qty.Value = CDbl(dr("Ca_Sr")) / 1440
        M.B_value_Ca_stream(CStr(7)).Qty.Value = CDbl(dr("Ca_Ba")) / 1440
        M.B_value_Ca_stream(CStr(8)).Qty.Value = CDbl(dr("Ca_CO3")) / 1440
        M.B_value_Ca_stream(CStr(9)).Qty.Value = CDbl(dr("Ca_HCO3")) / 1440
        M.B_value_Ca_stream(CStr(10)).Qty.Value = CDbl(dr("Ca_NO3")) / 1440
        M.B_value_Ca_stream(CStr(11)).Qty.Value = CDbl(dr("Ca_Cl")) / 1440
        M.B_value_Ca_stream(CStr(12)).Qty.Value = CDbl(dr("Ca_F")) / 1440
        M.B_value_Ca_stream(CStr(13)).Qty.Value = CDbl(dr("Ca_SO4")) / 1440
        M.B_value_Ca_stream(CStr(14)).Qty.Value = CDbl(dr("Ca_SiO2")) / 1440
        M.B_value_Ca_stream(CStr(15)).Qty.Value = CDbl(dr("Ca_H3BO3")) / 1440
        M.B_value_Ca_stream(CStr(16)).Qty.Value = CDbl(dr("Ca_H2BO3")) / 1440
        M.B_value_Ca_stream(CStr(17)).Qty.Value = CDbl(dr("Ca_OH")) / 1440
        M.B_value_Ca_stream(CStr(18)).Qty.Value = CDbl(dr("Ca_H2CO3")) / 1440
        Exit Sub
BValuesFromAccessErr:
        PrintLine(LogFile, "*Exception in clsAppDB:BValuesFromAccess: " & Err.Description)
        EH.colMsg.Add(Err.Description)
    End Sub
    ''' <summary>
    ''' Works on the caller's open connection and leaves it open. The lookup key is the membrane
    ''' code read from tExperimentalElements.
    ''' </summary>
    Public Shared Sub MemDependence(ByVal sMembrane As String, ByVal E As cElement, ByVal conn As OleDb.OleDbConnection)
        'The Boron and Phosphate can be calculated for this Element.
        'pH to calculate phos saved as single precision values
        On Error GoTo MemDependenceErr
        PrintLine(LogFile, "clsAppDB:MemDependence")

        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim sSQL As String

        sSQL = "SELECT * FROM XREF_MEM_DEPENDENCE WHERE Membrane=?"
        cmd = New OleDb.OleDbCommand(sSQL, conn)
        cmd.Parameters.Add(New OleDb.OleDbParameter("Membrane", sMembrane & ""))
        dr = cmd.ExecuteReader()
        ' Only Read once because unique combination of Type/Thermal_Per/Membrane entries
        dr.Read()
        ' Only the first matching row is used; if none matched, reading a column raises and the
        ' handler runs instead.
        E.Membrane.BVal_pH_CO_A = dr("PH_A")
        E.Membrane.BVal_pH_CO_B = dr("PH_B")
        E.Membrane.BVal_pH_CO_C = dr("PH_C")
        E.Membrane.BVal_pH_CO_D = dr("PH_D")
        E.Membrane.BVal_pH_CO_E = dr("PH_E")
        E.Membrane.BVal_pH_CO_F = dr("PH_F")
        E.Membrane.BVal_pH_CO_G = dr("PH_G")
        E.Membrane.BVal_pH_CO_CalcType = dr("PH_CalcType")
        ' Both calculation flags are set only after every pH coefficient was read. A failure above
        ' leaves them as they were.
        E.Membrane.CanCalcBoron = 1
        E.Membrane.CanCalcPhos = 1
        dr.Close()
        cmd.Dispose()
        Exit Sub
MemDependenceErr:
        PrintLine(LogFile, "*Exception in clsAppDB:MemDependence: " & Err.Description)
        EH.colMsg.Add(Err.Description)
    End Sub
End Class
