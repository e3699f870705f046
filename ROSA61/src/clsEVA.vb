' Exports figures from the current project case into an Excel workbook laid out for element value
' analysis. ElementValueAnalysis drives Excel through automation. It either copies a template to a
' file the user names or asks for an existing file, then checks it with ValidateWorkbook, which
' relies on WorksheetExists and NameExists. It totals vessel, element and power figures across
' passes and stages, and writes each result through UpdateCell into named ranges. Once started,
' Excel is shut down through ExcelCloseQuitObliterate on both the normal and the error path.
Option Strict Off
Option Explicit On

Public Class clsEVA

	''' <summary>
	''' ValidateWorkbook requires a sheet named WORKSHEET_NAME1 to exist; UpdateCell finds its
	''' sheets by position, not by these names.
	''' </summary>
	Const WORKSHEET_NAME1 As String = "EVA_EN"
	Const WORKSHEET_NAME2 As String = "EVA_CH"
	''' <summary>
	''' Returns True whenever the routine finishes without a runtime error, including when
	''' validation rejects the workbook, and False only from the error handler. blnUseColumnOne
	''' picks whether the ranges ending in 1 or those ending in 2 receive the data.
	''' </summary>
	Public Function ElementValueAnalysis(ByRef blnNew As Boolean, ByRef blnUseColumnOne As Boolean, ByVal oProject As cROSAProject, ByRef StatusBarPanel3 As System.Windows.Forms.StatusBar, ByVal pb As System.Windows.Forms.ProgressBar) As Boolean
		' October 14, 2006
		' Modified to export a spreadsheet in 1 pass per recovery
		Dim objExcel As Excel.ApplicationClass
		Dim strExcel As Object
		Dim strEV As String
		Dim strElements As String
		Dim dblFlow As Double
		Dim dblFlowEnglish As Double
		Dim dblEP As Double
		Dim dblCP As Double
		Dim dblTotalPower As Double
		Dim nPVs As Short
		Dim nPVElements As Short
		Dim dblRecovery As Double
		Dim dblPressIn As Double
		Dim dblPressInKPa As Double
		Dim dblPressOut As Double
		Dim dblPressOutKPa As Double
		Dim blnRunOnce As Boolean
		' System pass.
		Dim oSP As cSystemPass
		' Stage.
		Dim oS As cStage

		blnRunOnce = True
		Dim strResult As String
		On Error GoTo ErrorHandler
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		objExcel = CType(CreateObject("Excel.Application"), Excel.ApplicationClass)

		StatusBarPanel3.Text = "Getting the Filename to open"

		'If the current path is different than the calculator (and it's specified),
		'then we should set it so the Open File functions will know where to look.

		strResult = FindProjectFileDirectory()
		' When a project directory is found and Excel's default path differs, the path is set,
		' then Excel is quit and started again before any file dialog is shown. An empty result
		' leaves Excel's own default path in place.
		If strResult <> "" And objExcel.DefaultFilePath <> strResult Then
			objExcel.DefaultFilePath = strResult
			objExcel.Quit()
			objExcel = CType(CreateObject("Excel.Application"), Excel.ApplicationClass)
		End If


		' With prompts off, SaveAs below overwrites an existing file without asking, and closing a
		' workbook raises no save dialog.
		objExcel.DisplayAlerts = False

		' A new document starts as EVATemplate.xls beside the executable and is saved under the
		' name the user picks. That copy is then reopened below like any existing file.
		If blnNew Then ' workbook is new, open a template then do a "save as" for the new filename
			strExcel = System.Windows.Forms.Application.StartupPath & "\EVATemplate.xls"
			objExcel.Workbooks.Open(CStr(strExcel))
			strExcel = objExcel.GetSaveAsFilename(strResult & "\MyEVADocument.xls", , , "Enter a file name for your new EVA document")
			' A cancelled dialog leaves strExcel as False, so SaveAs is skipped and the template
			' is closed unchanged.
			If TypeOf strExcel Is String Then objExcel.ActiveWorkbook.SaveAs((strExcel))
			' Closing here means the reopened file is the only open workbook. UpdateCell's
			' objExcel.Worksheets therefore refers to that file.
			objExcel.ActiveWorkbook.Close()
		Else
			' The filter argument pairs a description with a pattern, separated by a comma, so
			' only .xls files are listed.
			strExcel = objExcel.GetOpenFilename("Excel Files (*.xls),*.xls", , "Locate the ROSA Element Value Analysis Spreadsheet")
		End If
		' Excel answers False instead of a name when no file was chosen. Excel is still shut down
		' and the function returns True.
		If TypeOf strExcel Is String Then
			System.Windows.Forms.Application.DoEvents()
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
			objExcel.Workbooks.Open(CStr(strExcel))
			StatusBarPanel3.Text = "Validating the workbook"
			If ValidateWorkbook(objExcel.ActiveWorkbook) Then

				' Every range name passed to UpdateCell below gets this suffix, so one run fills
				' exactly one of the two sets of names that ValidateWorkbook checks.
				If Not blnUseColumnOne Then strEV = "2" Else If blnUseColumnOne Then strEV = "1"
				' data into the eva spreadsheet is based on the following assumptions:
				' 1)  System is single pass.
				' 2)  System has only 1 stage.
				' 3)  System has only 1 stage with l pressure vessels.
				' 4)  stage has only 1 stage with 1 element per pressure vessel.

				'Initial setup for gathering data.

				StatusBarPanel3.Text = "Reading the data from the current project case"
				' Progress is reported at fixed points (10, 20, 40, 60, 80, 100), not in
				' proportion to the work done.
				pb.Value = 10

				'Gather required data from project object.
				For Each oSP In oProject(CStr(cState.nCurrentCase)).RO_System.Passes
					For Each oS In oSP.Stages
						strElements = strElements & oS.PressureVessels(CStr(1)).Elements.Item(1).ProdName & " (" & oS.PressureVessels(CStr(1)).Elements.Count & ") "
						nPVs = oS.Num_PVs + nPVs
						nPVElements = nPVElements + oS.PressureVessels(CStr(1)).Elements.Count * oS.Num_PVs
						' Each stage's booster pump is added here and each pass's own pump after
						' the stage loop, so dblTotalPower covers all pumps in the system.
						dblTotalPower = dblTotalPower + oS.BoosterPump.PumpPower.Value
					Next oS
					' Pressures and pass recovery come from pass 1 only. Feed pressure is the
					' first vessel's feed pressure in stage 1 plus that stage's plumbing pressure
					' drop, and concentrate pressure is the pass outlet. Each is converted twice,
					' with different target codes, for the two unit columns.
					If oSP.PassNum = 1 Then

						dblPressIn = goRosa.ConvertUnit(2, cROSAMain.QtyType.PressureUnit, oSP.Stages(CStr(1)).PressureVessels(CStr(1)).feed_stream.Pressure.Value + oSP.Stages(CStr(1)).PressDropInPlumbing.Value, oSP.Stages(CStr(1)).PressureVessels(CStr(1)).feed_stream.Pressure.Unit_Index, "EVA")
						dblPressInKPa = goRosa.ConvertUnit(1, cROSAMain.QtyType.PressureUnit, oSP.Stages(CStr(1)).PressureVessels(CStr(1)).feed_stream.Pressure.Value + oSP.Stages(CStr(1)).PressDropInPlumbing.Value, oSP.Stages(CStr(1)).PressureVessels(CStr(1)).feed_stream.Pressure.Unit_Index, "EVA")
						dblPressOut = goRosa.ConvertUnit(2, cROSAMain.QtyType.PressureUnit, oSP.Concentrate_Stream.Pressure.Value, oSP.Concentrate_Stream.Pressure.Unit_Index, "EVA")
						dblPressOutKPa = goRosa.ConvertUnit(1, cROSAMain.QtyType.PressureUnit, oSP.Concentrate_Stream.Pressure.Value, oSP.Concentrate_Stream.Pressure.Unit_Index, "EVA")
						' The fraction becomes a percentage, e.g. 0.75 gives 75.
						dblRecovery = oSP.Recovery * 100
					End If
					dblTotalPower = dblTotalPower + oSP.Pump.PumpPower.Value
				Next oSP

				pb.Value = 20

				' The whole system's permeate flow is converted twice, with target codes 3 and 1,
				' and both results serve as divisors below.
				dblFlow = goRosa.ConvertUnit(3, cROSAMain.QtyType.flowunit, oProject.Item(CStr(cState.nCurrentCase)).RO_System.permeate_stream.Flow.Value, oProject.Item(CStr(cState.nCurrentCase)).RO_System.permeate_stream.Flow.Unit_Index, "EVA")
				dblFlowEnglish = goRosa.ConvertUnit(1, cROSAMain.QtyType.flowunit, oProject.Item(CStr(cState.nCurrentCase)).RO_System.permeate_stream.Flow.Value, oProject.Item(CStr(cState.nCurrentCase)).RO_System.permeate_stream.Flow.Unit_Index, "EVA")

				' Power is divided by each converted flow, and dblCP is further divided by 0.06.
				' For example, power 60 with dblFlow 100 gives dblEP 0.6, and with dblFlowEnglish
				' 100 gives dblCP 60 / 100 / 0.06 = 10. A zero flow gives Infinity or NaN from
				' Double division, not an error.
				dblEP = dblTotalPower / dblFlow
				dblCP = dblTotalPower / dblFlowEnglish / 0.06
				StatusBarPanel3.Text = "Inserting the data"

				pb.Value = 40

				' UpdateCell logs and swallows its own errors. A range missing from either sheet
				' therefore stops neither the remaining writes nor the save.
				UpdateCell(objExcel, "Project" & strEV, oProject.Proj_Name & " Case " & CStr(cState.nCurrentCase))
				UpdateCell(objExcel, "Element" & strEV, strElements)
				UpdateCell(objExcel, "ProductionMetric" & strEV, dblFlow)
				UpdateCell(objExcel, "ProductionEnglish" & strEV, dblFlowEnglish)
				UpdateCell(objExcel, "SysRecovery" & strEV, oProject.Item(CStr(cState.nCurrentCase)).RO_System.Recovery * 100)

				pb.Value = 60

				UpdateCell(objExcel, "FeedPressBar" & strEV, dblPressIn)
				UpdateCell(objExcel, "FeedPressPSI" & strEV, dblPressInKPa)
				UpdateCell(objExcel, "ConPressBar" & strEV, dblPressOut)
				UpdateCell(objExcel, "ConPressPSI" & strEV, dblPressOutKPa)
				UpdateCell(objExcel, "PassRecovery" & strEV, dblRecovery)
				UpdateCell(objExcel, "PV" & strEV, nPVs)
				UpdateCell(objExcel, "PVElements" & strEV, nPVElements)
				UpdateCell(objExcel, "Power" & strEV, dblTotalPower)

				pb.Value = 80

				UpdateCell(objExcel, "EnergyEnglish" & strEV, dblCP)
				UpdateCell(objExcel, "EnergyMetric" & strEV, dblEP)


				StatusBarPanel3.Text = "Saving the workbook"
				pb.Value = 100
				' Saves in place, and ExcelCloseQuitObliterate later closes the workbook with
				' saving again.
				objExcel.ActiveWorkbook.Save()
				StatusBarPanel3.Text = strExcel & " was updated."
			End If
		Else
			StatusBarPanel3.Text = "A spreadsheet was not selected."
		End If
		' Also reached when validation failed, so Excel is shut down in that case too, with the
		' workbook left unsaved by this routine.
		ExcelCloseQuitObliterate(objExcel)
		ElementValueAnalysis = True
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		Exit Function
' Any runtime error from the Excel automation or the project lookups lands here. Excel is closed
' only if it was created, and False tells the caller the export failed.
ErrorHandler: 
		StatusBarPanel3.Text = "Error in ElementValueAnalysis routine!"
		System.Windows.Forms.MessageBox.Show(Err.Description, "Element Value Analysis", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
		If Not objExcel Is Nothing Then ExcelCloseQuitObliterate(objExcel)
		ElementValueAnalysis = False
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Function

	''' <summary>
	''' Requires the EVA_EN sheet, then checks all 30 range names in both suffix sets. Every missing
	''' name is collected so the user sees them together, not one at a time.
	''' </summary>
	Private Function ValidateWorkbook(ByRef objWorkbook As Object) As Object
		Dim strErrorSummary As String = ""
		On Error GoTo ErrorHandler
		If WorksheetExists(CType(objWorkbook, Excel.Workbook), WORKSHEET_NAME1) Then
			' check for existence of the named ranges required.
			NameExists(objWorkbook, "Project1", strErrorSummary)
			NameExists(objWorkbook, "Project2", strErrorSummary)
			NameExists(objWorkbook, "Element1", strErrorSummary)
			NameExists(objWorkbook, "Element2", strErrorSummary)
			NameExists(objWorkbook, "ProductionMetric1", strErrorSummary)
			NameExists(objWorkbook, "ProductionMetric2", strErrorSummary)
			NameExists(objWorkbook, "ProductionEnglish1", strErrorSummary)
			NameExists(objWorkbook, "ProductionEnglish2", strErrorSummary)
			NameExists(objWorkbook, "SysRecovery1", strErrorSummary)
			NameExists(objWorkbook, "SysRecovery2", strErrorSummary)
			NameExists(objWorkbook, "FeedPressBar1", strErrorSummary)
			NameExists(objWorkbook, "FeedPressBar2", strErrorSummary)
			NameExists(objWorkbook, "FeedPressPSI1", strErrorSummary)
			NameExists(objWorkbook, "FeedPressPSI2", strErrorSummary)
			NameExists(objWorkbook, "ConPressBar1", strErrorSummary)
			NameExists(objWorkbook, "ConPressBar2", strErrorSummary)
			NameExists(objWorkbook, "ConPressPSI1", strErrorSummary)
			NameExists(objWorkbook, "ConPressPSI2", strErrorSummary)
			NameExists(objWorkbook, "PassRecovery1", strErrorSummary)
			NameExists(objWorkbook, "PassRecovery2", strErrorSummary)
			NameExists(objWorkbook, "PV1", strErrorSummary)
			NameExists(objWorkbook, "PV2", strErrorSummary)
			NameExists(objWorkbook, "PVElements1", strErrorSummary)
			NameExists(objWorkbook, "PVElements2", strErrorSummary)
			NameExists(objWorkbook, "Power1", strErrorSummary)
			NameExists(objWorkbook, "Power2", strErrorSummary)
			NameExists(objWorkbook, "EnergyEnglish1", strErrorSummary)
			NameExists(objWorkbook, "EnergyEnglish2", strErrorSummary)
			NameExists(objWorkbook, "EnergyMetric1", strErrorSummary)
			NameExists(objWorkbook, "EnergyMetric2", strErrorSummary)

			' Any collected text means at least one name was missing. The list gets a heading and
			' is shown with a critical icon before False is returned.
			If Not strErrorSummary = "" Then
				strErrorSummary = "This workbook is not formatted to work with EVA." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "It has the following errors:" & Chr(13) & Chr(10) & strErrorSummary
				MsgBox(strErrorSummary, 16, gstrROSAVersion)
				ValidateWorkbook = False
			Else
				ValidateWorkbook = True
			End If
		Else
			MsgBox("This workbook does not have a worksheet named 'EVA_EN'.  It may not be used in Element Value Analysis calculations.", 16, gstrROSAVersion)

		End If
		Exit Function
ErrorHandler: 
		' Errors are shown to the user here and go no further.
		MessageBox.Show(Err.Description, "ValidateWorkbook", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
	End Function

	''' <summary>
	''' Scans the workbook's sheets in order, comparing names with =. The first match returns True;
	''' no match leaves the False set at the start.
	''' </summary>
	Private Function WorksheetExists(ByRef objWorkbook As Excel.Workbook, ByRef strName As String) As Object
		Dim objWorksheet As Excel.Worksheet
		WorksheetExists = False
		For Each objWorksheet In objWorkbook.Worksheets
			If objWorksheet.Name = strName Then
				WorksheetExists = True
				Exit Function
			End If
		Next objWorksheet
	End Function
	' Routine used as an error trap for inquiring about a workbook name.
	Private Sub NameExists(ByRef objWorkbook As Object, ByRef strName As Object, ByRef strErrorMessage As String)
		On Error GoTo ErrorHandler
		Dim objName As Object
		For Each objName In objWorkbook.Names
			If objName.Name = strName Then
				Exit Sub
			End If
		Next objName
		If strErrorMessage = "" Then
			strErrorMessage = "Name " & strName & " does not exist."
		Else
			strErrorMessage = strErrorMessage & Chr(13) & Chr(10) & "Range " & strName & " does not exist."
		End If
		Exit Sub
ErrorHandler: 
		' When the scan itself fails, the error is shown and nothing is added to the message for
		' that name.
		MessageBox.Show(Err.Description, "clsEVA:NameExists", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
	End Sub
	' Routine used to close excel.
	Private Sub ExcelCloseQuitObliterate(ByRef objExcel As Excel.ApplicationClass)
		' Closes the active workbook, saving changes, then quits Excel. The cursor is reset
		' because this also runs from the error path of ElementValueAnalysis.
		If Not objExcel.ActiveWorkbook Is Nothing Then
			objExcel.ActiveWorkbook.Close(True)
		End If
		objExcel.Quit()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Writes varValue into the named range strCell on the first and then the second worksheet of
	''' the active workbook, chosen by position, so both sheets must define the name. An error on
	''' the first sheet jumps to the handler and skips the second write. Errors are written only to
	''' LogFile and are never shown to the user.
	''' </summary>
	Private Sub UpdateCell(ByRef objExcel As Excel.ApplicationClass, ByRef strCell As String, ByRef varValue As Object)
		On Error GoTo ErrorHandler
		Dim objWs As Excel.Worksheet				'use in referring to worksheets
		Dim objWbr As Excel.Range					'use in cell referencing
		objWs = CType(objExcel.Worksheets.Item(1), Excel.Worksheet)
		' Missing.Value fills Range's optional second argument, so the range is looked up by name
		' alone.
		objWbr = objWs.Range(strCell, System.Reflection.Missing.Value)
		objWbr.Value2 = varValue
		objWs = CType(objExcel.Worksheets.Item(2), Excel.Worksheet)
		objWbr = objWs.Range(strCell, System.Reflection.Missing.Value)
		objWbr.Value2 = varValue

		Exit Sub

ErrorHandler: 
		PrintLine(LogFile, "Exception in Eva:UpdateCell: " & Err.Description)
	End Sub


End Class
