' Loads element entries from ELEMENT_DATA.XLS beside the executable, opened read-only in a private
' Excel instance. ReadSS hands the entries back through its ByRef array and quits Excel on both
' success and error.
Option Strict Off
Option Explicit On

Public Class clsExcel

	Public Shared Function ReadSS(ByRef sList() As String) As Object
		Dim xlApp As Excel.ApplicationClass
		Dim w As Excel.Worksheet
		Dim i As Long
		Dim c As Short
		Dim s As String
		Dim sFile As String

		i = 2

		On Error GoTo ErrorHandler
		PrintLine(LogFile, "clsExcel:ReadSS")

		'create a new instance of excel
		xlApp = CType(CreateObject("Excel.Application"), Excel.ApplicationClass)

		'set the filename parameter
		sFile = System.Windows.Forms.Application.StartupPath & "\ELEMENT_DATA.XLS"
		xlApp.Workbooks.Open(sFile, , True)

		w = xlApp.ActiveWorkbook.Sheets("ELEMENT_DATA")

		' Reads column A from row 2 down to the first empty cell, growing sList by one slot per
		' row. An empty row 2 leaves sList untouched.
		Do While w.Cells(i, 1).Value <> "" 'check for empty row

			ReDim Preserve sList(c) ' increment the array size

			'column 1 = ElementSymbol
			s = w.Cells(i, 1).Value
			sList(c) = s
			i = i + 1
			c = c + 1

		Loop

		xlApp.ActiveWorkbook.Close(True)
		xlApp.Quit()
		xlApp = Nothing

		Exit Function

ErrorHandler: 
		MessageBox.Show(Err.Description, "clsExcel:ReadSS", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
		If Not xlApp Is Nothing Then
			If Not xlApp.ActiveWorkbook Is Nothing Then xlApp.ActiveWorkbook.Close(True)
			xlApp.Quit()
		End If
	End Function
End Class
