' Handles the scaling calculations on the main form: the ion-exchange softening option, the pH and
' LSI/Stiff-Davis buttons, and edits to the project name. Each calculation path reads its inputs
' from text boxes, stores the recovery and options in the current case of oProject, and calls
' RunScalingCal with a scaling type. On a zero error code it reloads TDBGridScaling and writes the
' results back to the text boxes. The pH and index paths share the dosing-chemical direction rule
' in ChkpHOnDosing, and both return at once while mblnEnableScaling is False. Under the zh-CN
' culture, messages come from the resource manager rm.
Option Strict Off
Option Explicit On

Imports ROSA61.cState
Imports ROSA61.RosaMain
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This runs only after the form has loaded, and only when the option becomes checked, so
    ''' unchecking it does nothing here. When checked, it stores ScalingType 2 for the current case,
    ''' disables the user-adjusted frame and enables the leakage inputs.
    ''' </summary>
    Private Sub rbIonExch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbIonExch.CheckedChanged
        Dim sErr As String
        Dim idx As Short
        On Error GoTo ErrHandler
        If bFormLoaded Then
            If rbIonExch.Checked Then
                oProject.Item(CStr(nCurrentCase)).ScalingType = 2

                ' This marks the diagram as stale. DrawConfiguration redraws only while bDraw is
                ' True and clears it afterwards.
                bDraw = True
                fraUserAdj.Enabled = False 'disable User Adjusted data
                lblMgLeak.Enabled = True
                lblMgLeakUnit.Enabled = True
                lblCaLeak.Enabled = True
                lblCaLeakUnit.Enabled = True
                btnCalcScale.Enabled = True
                txtMgLeak.Enabled = True
                txtCaLeak.Enabled = True

                ' Softening runs with no dosing chemical selected for the case.
                oProject.Item(CStr(nCurrentCase)).Dosing_Chem.RName = ""

                ' Validation comes first, and only an empty result leads to the calculation.
                ' ShwScaleMsg is called on both branches.
                sErr = ChkScaleSoftening(idx)
                Dim sMsgTitle As String = "Scaling"
                If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
                    sMsgTitle = rm.GetString("Scaling")
                End If
                ' Trim makes a message that holds only spaces count as no error.
                If Trim(sErr) > "" Then
                    txtScaleInfo.Text = ""
                    MessageBox.Show(sErr, sMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtScaleInfo.Focus()
                Else
                    ' CalScaleSoftening repeats ChkScaleSoftening itself, so it does not depend on
                    ' this check having been made.
                    Call CalScaleSoftening()
                End If
                Call ShwScaleMsg()
            End If
        End If
        Exit Sub
ErrHandler:
        EH.LogError(Err, "frmMain:rbIonExch_CheckedChanged")
    End Sub

    ''' <summary>
    ''' Returns nothing or an empty string when the leakages are usable, and a warning text
    ''' otherwise. It sets idx to 6 for a bad calcium entry and 5 for a bad magnesium entry. The
    ''' checks run in order, calcium, then magnesium, then ChkScaleNOChem, and stop at the first
    ''' problem.
    ''' </summary>
    Private Function ChkScaleSoftening(Optional ByRef idx As Short = 0) As String
        Dim sErr As String
        On Error GoTo ErrHandler
        If Not IsNumeric(txtCaLeak.Text) Then
            sErr = "Enter leakage value for calcium ion."
            If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
                sErr = rm.GetString("CalcIonMsg")
            End If
            idx = 6
            Return sErr
        ElseIf CDbl(txtCaLeak.Text) <= 0 Then
            txtCaLeak.Text = "0.1"
            Return sErr
        End If

        If Not IsNumeric(txtMgLeak.Text) Then
            sErr = "Enter leakage value for magnesium ion."
            If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
                sErr = rm.GetString("MagIonMsg")
            End If
            idx = 5
            Return sErr
        ElseIf CDbl(txtMgLeak.Text) < 0 Then
            txtMgLeak.Text = "0"
            Return sErr
        End If

        ' Only when both leakages pass is the result left to ChkScaleNOChem, which also receives
        ' idx.
        sErr = ChkScaleNOChem(idx)
        Return sErr
ErrHandler:
        EH.LogError(Err, "frmMain:ChkScaleSoftening")
        Return sErr
    End Function

    ''' <summary>
    ''' Runs the Softening calculation at the unadjusted feed pH with a zero target index. Recovery
    ''' is read as a percent and divided by 100, so 75 becomes 0.75.
    ''' </summary>
    Private Sub CalScaleSoftening()
        Dim idx As Short
        Dim nErr As Integer
        Dim sErr As String
        On Error Resume Next
        Dim sMsg As String
        On Error GoTo ErrHandler
        Dim dCaLeak, dMgLeak As Double
        Dim sngTemp As Single

        sMsg = ChkScaleSoftening(idx)
        If sMsg > "" Then
            MsgBox(sMsg) : Exit Sub
        End If

        dCaLeak = CDbl(txtCaLeak.Text)
        dMgLeak = CDbl(txtMgLeak.Text)
        sngTemp = CSng(txtScalingTemp.Text)

        oProject.Item(CStr(nCurrentCase)).ScalingRecovery = CDbl(txtScalingRecovery.Text) / 100

        ' Selects the adjusted-feed option and sets ScalingAcidWater on the case before the
        ' calculation runs.
        rbAdjFeed.Checked = True
        oProject.Item(CStr(nCurrentCase)).ScalingAcidWater = True

        RunScalingCal("frmMain:CalScaleSoftening", oProject.Item(CStr(nCurrentCase)), cROSAFeed.TypeScaling.Softening, sngTemp, oProject.Item(CStr(nCurrentCase)).WaterFed.pH, 0, dCaLeak, dMgLeak, oProject.Temperature_Unit, nErr, sErr, 20, 0.02)

        ' RunScalingCal fills nErr. Zero means success and the grid is reloaded from the case; any
        ' other value is reported with its number and the sErr text.
        If nErr = 0 Then
            LoadScalingConc2Grid(oProject.Item(CStr(nCurrentCase)), "frmMain:CalScaleSoftening")
            Call TDBGridScaling.Refresh()
        Else
            MsgBox("Error on scaling calculation (Error #:" & CStr(nErr) & ")" & vbCrLf & sErr)
        End If
        Exit Sub
ErrHandler:
        EH.LogError(Err, "frmMain:CalScaleSoftening")
    End Sub

    Private Sub btnCalcScale_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalcScale.Click
        ' Delegates to the shared Scaling routine, passing False and this handler's name as the
        ' caller tag.
        Scaling(False, "btnCalcScale_Click")
    End Sub

    ''' <summary>
    ''' Recalculates scaling for the target pH typed in txtScalePh. Nothing happens while scaling is
    ''' disabled or the case has no ion entry. A non-numeric pH is rejected, while exactly 0 is
    ''' taken to mean the current adjusted feed pH.
    ''' </summary>
    Private Sub CalcScalePh(ByVal sFrom As String)
        Dim nErr As Integer
        Dim sErr As String
        Dim sngTemp As Single
        Dim nConc As Double
        Dim nPH As Double

        On Error GoTo ErrHandler
        Cursor.Current = Cursors.WaitCursor

        Dim Scaledetermine As Short = 0

        If mblnEnableScaling = False Or oProject.Item(CStr(nCurrentCase)).EnterIons = False Then Exit Sub
        ' Check pH entry
        If Not IsNumeric(txtScalePh.Text) Then
            MsgBox("Enter pH value for calculation.", , "Scaling data")
            txtScalePh.Text = ""
            txtScalePh.Focus()
            Exit Sub
        ElseIf CDbl(txtScalePh.Text) = 0 Then
            txtScalePh.Text = Format(oProject.Item(CStr(nCurrentCase)).Fed_Adjusted.pH, "0.0#")
        End If

        ' The target pH must move in the direction the selected dosing chemical allows. On a
        ' violation the box is reset to the current adjusted pH and nothing is calculated.
        Dim sMSg As String = ChkpHOnDosing(CDbl(txtScalePh.Text), oProject.Item(CStr(nCurrentCase)).Dosing_Chem.RName, "frmMain:CalcScalePh")

        If sMSg > "" Then
            txtScalePh.Text = Format(oProject.Item(CStr(nCurrentCase)).Fed_Adjusted.pH, "0.0#")
            MessageBox.Show(sMSg, "pH", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        sngTemp = CSng(txtScalingTemp.Text)
        If IsNumeric(txtScaleConc.Text) Then nConc = CDbl(txtScaleConc.Text)
        If IsNumeric(txtScalePh.Text) Then nPH = CDbl(txtScalePh.Text)
        oProject.Item(CStr(nCurrentCase)).ScalingRecovery = CDbl(txtScalingRecovery.Text) / 100

        ' The Adj_pH run passes 0 as the target concentration, so nPH drives the result.
        RunScalingCal("frmMain:CalcScalePh", oProject.Item(CStr(nCurrentCase)), cROSAFeed.TypeScaling.Adj_pH, sngTemp, nPH, 0, 0, 0, oProject.Temperature_Unit, nErr, sErr, 20, 0.02)

        If nErr = 0 Then
            LoadScalingConc2Grid(oProject.Item(CStr(nCurrentCase)), "frmMain:CalcScalePh")
            Call TDBGridScaling.Refresh()
            ' The box shows the adjusted pH reached, with one or two decimals: 7 gives 7.0 and
            ' 7.256 gives 7.26. LSI is shown when both feed and rejected TDS are below 10000,
            ' otherwise Stiff-Davis. For example, a feed of 800 with a reject of 12000 gives
            ' Stiff-Davis.
            txtScalePh.Text = Format(oProject.Item(CStr(nCurrentCase)).Fed_Adjusted.pH, "0.0#")
            If oProject.Item(CStr(nCurrentCase)).WaterFed.TDS.Value < 10000 And oProject.Item(CStr(nCurrentCase)).Fed_Rejected.TDS.Value < 10000 Then
                txtScaleConc.Text = Format(oProject.Item(CStr(nCurrentCase)).Fed_Rejected.Lsi, "0.000")
            Else
                txtScaleConc.Text = Format(oProject.Item(CStr(nCurrentCase)).Fed_Rejected.StiffDavis, "0.000")
            End If
        Else
            MsgBox("Error on scaling calculation (Error #:" & CStr(nErr) & ")" & vbCrLf & sErr)
            ' A failed run clears mblnEnableScaling. After that, CalcScalePh and CalcScaleConc
            ' both return at their first check until the flag is set True again.
            mblnEnableScaling = False
        End If
        Call ShwScaleMsg()

        Cursor.Current = Cursors.Default
        Exit Sub
ErrHandler:
        EH.LogError(Err, "frmMain:CalcScalePh_Click")
    End Sub

    Private Sub btnCalScalePh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalScalePh.Click
        ' The button press is logged before the calculation starts.
        PrintLine(LogFile, "User clicked pH-GO button.")
        Call CalcScalePh("btnCalScalePh_Click")
    End Sub

    ''' <summary>
    ''' Returns a warning when the entry moves the pH the wrong way for the dosing chemical, and an
    ''' empty string otherwise. The chemical is found by case-insensitive name in goDosingChems, and
    ''' the first item of its Descs, when numeric, gives a code. Code 0 allows only a pH at or above
    ''' the original feed pH, code 1 only at or below it, and other codes set no limit. If nothing
    ''' matches, the code stays 0.
    ''' </summary>
    Private Function ChkpHOnDosing(ByVal Entry As Double, ByVal Chem As String, ByVal sFrom As String) As String
        Dim nError As Short
        Dim i As Short
        Dim sMSg As String = ""
        Dim sMsgTemp As String = ""
        On Error GoTo ErrHandler
        For i = 1 To goDosingChems.Count
            ' Every chemical is scanned. If several share the name, the last one with a numeric
            ' first description sets the code.
            If UCase(goDosingChems.Item(i).RName) = UCase(Chem) Then
                If goDosingChems.Item(i).Descs.Count > 0 Then
                    If IsNumeric(goDosingChems.Item(i).Descs.Item(1)) Then
                        nError = CShort(goDosingChems.Item(i).Descs.Item(1))
                    End If
                End If
            End If
        Next i
        Select Case nError
            Case 0
                ' Both sides are rounded to two decimals, so an entry of 7.004 against a feed pH
                ' of 7.0 counts as equal and passes. With code 0, an entry of 6.8 against a feed
                ' pH of 7.2 returns the lower-limit message.
                If Math.Round(Entry, 2) < Math.Round(oProject.Item(CStr(nCurrentCase)).WaterFed.pH, 2) Then
                    If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
                        sMSg = rm.GetString("PhNoLower")
                    Else
                        sMSg = "pH value cannot be lower than the pH of the original feed when adjusting pH with " & Chem & "."
                    End If
                End If
            Case 1
                If Math.Round(Entry, 2) > Math.Round(oProject.Item(CStr(nCurrentCase)).WaterFed.pH, 2) Then
                    If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
                        sMSg = rm.GetString("PhNoHigher1")
                        ' The Chinese message is built from two resource pieces placed around the
                        ' chemical name.
                        sMSg += Chem
                        sMSg += rm.GetString("PhNoHigher2")
                    Else
                        sMSg = "pH value cannot be higher than the pH of the original feed when adjusting pH with " & Chem & "."
                    End If
                End If
        End Select
        Return sMSg
ErrHandler:
        EH.LogError(Err, "frmMain:ChkpHOnDosing")
    End Function

    ''' <summary>
    ''' Creates the cDrawing object on first use and draws the system into Panel1 only when bDraw is
    ''' set, then clears bDraw. The status bar shows either the count of messages collected in
    ''' EH.colMsg or Ready.
    ''' </summary>
    Private Sub DrawConfiguration(ByVal sFrom As String)
        On Error GoTo ErrHandler
        If oDrawing Is Nothing Then oDrawing = New cDrawing
        If bDraw Then
            Call oDrawing.DrawSystem(Panel1, oProject.Item(CStr(nCurrentCase)))
        End If
        bDraw = False
        If EH.colMsg.Count > 0 Then
            StatusBarPanel3.Text = CStr(EH.colMsg.Count) & " error(s) occurred. See log file."
        Else
            StatusBarPanel3.Text = "Ready..."
        End If
        Exit Sub
ErrHandler:
        EH.LogError(Err, "frmMain:DrawConfiguration")
    End Sub

    Private Sub btnCalScaleConc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalScaleConc.Click
        PrintLine(LogFile, "User clicked SDI-GO button.")
        CalcScaleConc("btnCalScaleConc_Click")

    End Sub

    ''' <summary>
    ''' Calculates the adjustment needed to reach the target index typed in txtScaleConc. It uses
    ''' Rej_LSI when feed and rejected TDS are both below 10000, otherwise SDIndex. Non-numeric pH,
    ''' temperature or recovery boxes are skipped rather than rejected, so those values stay 0 or
    ''' keep the case's earlier recovery.
    ''' </summary>
    Private Sub CalcScaleConc(ByVal sFrom As String)
        Dim nPH, nConc As Double
        Dim nErr As Integer
        Dim sngTemp As Single
        Dim sErr As String
        Dim sPHMsg As String
        Dim Scaledetermine As Short

        On Error GoTo ErrHandler
        Cursor.Current = Cursors.WaitCursor
        PrintLine(LogFile, "frmMain:CalcScaleConc From: " & sFrom)
        Scaledetermine = 1

        If mblnEnableScaling = False Or oProject.Item(CStr(nCurrentCase)).EnterIons = False Then
            Exit Sub
        ElseIf Not IsNumeric(txtScaleConc.Text) Then
            If oProject.Item(CStr(nCurrentCase)).WaterFed.TDS.Value < 10000 And oProject.Item(CStr(nCurrentCase)).Fed_Rejected.TDS.Value < 10000 Then
                MsgBox("Enter LSI value for calculation.", , "Scaling data")
            Else
                MsgBox("Enter Stiff Davis value for calculation.", , "Scaling data")
            End If
            txtScaleConc.Text = ""
            txtScaleConc.Focus()
            Exit Sub
        End If

        If IsNumeric(txtScaleConc.Text) Then nConc = CDbl(txtScaleConc.Text)
        If IsNumeric(txtScalePh.Text) Then nPH = CDbl(txtScalePh.Text)
        If IsNumeric(txtScalingTemp.Text) Then sngTemp = CSng(txtScalingTemp.Text)
        If IsNumeric(txtScalingRecovery.Text) Then oProject.Item(CStr(nCurrentCase)).ScalingRecovery = CDbl(txtScalingRecovery.Text) / 100

        ' The rejected TDS tested here is the case's value from before this run, because the test
        ' comes before RunScalingCal.
        If oProject.Item(CStr(nCurrentCase)).WaterFed.TDS.Value < 10000 And oProject.Item(CStr(nCurrentCase)).Fed_Rejected.TDS.Value < 10000 Then
            RunScalingCal("frmMain:CalcScaleConc", oProject.Item(CStr(nCurrentCase)), cROSAFeed.TypeScaling.Rej_LSI, sngTemp, nPH, nConc, 0, 0, oProject.Temperature_Unit, nErr, sErr, 20, 0.01)
        Else
            RunScalingCal("frmMain:CalcScaleConc", oProject.Item(CStr(nCurrentCase)), cROSAFeed.TypeScaling.SDIndex, sngTemp, nPH, nConc, 0, 0, oProject.Temperature_Unit, nErr, sErr, 20, 0.01)
        End If

        If nErr = 0 Then
            ' The index target can push the adjusted pH in a direction the dosing chemical does
            ' not allow. In that case the user is warned, and the pH path runs instead through the
            ' pH button handler, using whatever pH is still in txtScalePh. The grid is then not
            ' loaded from this run.
            sPHMsg = ChkpHOnDosing(oProject.Item(CStr(nCurrentCase)).Fed_Adjusted.pH, oProject.Item(CStr(nCurrentCase)).Dosing_Chem.RName, "frmMain:CalcScaleConc")
            If sPHMsg > "" Then
                MessageBox.Show(sPHMsg, "pH", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Call btnCalScalePh_Click(New Object, New EventArgs)
                Exit Sub
            End If
            LoadScalingConc2Grid(oProject.Item(CStr(nCurrentCase)), "frmMain:CalcScaleConc")
            TDBGridScaling.Refresh()
            ' Results are written back in the same formats as in CalcScalePh.
            txtScalePh.Text = Format(oProject.Item(CStr(nCurrentCase)).Fed_Adjusted.pH, "0.0#")

            If oProject.Item(CStr(nCurrentCase)).WaterFed.TDS.Value < 10000 And oProject.Item(CStr(nCurrentCase)).Fed_Rejected.TDS.Value < 10000 Then
                txtScaleConc.Text = Format(oProject.Item(CStr(nCurrentCase)).Fed_Rejected.Lsi, "0.000")
            Else
                txtScaleConc.Text = Format(oProject.Item(CStr(nCurrentCase)).Fed_Rejected.StiffDavis, "0.000")
            End If
        Else
            MsgBox("Error on scaling calculation (Error #:" & CStr(nErr) & ")" & vbCrLf & sErr)
        End If
        Call ShwScaleMsg()

        Cursor.Current = Cursors.Default
        Exit Sub
ErrHandler:
        EH.LogError(Err, "frmMain:CalcScaleConc")
    End Sub

    ''' <summary>
    ''' Removes the first forbidden character found and exits, and assigning Text raises this
    ''' handler again to strip the next one. For "a/b.c", the first pass removes "/", the nested
    ''' pass removes ".", and the innermost pass stores "abc" as the project name and window title.
    ''' lblInvalidChar ends up visible because each outer pass sets it after its nested pass
    ''' returns.
    ''' </summary>
    Private Sub txtProjectName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProjectName.TextChanged
        Dim i, n As Short
        Dim MyString As String

        ' Edits made before bFormLoaded is set are ignored, so they neither strip characters nor
        ' rename the project.
        If Not bFormLoaded Then Exit Sub

        lblInvalidChar.Visible = False
        MyString = txtProjectName.Text
        n = MyString.Length

        For i = 0 To n - 1
            If MyString(i) = "\" Or MyString(i) = "/" Or MyString(i) = "." Or MyString(i) = "," Or _
                MyString(i) = ";" Or MyString(i) = ":" Or MyString(i) = "&" Or MyString(i) = "?" Or _
                MyString(i) = "%" Or MyString(i) = "*" Or MyString(i) = "^" Or MyString(i) = "~" Or _
                MyString(i) = "@" Or MyString(i) = "#" Or MyString(i) = "$" Or MyString(i) = "<" Or _
                MyString(i) = ">" Or MyString(i) = "|" Or MyString(i) = """" Then
                txtProjectName.Text = MyString.Remove(i, 1)
                lblInvalidChar.Visible = True
                Exit Sub
            End If
        Next

        oProject.Proj_Name = txtProjectName.Text
        Me.Text = "ROSA Control Panel - " & txtProjectName.Text
    End Sub
End Class
