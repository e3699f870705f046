' A preferences dialog that shows the user's name, company, unit set, temperature unit, balance
' chemical and interface and report languages, lets the user change them, and stores them when the
' Close button is pressed. Load runs in a fixed order: it builds the language table, creates the
' resource manager, fills the unit and balance-chemical lists, reads the stored values into the
' controls, and then fills and selects the two language lists. The order matters because the list
' fillers use rm and tLanguages, and the stored values can only be selected in lists that already
' hold items. Selection handlers copy choices into form fields only once bFormLoaded is set, and
' SaveSettings writes those fields back.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Data
Imports System.Collections
Imports System.Globalization
Imports Microsoft.VisualBasic.FileSystem
Imports System.Resources
Public Class frmPreferences
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' These fields start with the values read in GetRegistryInfo and are overwritten by the
    ''' selection handlers. SaveSettings writes them back, so an untouched combo keeps its loaded
    ''' value.
    ''' </summary>
    Dim sBalChem As String
    Dim sUnits As String
    Dim sUnitsID As Short
    Dim sDir As String
    Dim sCompany As String
    Dim sName As String
    Dim sTempUnit As String
    Dim sReportLanguage As String
    Dim rm As ResourceManager
    ''' <summary>
    ''' Set only as the last step of Load. Every SelectedIndexChanged handler exits while it is
    ''' False, so selections made while the lists are filled and bound do not replace the loaded
    ''' values.
    ''' </summary>
    Dim bFormLoaded As Boolean

    ''' <summary>
    ''' These hold language codes such as "en-US", "zh-CN" or "es". They are passed to
    ''' clsAppRegistry when the settings are saved.
    ''' </summary>
    Dim strUILang As String
    Dim strReportLang As String

    Dim tLanguages As DataTable

    Private Sub frmPreferences_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BuildTable()

        ' This must be created before GetUnits and the language fillers run, because under a zh-CN
        ' culture they look up display text with rm.GetString.
        rm = New ResourceManager("ROSA61.Strings", Me.GetType.Assembly)
        GetUnits()
        GetBalChem()
        GetRegistryInfo()
        GetItemsUI()
        GetItemsReport()
        bFormLoaded = True
    End Sub

    '==================================
    'BUTTONS

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes without calling SaveSettings, so any choices held in the fields are discarded.
        Me.Close()
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Call SaveSettings()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the in-memory list of languages the form offers. The Interface and Report flags
    ''' decide which combo shows each row: English and Chinese appear in both lists, while Spanish
    ''' ("es") appears only in the report list.
    ''' </summary>
    Private Sub BuildTable()
        tLanguages = New DataTable("Languages")

        '----------------------------
        Dim dcIndex As New DataColumn
        dcIndex.DataType = Type.GetType("System.Int32")
        dcIndex.ColumnName = "Index"
        tLanguages.Columns.Add(dcIndex)
        '-----------------------------
        Dim dcDescription As New DataColumn
        dcDescription.DataType = Type.GetType("System.String")
        dcDescription.ColumnName = "Description"
        tLanguages.Columns.Add(dcDescription)
        '-----------------------------
        Dim dcCode As New DataColumn
        dcCode.DataType = Type.GetType("System.String")
        dcCode.ColumnName = "Code"
        tLanguages.Columns.Add(dcCode)
        '----------------------------
        Dim dcInterface As New DataColumn
        dcInterface.DataType = Type.GetType("System.Boolean")
        dcInterface.ColumnName = "Interface"
        tLanguages.Columns.Add(dcInterface)
        '------------------------------
        Dim dcReport As New DataColumn
        dcReport.DataType = Type.GetType("System.Boolean")
        dcReport.ColumnName = "Report"
        tLanguages.Columns.Add(dcReport)
        '------------------------------
        Dim aRow As DataRow
        aRow = tLanguages.NewRow
        aRow.Item("Index") = 1
        aRow.Item("Description") = "English"
        aRow.Item("Code") = "en-US"
        aRow.Item("Interface") = True
        aRow.Item("Report") = True
        tLanguages.Rows.Add(aRow)

        aRow = tLanguages.NewRow
        aRow.Item("Index") = 2
        aRow.Item("Description") = "Chinese"
        aRow.Item("Code") = "zh-CN"
        aRow.Item("Interface") = True
        aRow.Item("Report") = True
        tLanguages.Rows.Add(aRow)

        aRow = tLanguages.NewRow
        aRow.Item("Index") = 3
        aRow.Item("Description") = "Spanish"
        aRow.Item("Code") = "es"
        aRow.Item("Interface") = False
        aRow.Item("Report") = True
        tLanguages.Rows.Add(aRow)

    End Sub
    Private Sub GetRegistryInfo()
        ' Any error jumps to L0, so the controls after the failing statement keep their defaults.
        On Error GoTo L0

        clsAppRegistry.GetUserValues(sName, sCompany, sDir, sUnitsID, sBalChem, sTempUnit, sReportLanguage)

        txtName.Text = sName
        txtCompany.Text = sCompany
        cboBalChem.Text = sBalChem
        cboTempUnits.Text = sTempUnit
        ' Only the first character is tested: a value starting with "C" selects index 0, and
        ' anything else selects index 1. An empty string makes Chars(0) throw, and control goes to
        ' L0.
        If sTempUnit.Chars(0) = "C" Then
            cboTempUnits.SelectedIndex = 0
        Else
            cboTempUnits.SelectedIndex = 1
        End If
        '----------------------
        If IsNumeric(sUnitsID) Then
            ' sUnitsID is a Short, so IsNumeric is true here. The list index is the stored ID
            ' minus one, so an ID of 2 selects the second unit set; this relies on the list order
            ' following IDs from 1.
            cboUnits.SelectedIndex = sUnitsID - 1
        End If

        Exit Sub

L0:
        ' Here the error is only logged and queued in EH.colMsg; no message box is shown, unlike
        ' GetUnits.
        PrintLine(LogFile, "*Exception in frmMain:GetRegistryInfo:" & Err.Description)
        EH.colMsg.Add(Err.Description)

    End Sub
    ''' <summary>
    ''' Writes through the VB SaveSetting store under application "ROSA7", section "UserInfo". Name
    ''' and company are read directly from the text boxes, and the other values come from the
    ''' fields. sDir is never edited on this form, so it is written back unchanged.
    ''' </summary>
    Private Sub SaveSettings()
        SaveSetting("ROSA7", "UserInfo", "Name", txtName.Text)
        SaveSetting("ROSA7", "UserInfo", "Company", txtCompany.Text)
        SaveSetting("ROSA7", "UserInfo", "Units", sUnitsID)
        SaveSetting("ROSA7", "UserInfo", "Temp", sTempUnit)
        SaveSetting("ROSA7", "UserInfo", "Directory", sDir)
        SaveSetting("ROSA7", "UserInfo", "BalChem", sBalChem)

        clsAppRegistry.SetReportLanguage(strReportLang)
        clsAppRegistry.SetUILanguage(strUILang)
    End Sub
    ''' <summary>
    ''' Builds one clsListItem per entry in goUnitSets, walking it from 1 to Count. Each item's
    ''' value is the ID as a string. Items are added only under an en-US or zh-CN culture, so any
    ''' other culture leaves the list empty.
    ''' </summary>
    Private Sub GetUnits()
        Dim i As Integer
        Dim sKey As String
        Dim strTxt As String
        Dim aList As New ArrayList
        On Error GoTo L0

        ' The DataSource is cleared first so that Items.Clear can run on an unbound combo.
        cboUnits.DataSource = Nothing
        cboUnits.Items.Clear()
        For i = 1 To goUnitSets.Count
            If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
                aList.Add(New clsListItem(goUnitSets.Item(i).RName, CStr(goUnitSets.Item(i).ID)))
            End If
            If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
                ' Under zh-CN the display text comes from a resource key built from the ID; for
                ' example, ID 3 gives the key "uid=3".
                sKey = "uid=" & goUnitSets.Item(i).ID
                strTxt = rm.GetString(sKey)
                aList.Add(New clsListItem(strTxt, CStr(goUnitSets.Item(i).ID)))
            End If
            '-------------------------
        Next i
        ' The list is bound only after it is complete. "Text" and "Value" are the clsListItem
        ' properties used for display and for SelectedValue.
        cboUnits.DataSource = aList
        cboUnits.DisplayMember = "Text"
        cboUnits.ValueMember = "Value"
        Exit Sub
L0:
        PrintLine(LogFile, "*Exception in frmPreferences:Units: " & Err.Description)
        EH.colMsg.Add(Err.Description)
        MessageBox.Show(Err.Description, "ROSA Preferences", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Names are added straight to Items and not bound, so SelectedItem is a plain string.
    ''' cboBalChem_SelectedIndexChanged relies on this.
    ''' </summary>
    Private Sub GetBalChem()
        Dim i As Integer
        For i = 1 To goBanChems.Count
            cboBalChem.Items.Add(goBanChems.Item(i).RName)
        Next i
    End Sub


    Private Sub GetItemsUI()
        'This situation consists of three pieces.

        '1) in plain English, get the names of all the languages that are built into this application.

        '2) go through that list and use rm("name") to get the translated names of each language.

        '3) once you have a list of names in the appropriate language, build a list of these, bind the list to the combobox and set the 
        '   selected item to the current lang.
        Dim sText As String
        Dim aList As New ArrayList
        On Error GoTo L0

        cboUILanguages.DataSource = Nothing
        Dim aroLanguages() As DataRow
        ' Filters the table to rows with Interface=True, which here means English and Chinese.
        aroLanguages = tLanguages.Select("Interface=True")

        Dim strTxt As String
        For Each aRow As DataRow In aroLanguages
            If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
                aList.Add(New clsListItem(CType(aRow.Item("Description"), String), CStr(aRow.Item("Code"))))
            End If
            If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
                strTxt = rm.GetString(CType(aRow.Item("Description"), String))
                aList.Add(New clsListItem(strTxt, CStr(aRow.Item("Code"))))
            End If
        Next
        cboUILanguages.DataSource = aList
        cboUILanguages.DisplayMember = "Text"
        cboUILanguages.ValueMember = "Value"

        ' Turns the stored code back into the text shown for the current culture, then selects the
        ' matching entry by setting Text. A code outside these two cases leaves sText as Nothing,
        ' so no entry is selected this way.
        strUILang = clsAppRegistry.GetUILanguage()
        Select Case strUILang
            Case "en-US"
                If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then sText = rm.GetString("English") 'Localized to a Chinese language
                If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then sText = "English"
            Case "zh-CN"
                If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then sText = rm.GetString("Chinese") 'Localized to a Chinese language
                If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then sText = "Chinese"
        End Select
        cboUILanguages.Text = sText

        Exit Sub
L0:
        PrintLine(LogFile, "*Error in frmPreferences:GetItemsUI: " & Err.Description)
        EH.colMsg.Add(Err.Description)
    End Sub
    ''' <summary>
    ''' Follows the same steps as GetItemsUI, but it filters on Report=True and maps the stored code
    ''' "es" to Spanish as well.
    ''' </summary>
    Private Sub GetItemsReport()
        Dim sText As String
        Dim aList As New ArrayList
        On Error GoTo L0

        cboReportLanguages.DataSource = Nothing
        Dim aroLanguages() As DataRow
        aroLanguages = tLanguages.Select("Report=True")

        Dim strTxt As String
        For Each aRow As DataRow In aroLanguages
            If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
                aList.Add(New clsListItem(CType(aRow.Item("Description"), String), CStr(aRow.Item("Code"))))
            End If
            If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
                strTxt = rm.GetString(CType(aRow.Item("Description"), String))
                aList.Add(New clsListItem(strTxt, CStr(aRow.Item("Code"))))
            End If
        Next
        cboReportLanguages.DataSource = aList
        cboReportLanguages.DisplayMember = "Text"
        cboReportLanguages.ValueMember = "Value"

        strReportLang = clsAppRegistry.GetReportLanguage()
        Select Case strReportLang
            Case "en-US"
                If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then sText = rm.GetString("English") 'Localized to a Chinese language
                If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then sText = "English"
            Case "zh-CN"
                If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then sText = rm.GetString("Chinese") 'Localized to a Chinese language
                If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then sText = "Chinese"
            Case "es"
                If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then sText = rm.GetString("Spanish") 'Localized to a Chinese language
                If System.Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then sText = "Spanish"
        End Select
        cboReportLanguages.Text = sText

        Exit Sub
L0:
        PrintLine(LogFile, "*Error in frmPreferences:GetItemsReport: " & Err.Description)
        EH.colMsg.Add(Err.Description)
    End Sub


    '====================================
    'Change on true bound combo box
    '====================================

    Private Sub cboUILanguages_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUILanguages.SelectedIndexChanged
        If Not bFormLoaded Then Exit Sub
        ' SelectedValue is the Code of the chosen row; for example, picking Chinese gives "zh-CN".
        strUILang = cboUILanguages.SelectedValue
    End Sub
    Private Sub cboReportLanguages_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboReportLanguages.SelectedIndexChanged
        If Not bFormLoaded Then Exit Sub
        strReportLang = cboReportLanguages.SelectedValue
    End Sub

    Private Sub cboUnits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUnits.SelectedIndexChanged
        If Not bFormLoaded Then Exit Sub
        ' SelectedItem is accessed late-bound as a clsListItem. Its Value is the ID string, which
        ' is converted to Short when it is assigned.
        sUnitsID = cboUnits.SelectedItem.Value
        sUnits = cboUnits.SelectedItem.Text
    End Sub
    Private Sub cboTempUnits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTempUnits.SelectedIndexChanged
        If Not bFormLoaded Then Exit Sub
        ' The item text is stored as it is. GetRegistryInfo later picks the selected index from
        ' its first character only.
        sTempUnit = cboTempUnits.SelectedItem
    End Sub
    Private Sub cboBalChem_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBalChem.SelectedIndexChanged
        If Not bFormLoaded Then Exit Sub
        sBalChem = cboBalChem.SelectedItem
    End Sub

End Class
