' Stands in for Excel (Microsoft.Office.Interop.Excel and CreateObject("Excel.Application")): the
' members clsEVA.vb and clsExcel.vb call. A workbook is kept in a small XML file of this stand-in's
' own, whatever the file is named:
'   <Workbook>
'     <Worksheet Name="Sheet1"><Cell Ref="R1C2">text</Cell></Worksheet>
'     <Name Name="Total" RefersTo="Sheet1!R1C2"/>          (a workbook name)
'     <Name Name="Sheet1!Total" RefersTo="Sheet1!R1C2"/>   (a name kept for one sheet)
'   </Workbook>

Namespace Global.Microsoft.Office.Interop.Excel

    <System.Runtime.InteropServices.ProgId("Excel.Application")>
    Public Class ApplicationClass
        ' Like Excel's setting, the default path outlasts the instance that set it.
        Private Shared mDefaultFilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

        Public ReadOnly Property Workbooks As New Workbooks
        Public Property DisplayAlerts As Boolean = True

        Public Property DefaultFilePath As String
            Get
                Return mDefaultFilePath
            End Get
            Set(ByVal value As String)
                mDefaultFilePath = value
            End Set
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Workbooks.List.LastOrDefault()
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return ActiveWorkbook.Worksheets
            End Get
        End Property

        ' Excel's file dialogs: the chosen file name, or False when the user cancels.
        Public Function GetOpenFilename(Optional ByVal FileFilter As Object = Nothing, Optional ByVal FilterIndex As Object = Nothing, Optional ByVal Title As Object = Nothing) As Object
            ' FilterIndex is ignored, so the dialog opens on the first filter, while Excel
            ' preselects the filter that FilterIndex numbers.
            Return AskFilename(New OpenFileDialog, FileFilter, Title)
        End Function

        Public Function GetSaveAsFilename(Optional ByVal InitialFilename As Object = Nothing, Optional ByVal FileFilter As Object = Nothing, Optional ByVal FilterIndex As Object = Nothing, Optional ByVal Title As Object = Nothing) As Object
            Return AskFilename(New SaveFileDialog With {.FileName = CStr(InitialFilename).Split("\"c, "/"c).Last()}, FileFilter, Title)
        End Function

        Private Function AskFilename(ByVal dlg As FileDialog, ByVal FileFilter As Object, ByVal Title As Object) As Object
            Using dlg
                ' Excel's filter pairs are separated by commas, the dialog's by bars.
                dlg.Filter = CStr(If(FileFilter, "Excel Files (*.xls),*.xls")).Replace(",", "|")
                dlg.Title = CStr(Title)
                dlg.InitialDirectory = DefaultFilePath
                If dlg.ShowDialog() = DialogResult.OK Then Return dlg.FileName
                Return False
            End Using
        End Function

        ' Closes every workbook without saving.
        Public Sub Quit()
            Workbooks.List.Clear()
        End Sub
    End Class

    Public Class Workbooks
        Friend ReadOnly List As New List(Of Workbook)

        ' The opened workbook becomes the active one.
        Public Function Open(ByVal Filename As String, Optional ByVal UpdateLinks As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing) As Workbook
            Dim wb As New Workbook(Me, Filename)
            List.Add(wb)
            Return wb
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly mBooks As Workbooks
        Private ReadOnly mDoc As XDocument
        Private mPath As String

        Public ReadOnly Property Worksheets As New Sheets

        Friend Sub New(ByVal books As Workbooks, ByVal sPath As String)
            mBooks = books
            mPath = sPath
            Using fs As System.IO.Stream = System.IO.File.OpenRead(sPath)
                mDoc = XDocument.Load(fs)
            End Using
            For Each x As XElement In mDoc.Root.<Worksheet>
                Worksheets.List.Add(New Worksheet(Me, x))
            Next
        End Sub

        Public ReadOnly Property Sheets As Sheets
            Get
                Return Worksheets
            End Get
        End Property

        Public ReadOnly Property Names As List(Of Name)
            Get
                Return mDoc.Root.<Name>.Select(Function(x) New Name(x.@Name)).ToList()
            End Get
        End Property

        Friend Function FindName(ByVal sName As String) As XElement
            Return mDoc.Root.<Name>.FirstOrDefault(Function(x) x.@Name = sName)
        End Function

        Public Sub Save()
            Using fs As System.IO.Stream = System.IO.File.Create(mPath)
                mDoc.Save(fs)
            End Using
        End Sub

        Public Sub SaveAs(ByVal Filename As Object)
            mPath = CStr(Filename)
            Save()
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            ' With SaveChanges omitted the changes are dropped without a question, whatever
            ' DisplayAlerts holds, where Excel asks the user whether to save while alerts are on.
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then Save()
            mBooks.List.Remove(Me)
        End Sub
    End Class

    Public Class Name
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal sName As String)
            Name = sName
        End Sub
    End Class

    Public Class Sheets
        Implements System.Collections.IEnumerable
        Friend ReadOnly List As New List(Of Worksheet)

        ' By position from 1, or by sheet name.
        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                ' A sheet name that is not found gives Nothing here, where Excel raises an error.
                If TypeOf Index Is String Then Return List.Find(Function(w) w.Name = CStr(Index))
                Return List(CInt(Index) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class Worksheet
        Private ReadOnly mBook As Workbook
        Private ReadOnly mSheet As XElement

        Friend Sub New(ByVal book As Workbook, ByVal x As XElement)
            mBook = book
            mSheet = x
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return mSheet.@Name
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(mSheet, Nothing)
            End Get
        End Property

        ' A named cell of this sheet; a name kept for this sheet comes before a workbook name.
        Public Function Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            ' Only defined names are looked up and Cell2 is ignored, so an address such as A1,
            ' which Excel's Range accepts, throws ArgumentException unless a name of that text
            ' exists.
            Dim x As XElement = If(mBook.FindName(Name & "!" & CStr(Cell1)), mBook.FindName(CStr(Cell1)))
            Dim sRef() As String = If(x Is Nothing, {""}, x.@RefersTo.Split("!"c))
            If sRef(0) <> Name Then Throw New ArgumentException("Sheet " & Name & " has no range " & CStr(Cell1))
            Return New Range(mSheet, sRef(1))
        End Function
    End Class

    Public Class Range
        Private ReadOnly mSheet As XElement
        Private ReadOnly mRef As String

        Friend Sub New(ByVal sheet As XElement, ByVal sRef As String)
            mSheet = sheet
            mRef = sRef
        End Sub

        ' The cell at row and column of the sheet (used on Cells).
        Default Public ReadOnly Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Object
            Get
                Return New Range(mSheet, "R" & CStr(RowIndex) & "C" & CStr(ColumnIndex))
            End Get
        End Property

        ' An empty cell gives Nothing; a value is kept as its text.
        Public Property Value2 As Object
            Get
                ' A number written through Value2 comes back as a String here, where Excel's
                ' Value2 gives a Double.
                Return mSheet.<Cell>.FirstOrDefault(Function(c) c.@Ref = mRef)?.Value
            End Get
            Set(ByVal value As Object)
                Dim c As XElement = mSheet.<Cell>.FirstOrDefault(Function(x) x.@Ref = mRef)
                If c Is Nothing Then
                    c = <Cell Ref=<%= mRef %>/>
                    mSheet.Add(c)
                End If
                c.Value = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)
            End Set
        End Property

        Public ReadOnly Property Value As Object
            Get
                Return Value2
            End Get
        End Property
    End Class

End Namespace
