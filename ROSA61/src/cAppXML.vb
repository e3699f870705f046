' Reads lookup lists from rosacfg.xml in the application's startup folder. GetNodes loads the
' whole file on every call and returns the root's matching child elements. Each reader passes it
' one element name and copies child-element text into an array or into a clsWaterTypes object.
' Only _GetWaterTypes traps errors; in the other readers a missing file or a missing child element
' goes straight to the caller as an exception.
Imports System.Xml

Public Class cAppXML
    ''' <summary>
    ''' Set once from Application.StartupPath, so the file must sit beside the executable.
    ''' </summary>
    Private Shared strXmlFile As String = Application.StartupPath & "\rosacfg.xml"

    Public Shared Function GetNodes(ByVal sName As String) As XmlNodeList
        Dim XMLDoc As XmlDocument = New XmlDocument
        XMLDoc.Load(strXmlFile)
        Dim rootElem As XmlElement = XMLDoc.DocumentElement
        Dim selectedNodes As XmlNodeList
        ' sName is treated as an XPath relative to the root, so a plain name matches only the
        ' root's direct children.
        selectedNodes = rootElem.SelectNodes(sName)
        Return selectedNodes
    End Function


    Public Shared Sub _GetWaterTypes(ByRef dt As clsWaterTypes)
        ' Any failure jumps to L0, including CInt on non-numeric Index or sys_idx text; rows
        ' already added to dt stay there.
        On Error GoTo L0
        Dim waterTypeNodes As XmlNodeList = GetNodes("XREF_WATER_TYPE")
        Dim i As Integer
        For i = 0 To waterTypeNodes.Count - 1
            Dim n As XmlNode = waterTypeNodes(i)
            Dim s As String = n("Description").InnerXml
            ' InnerXml keeps markup escaped, so a "<" in a description arrives as "&lt;". Other
            ' entities stay escaped.
            Dim s2 As String = s.Replace("&lt;", "<")
            dt.AddRow(CInt(n("Index").InnerXml), s2, CInt(n("sys_idx").InnerXml))
        Next

        Exit Sub
L0:
        ' The error is written to the log and also queued in EH.colMsg, and it is not rethrown.
        PrintLine(LogFile, "*Exception in cAppXML:GetWaterTypes: " & Err.Description)
        EH.colMsg.Add(Err.Description)
    End Sub


    Public Shared Function _GetProducts() As String()
        ' Starts with two slots and grows to j + 2 after each node, so n nodes give max(2, n + 1)
        ' elements with the last one Nothing; for example, 3 nodes yield 4 entries.
        Dim ArrProducts(1) As String
        Dim ProductNodes As XmlNodeList = GetNodes("qry_Product_Desc_Export")
        For j As Integer = 0 To ProductNodes.Count - 1
            Dim n As XmlNode = ProductNodes(j)
            ArrProducts(j) = n("Description").InnerXml
            ReDim Preserve ArrProducts(j + 1)
        Next

        Return ArrProducts
    End Function

    Public Shared Function _GetUnits() As String()
        Dim strUnits() As String
        Dim UnitNodes As XmlNodeList = GetNodes("qry_Unit_Set")
        For j As Integer = 0 To UnitNodes.Count - 1
            ' Grows by one slot per node; with no matching nodes the array is never allocated and
            ' Nothing is returned.
            ReDim Preserve strUnits(j)
            Dim n As XmlNode = UnitNodes(j)
            ' Index text is joined directly to Description text, with no separator.
            strUnits(j) = n("Index").InnerXml()
            strUnits(j) &= n("Description").InnerXml()
        Next

        Return strUnits
    End Function

    Public Shared Function _GetBalChem() As String()
        ' Grows the same way as _GetProducts, leaving one trailing Nothing slot after the last
        ' node.
        Dim strBalChem(1) As String
        Dim ChemNodes As XmlNodeList = GetNodes("XREF_BALANCE_CHEM")
        For j As Integer = 0 To ChemNodes.Count - 1
            Dim n As XmlNode = ChemNodes(j)
            strBalChem(j) = n("Description").InnerXml()
            ReDim Preserve strBalChem(j + 1)
        Next

        Return strBalChem
    End Function

    Public Shared Function _GetDosingChem() As String()

        Dim strDosingChem() As String
        Dim ChemNodes As XmlNodeList = GetNodes("XREF_DOSING_CHEM")
        For j As Integer = 0 To ChemNodes.Count - 1
            ' As in _GetUnits, an empty node list leaves the result Nothing.
            ReDim Preserve strDosingChem(j)
            Dim n As XmlNode = ChemNodes(j)
            strDosingChem(j) = n("Description").InnerXml()
        Next

        Return strDosingChem
    End Function



End Class
