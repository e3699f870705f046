' Keeps the project's water streams in step with the form's unit, temperature and scaling inputs.
' A change of unit set records the new flow and pressure indices and converts stored values only
' when an index actually changes. RecalcTemp walks every case, pass and stage, converting each
' stored temperature and relabelling it through AssignWaterTemp. Temperature, recovery and dosing
' entries are validated when their box loses focus, written into the current case (nCurrentCase,
' nCurrentFeed), and followed by recalculation and display refresh. The OrderFeed, OrderFlux and
' OrderRec arrays, indexed by nCurrentPass - 1, rank which pass parameters were entered most
' recently.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic


Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Converts every stored temperature of every case from unit index intFrom to intTo: each raw
	''' feed, the mixed feed, the adjusted feed, the RO system's three streams, then each pass's and
	''' each stage's feed, concentrate and permeate. Each value goes through goRosa.ConvertUnit and
	''' is written back by AssignWaterTemp, which also relabels the unit. The one-letter argument
	''' differs per stream and is passed unchanged to both calls.
	''' </summary>
	Private Sub RecalcTemp(ByVal intTo As Short, ByVal intFrom As Short)
		' Any error jumps to L0, so streams after the failing one keep their values in the old
		' unit.
		On Error GoTo L0
		Dim i As Short
		Dim jj As Short
		Dim k As Short
		Dim oStage As cStage
		Dim Stream As cWater
		Dim ROSAItem As cROSAProjItem
		Dim pass As cSystemPass
		Dim oRoSys As cROSASys
		Dim Temp As Double
		Dim ConvT As Double
		Dim objCol As colStream
		
		' Cases are looked up by their number as a string key, from 1 to GetMaxCaseNum.
		For i = 1 To oProject.GetMaxCaseNum 
			For jj = 1 To oProject.Item(CStr(i)).WaterFeeds.Count
				Temp = oProject.Item(CStr(i)).WaterFeeds.Item(jj).Temperature.Value
				ConvT = goRosa.ConvertUnit(intTo, cROSAMain.QtyType.TemperatureUnit, Temp, intFrom, "A")
				AssignWaterTemp(oProject.Item(CStr(i)).WaterFeeds.Item(jj), ConvT, intTo, "A")
                ' The display is refreshed only when the converted feed is the one the form is
                ' showing, so its text boxes show the new unit.
                If (i = nCurrentCase) And (jj = nCurrentFeed) Then
                    UpdateTemperatures("RecalcTemp")
                End If
			Next 
			
			Temp = oProject.Item(CStr(i)).WaterFed.Temperature.Value
			ConvT = goRosa.ConvertUnit(intTo, cROSAMain.QtyType.TemperatureUnit, Temp, intFrom, "B")
			' Logs the mixed-feed temperature before and after conversion.
			PrintLine(LogFile, "T1=" & CType(Temp, String) & " T2=" & CType(ConvT, String))
			AssignWaterTemp(oProject.Item(CStr(i)).WaterFed, ConvT, intTo, "B")
            If i = nCurrentCase Then UpdateTemperatures("RecalcTemp")
			
			Temp = oProject.Item(CStr(i)).Fed_Adjusted.Temperature.Value
			ConvT = goRosa.ConvertUnit(intTo, cROSAMain.QtyType.TemperatureUnit, Temp, intFrom, "C")
			AssignWaterTemp(oProject.Item(CStr(i)).Fed_Adjusted, ConvT, intTo, "C")
            If (i = nCurrentCase) Then UpdateTemperatures("RecalcTemp")
			
			Temp = oProject.Item(CStr(i)).RO_System.feed_stream.Temperature.Value
			ConvT = goRosa.ConvertUnit(intTo, cROSAMain.QtyType.TemperatureUnit, Temp, intFrom, "D")
            AssignWaterTemp(oProject.Item(CStr(i)).RO_System.feed_stream, ConvT, intTo, "D")
			
			Temp = oProject.Item(CStr(i)).RO_System.Concentrate_Stream.Temperature.Value
			ConvT = goRosa.ConvertUnit(intTo, cROSAMain.QtyType.TemperatureUnit, Temp, intFrom, "E")
			AssignWaterTemp(oProject.Item(CStr(i)).RO_System.Concentrate_Stream, ConvT, intTo, "E")
			
			Temp = oProject.Item(CStr(i)).RO_System.permeate_stream.Temperature.Value
			ConvT = goRosa.ConvertUnit(intTo, cROSAMain.QtyType.TemperatureUnit, Temp, intFrom, "F")
			AssignWaterTemp(oProject.Item(CStr(i)).RO_System.permeate_stream, ConvT, intTo, "F")
			
			' Passes are indexed by position, while stages below are fetched by the string key
			' CStr(k).
			For jj = 1 To oProject.Item(CStr(i)).RO_System.Passes.Count
                pass = oProject.Item(CStr(i)).RO_System.Passes.Item(jj)
				Temp = oProject.Item(CStr(i)).RO_System.Passes.Item(jj).feed_stream.Temperature.Value
				ConvT = goRosa.ConvertUnit(intTo, cROSAMain.QtyType.TemperatureUnit, Temp, intFrom, "G")
                AssignWaterTemp(pass.feed_stream, ConvT, intTo, "G")
				
                Temp = oProject.Item(CStr(i)).RO_System.Passes.Item(jj).Concentrate_Stream.Temperature.Value
				ConvT = goRosa.ConvertUnit(intTo, cROSAMain.QtyType.TemperatureUnit, Temp, intFrom, "H")
                AssignWaterTemp(pass.Concentrate_Stream, ConvT, intTo, "H")
				
                Temp = oProject.Item(CStr(i)).RO_System.Passes.Item(jj).permeate_stream.Temperature.Value
				ConvT = goRosa.ConvertUnit(intTo, cROSAMain.QtyType.TemperatureUnit, Temp, intFrom, "I")
                AssignWaterTemp(pass.permeate_stream, ConvT, intTo, "I")
				
				For k = 1 To oProject.Item(CStr(i)).RO_System.Passes.Item(jj).Stages.Count
                    oStage = oProject.Item(CStr(i)).RO_System.Passes.Item(jj).Stages.Item(CStr(k))
                    Temp = oProject.Item(CStr(i)).RO_System.Passes.Item(jj).Stages.Item(CStr(k)).feed_stream.Temperature.Value
					ConvT = goRosa.ConvertUnit(intTo, cROSAMain.QtyType.TemperatureUnit, Temp, intFrom, "J")
                    AssignWaterTemp(oStage.feed_stream, ConvT, intTo, "J")
					
					Temp = oProject.Item(CStr(i)).RO_System.Passes.Item(jj).Stages.Item(CStr(k)).Concentrate_Stream.Temperature.Value
					ConvT = goRosa.ConvertUnit(intTo, cROSAMain.QtyType.TemperatureUnit, Temp, intFrom, "K")
                    AssignWaterTemp(oStage.Concentrate_Stream, ConvT, intTo, "K")
					
					Temp = oProject.Item(CStr(i)).RO_System.Passes.Item(jj).Stages.Item(CStr(k)).permeate_stream.Temperature.Value
					ConvT = goRosa.ConvertUnit(intTo, cROSAMain.QtyType.TemperatureUnit, Temp, intFrom, "L")
                    AssignWaterTemp(oStage.permeate_stream, ConvT, intTo, "L")
				Next 
			Next 
		Next 
        Exit Sub
L0:
		EH.LogError(Err, "frmMain:RecalcTemp")
	End Sub
	
	''' <summary>
	''' Stores dblTemp as the stream's temperature. When idx is zero or more, it also sets the unit
	''' index and symbol: any idx up to 1 gives °C and 2 gives °F. For example, RecalcTemp(2, 1)
	''' labels every stream °F. A negative idx changes only the value and leaves the unit fields as
	''' they were.
	''' </summary>
	Private Sub AssignWaterTemp(ByRef o As cWater, ByRef dblTemp As Double, ByVal idx As Short, ByVal sFrom As String)
		Dim Unit As String
        o.Temperature.Value = dblTemp

        If idx >= 0 Then
            Select Case idx
                Case Is <= 1
                    Unit = "°C"
                Case 2
                    Unit = "°F"
            End Select
            o.Temperature.Unit_Index = idx
            o.Temperature.Unit = (Unit)
            ' Whichever stream o is, the current case's mixed-feed label is set too, so converting
            ' another case also relabels the shown case.
            oProject.Item(CStr(nCurrentCase)).WaterFed.Temperature.Unit = (Unit)
        End If
    End Sub
	
	''' <summary>
	''' bFormLoaded stops this from running while the combo is filled during load. The chosen item's
	''' Text is the unit-set name and its Value is the numeric ID.
	''' </summary>
	Private Sub cboUnits_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboUnits.SelectedIndexChanged
		Dim sName As String
		Dim id As Short
		If Not bFormLoaded Then Exit Sub
		
		sName = CStr(cboUnits.SelectedItem.Text)
		id = CShort(cboUnits.SelectedItem.Value)
		
		PrintLine(LogFile, "User selected " & sName & "[" & id & "]")
		UnitsChanged(sName, id)
	End Sub
	
	''' <summary>
	''' Records the chosen unit set and maps its ID to flow and pressure indices through RosaMain.
	''' Stored flows or pressures are converted only if their index changes. The old indices must be
	''' read before oProject is updated, because RecalcFlow and RecalcPressure are given the old
	''' index and the new unit string.
	''' </summary>
	Private Sub UnitsChanged(ByVal strName As String, ByVal nID As Short)
		On Error GoTo L0
		Dim strUnit As String
		Dim OldFl As Short
		Dim OldP As Short
		
		' Both branches leave RName equal to strName; it is rewritten only when blank or
		' different.
		If Trim(oProject.Unit.RName) > "" Then
			If strName <> Trim(oProject.Unit.RName) Then
				oProject.Unit.RName = strName 
			End If
		Else
			oProject.Unit.RName = strName 
		End If
		
		' An unset index (zero or less) is treated as 1. For example, Flow_Unit_Idx 0 with a new
		' set that maps flow to 1 triggers no RecalcFlow.
		If oProject.Flow_Unit_Idx > 0 Then OldFl = oProject.Flow_Unit_Idx Else OldFl = 1
		If oProject.Press_Unit_Idx > 0 Then OldP = oProject.Press_Unit_Idx Else OldP = 1
		
		oProject.Unit.ID = nID
		
		oProject.Flow_Unit_Idx = RosaMain.FlowIdxOnUnitSet(nID)
		oProject.Press_Unit_Idx = RosaMain.PressureIdxOnUnitSet(nID)

        oProject.sFlowUnit = FlowUnit(oProject.Flow_Unit_Idx)
        oProject.sPressUnit = PressUnit(oProject.Press_Unit_Idx)

		If oProject.Flow_Unit_Idx <> OldFl Then RecalcFlow(OldFl, oProject.sFlowUnit)
		If oProject.Press_Unit_Idx <> OldP Then RecalcPressure(OldP, oProject.sPressUnit)
        Exit Sub
L0:
		EH.LogError(Err, "frmMain:UnitsChanged")
	End Sub
	
	''' <summary>
	''' Flips the welcome-screen option and its check mark together, then saves the Boolean as the
	''' string "True" or "False" through clsAppRegistry.
	''' </summary>
	Private Sub mnuWelcomeScreen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuWelcomeScreen.Click
		If mnuWelcomeScreen.Checked Then
			bShowWelcome = False
			mnuWelcomeScreen.Checked = False
		Else
			bShowWelcome = True
			mnuWelcomeScreen.Checked = True
		End If
		
		clsAppRegistry.SetShowWelcome(CStr(bShowWelcome))
	End Sub
	
	''' <summary>
	''' The three Order arrays hold each pass's ranks 1 to 3 for feed flow, flux and recovery, with
	''' 1 for the field entered last. Entering feed flow makes it rank 1 and shifts the others down.
	''' Example: Feed=3, Flux=1, Rec=2 becomes Feed=1, Flux=2, Rec=3. If feed is already rank 1, no
	''' other rank changes.
	''' </summary>
	Private Sub txtConfigFeedFlow_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtConfigFeedFlow.Enter
		Dim iPass As Short
		
		iPass = nCurrentPass - 1
		
		txtConfigPermFlow.BackColor = System.Drawing.Color.LightGray
		txtConfigRecovery.BackColor = System.Drawing.Color.White
		txtConfigFeedFlow.BackColor = System.Drawing.Color.White
		txtConfigPermFlux.BackColor = System.Drawing.Color.LightGray
		If OrderFeed(iPass) = 2 Then
			If OrderFlux(iPass) = 1 Then OrderFlux(iPass) = 2 Else OrderRec(iPass) = 2
		ElseIf OrderFeed(iPass) = 3 Then 
			If OrderFlux(iPass) = 1 Then
				OrderRec(iPass) = 3
				OrderFlux(iPass) = 2
			Else
				OrderFlux(iPass) = 3
				OrderRec(iPass) = 2
			End If
		End If
		OrderFeed(iPass) = 1
	End Sub
	
	''' <summary>
	''' Same ranking shift as for feed flow, applied to OrderFlux, with OrderFeed and OrderRec
	''' moving down.
	''' </summary>
	Private Sub txtConfigPermFlow_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtConfigPermFlow.Enter
		Dim iPass As Short
		iPass = nCurrentPass - 1

		txtConfigPermFlow.BackColor = System.Drawing.Color.White
		txtConfigRecovery.BackColor = System.Drawing.Color.White
		txtConfigFeedFlow.BackColor = System.Drawing.Color.LightGray
		
		txtConfigPermFlux.BackColor = System.Drawing.Color.White
		If OrderFlux(iPass) = 2 Then
			If OrderFeed(iPass) = 1 Then OrderFeed(iPass) = 2 Else OrderRec(iPass) = 2
		ElseIf OrderFlux(iPass) = 3 Then 
			If OrderFeed(iPass) = 1 Then
				OrderRec(iPass) = 3
				OrderFeed(iPass) = 2
			Else
				OrderFeed(iPass) = 3
				OrderRec(iPass) = 2
			End If
		End If
		OrderFlux(iPass) = 1
	End Sub
	
	''' <summary>
	''' Shares the OrderFlux rank with the permeate-flow box, so either box counts as the same
	''' parameter; only the grayed box differs.
	''' </summary>
	Private Sub txtConfigPermFlux_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtConfigPermFlux.Enter
		Dim iPass As Short
		iPass = nCurrentPass - 1

		txtConfigPermFlow.BackColor = System.Drawing.Color.White
		txtConfigRecovery.BackColor = System.Drawing.Color.LightGray
		txtConfigFeedFlow.BackColor = System.Drawing.Color.White
		txtConfigPermFlux.BackColor = System.Drawing.Color.White
		If OrderFlux(iPass) = 2 Then
			If OrderFeed(iPass) = 1 Then OrderFeed(iPass) = 2 Else OrderRec(iPass) = 2
		ElseIf OrderFlux(iPass) = 3 Then 
			If OrderFeed(iPass) = 1 Then
				OrderRec(iPass) = 3
				OrderFeed(iPass) = 2
			Else
				OrderFeed(iPass) = 3
				OrderRec(iPass) = 2
			End If
		End If
		OrderFlux(iPass) = 1
	End Sub
	
	''' <summary>
	''' Makes recovery rank 1. Example: Rec=3, Flux=1, Feed=2 becomes Rec=1, Flux=2, Feed=3.
	''' </summary>
	Private Sub txtConfigRecovery_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtConfigRecovery.Enter
		Dim iPass As Short
		
		iPass = nCurrentPass - 1
		txtConfigPermFlow.BackColor = System.Drawing.Color.White

        txtConfigRecovery.BackColor = System.Drawing.Color.White

		txtConfigFeedFlow.BackColor = System.Drawing.Color.LightGray
		txtConfigPermFlux.BackColor = System.Drawing.Color.White
		If OrderRec(iPass) = 2 Then
			If OrderFlux(iPass) = 1 Then OrderFlux(iPass) = 2 Else OrderFeed(iPass) = 2
		ElseIf OrderRec(iPass) = 3 Then 
			If OrderFlux(iPass) = 1 Then
				OrderFeed(iPass) = 3
				OrderFlux(iPass) = 2
			Else
				OrderFlux(iPass) = 3
				OrderFeed(iPass) = 2
			End If
		End If
		OrderRec(iPass) = 1
	End Sub
	
	''' <summary>
	''' Applies the typed feed temperature to the current feed. With entered ions, the value is set
	''' tentatively and the solution is re-solved by ReCalcSolutionOnpH; on failure the old value is
	''' restored. On success without bChemEqu, the mixture, ion grid and totals are recomputed; the
	''' mixed temperature is recalculated in both success cases. Without ions, the feed, the mixed
	''' feed and dTemperature are set directly.
	''' </summary>
	Private Sub ChangeFeedTempEntry()
        Dim dblOld As Double
        Dim bChemEqu As Boolean
        Dim dblTempTotal As Double
        Dim dblTotalKScale As Double
        Dim dblTemp As Double
        On Error GoTo L0
        ' A non-numeric entry raises here and goes to L0; UpdateFeedTemp checks IsNumeric before
        ' calling.
        dblTemp = CType(txtFeedTemp.Text, Double)

        If oProject.Item(CStr(nCurrentCase)).EnterIons Then
            dblOld = oProject.Item(CStr(nCurrentCase)).WaterFeeds.Item(nCurrentFeed).Temperature.Value
            oProject.Item(CStr(nCurrentCase)).WaterFeeds.Item(nCurrentFeed).Temperature.Value = dblTemp
            If ReCalcSolutionOnpH(oProject.Item(CStr(nCurrentCase)).WaterFeeds.Item(nCurrentFeed), bChemEqu) Then

                If bChemEqu Then
                Else
                    oProject.Item(CStr(nCurrentCase)).CalWaterMixture("frmMain:ChangeFeedTempEntry")
                    LoadCalIonConc2Grid(oProject.Item(CStr(nCurrentCase)).WaterFeeds.Item(nCurrentFeed), "frmMain:ChangeFeedTempEntry")

                    dblTempTotal = LoadTotalIons()

                End If
                CalcMixTemp(oProject.Item(CStr(nCurrentCase)))

            Else

                oProject.Item(CStr(nCurrentCase)).WaterFeeds.Item(nCurrentFeed).Temperature.Value = dblOld

            End If
        Else
            oProject.Item(CStr(nCurrentCase)).WaterFeeds.Item(nCurrentFeed).Temperature.Value = dblTemp
            oProject.Item(CStr(nCurrentCase)).WaterFed.Temperature.Value = dblTemp
            dTemperature = dblTemp
        End If
        ' Runs on every path except an error, including the restored-value case, so the display
        ' matches the stored temperature.
        UpdateTemperatures("ChangeFeedTempEntry")
        Exit Sub
L0:
        EH.LogError(Err, "frmMain:ChangeFeedTempEntry")

    End Sub
	
	Private Sub txtFeedTemp_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFeedTemp.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter becomes Tab so the Leave handler runs and validates the value.
		If KeyAscii = 13 Then System.Windows.Forms.SendKeys.Send("{TAB}")
		
	End Sub
	
	Private Sub txtFeedTemp_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFeedTemp.Leave
		UpdateFeedTemp()
	End Sub

    ''' <summary>
    ''' Non-numeric text is ignored silently. A hard error from chkTemperature shows a message, puts
    ''' focus back and stops; an advisory one only warns. The change is applied only when it differs
    ''' from the stored feed temperature by more than 0.1: stored 25.0 and typed 25.05 changes
    ''' nothing.
    ''' </summary>
    Private Sub UpdateFeedTemp()
        Dim bAdvisory As Boolean
        Dim sTempErr As String
        Dim dblTemp As Double
        Dim sTemp As String
        sTemp = txtFeedTemp.Text
        If Not IsNumeric(sTemp) Then Exit Sub

        dblTemp = CType(sTemp, Double)
        sTempErr = chkTemperature(dblTemp, oProject.Temperature_Unit, bAdvisory)
        If sTempErr > "" Then
            If Not bAdvisory Then

                txtFeedTemp.Text = CStr(dblTemp)

                MsgBox(sTempErr, 0, "Wrong Temperature")

                txtFeedTemp.Focus()

                Exit Sub
            Else

                MsgBox(sTempErr, 0, "Temperature Warning")

            End If
        End If

        'User has left the form after making changes other than scaling
        If nCurrentFeed = 0 Then
            ' Feed numbering starts at 1, so a zero feed index falls back to the first feed before
            ' the lookup below.
            nCurrentFeed = 1
        End If
        If Math.Abs(oProject.Item(CStr(nCurrentCase)).WaterFeeds.Item(nCurrentFeed).Temperature.Value - CType(txtFeedTemp.Text, Double)) > 0.1 Then
            ChangeFeedTempEntry()
        End If

    End Sub
	
	
	''' <summary>
	''' Ignored while the form loads or the case changes. For scaling type 1, ChkpHOnDosing checks
	''' the adjusted-feed pH against the chosen chemical. A returned message means the adjusted pH
	''' is reset to the original feed pH before the chemical is stored. Either way the chemical's
	''' ions are derived and scale concentrations recalculated. Other scaling types store the
	''' chemical only when its name changes and always reset the adjusted pH.
	''' </summary>
	Private Sub cboScalingDosingChem_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboScalingDosingChem.SelectedIndexChanged
        Dim s As String
        Dim strChecked As String
        Dim lID As Long
        If Not bFormLoaded Then Exit Sub
        If bCaseChanging Then Exit Sub
        On Error GoTo L0
        PrintLine(LogFile, "frmMain:cboScalingDosingChem_SelectedIndexChanged")

        With cboScalingDosingChem
            strChecked = CStr(.SelectedItem)
        End With
        If oProject.Item(CStr(nCurrentCase)).ScalingType = 1 Then
            'check if name does not allow any dosing action
            s = ChkpHOnDosing((oProject.Item(CStr(nCurrentCase)).Fed_Adjusted.pH), strChecked, "frmMain:cboScalingDosingChem_SelectedIndexChanged")
            If s > "" Then
                s = s & vbCrLf & vbCrLf & _
                    "pH value in adjusted feed will be changed to " & _
                    "the same value as the original feed."
                MsgBox(s)
                oProject.Item(CStr(nCurrentCase)).Fed_Adjusted.pH = oProject.Item(CStr(nCurrentCase)).WaterFed.pH
                oProject.Item(CStr(nCurrentCase)).Dosing_Chem.RName = strChecked
                ' Maps the chosen name to its ID in the goDosingChems list.
                lID = goRosa.GetDescID(goDosingChems, strChecked)
                oProject.Item(CStr(nCurrentCase)).Dosing_Chem.ID = CType(lID, Integer)
                ' Fills mstrDosingCatIon and mstrDosingAnion, the module-level ion names for the
                ' chosen chemical.
                GetIonsFromChemical(oProject.Item(CStr(nCurrentCase)).Dosing_Chem, mstrDosingCatIon, mstrDosingAnion)
                txtScalePh.Text = CStr(oProject.Item(CStr(nCurrentCase)).Fed_Adjusted.pH)
                CalcScaleConc("cboScalingDosingChem")
            Else
                oProject.Item(CStr(nCurrentCase)).Dosing_Chem.RName = strChecked
                ' lID is a fresh local, so it is 0 here and the ID is always looked up by name.
                If lID <= 0 Then
                    lID = goRosa.GetDescID(goDosingChems, strChecked)
                End If
                oProject.Item(CStr(nCurrentCase)).Dosing_Chem.ID = CType(lID, Integer)

                With oProject.Item(CStr(nCurrentCase))
                    GetIonsFromChemical(.Dosing_Chem, mstrDosingCatIon, mstrDosingAnion)
                End With
                
                    CalcScaleConc("cboScalingDosingChem")

            End If
        Else
            ' The comparison ignores case, so selecting the same chemical again skips the lookup.
            If UCase(oProject.Item(CStr(nCurrentCase)).Dosing_Chem.RName) <> UCase(strChecked) Then
                oProject.Item(CStr(nCurrentCase)).Dosing_Chem.RName = strChecked
                If lID <= 0 Then
                    lID = goRosa.GetDescID(goDosingChems, strChecked)
                End If
                oProject.Item(CStr(nCurrentCase)).Dosing_Chem.ID = CType(lID, Integer)

                With oProject.Item(CStr(nCurrentCase))
                    GetIonsFromChemical(.Dosing_Chem, mstrDosingCatIon, mstrDosingAnion)
                End With

            End If
            ' Runs whether or not the chemical changed, so the scaling pH box always shows the
            ' original feed pH.
            oProject.Item(CStr(nCurrentCase)).Fed_Adjusted.pH = oProject.Item(CStr(nCurrentCase)).WaterFed.pH
            txtScalePh.Text = CStr(oProject.Item(CStr(nCurrentCase)).Fed_Adjusted.pH)
        End If
        bDraw = True
        Exit Sub
L0:
        EH.LogError(Err, "frmMain:cboScalingDosingChem_SelectedIndexChanged")
    End Sub
	
	
	''' <summary>
	''' Enter becomes Tab so the Leave handler validates the recovery.
	''' </summary>
	Private Sub txtScalingRecovery_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtScalingRecovery.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then System.Windows.Forms.SendKeys.Send("{TAB}")
		
	End Sub

    Private Sub txtScalingRecovery_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtScalingRecovery.Leave
        UpdateScalingRecovery()
    End Sub

    ''' <summary>
    ''' The box holds a percentage and the case stores a fraction: typing "75" stores 0.75, reruns
    ''' Scaling and, for the first pass only, changes that pass's flow by recovery. Values above 100
    ''' or below 0 are rejected and the box is refilled from the stored fraction. Exactly 0 is
    ''' accepted, and non-numeric text is ignored.
    ''' </summary>
    Private Sub UpdateScalingRecovery()
        Dim s As String
        PrintLine(LogFile, "frmMain:UpdateScalingRecovery")
        On Error GoTo L0
        s = txtScalingRecovery.Text
        If IsNumeric(s) Then
            If CType(txtScalingRecovery.Text, Double) > 100 Then
                MsgBox("Recovery can not be greater than 100%.")
                ' The stored fraction is shown as a percent to one decimal: 0.753 is shown as
                ' 75.3.
                txtScalingRecovery.Text = getFormatedNum(System.Math.Round(oProject.Item(CStr(nCurrentCase)).ScalingRecovery * 100, 1))
                Exit Sub
            ElseIf CType(txtScalingRecovery.Text, Double) < (0) Then
                MsgBox("Recovery must be greater than 0.")
                txtScalingRecovery.Text = getFormatedNum(System.Math.Round(oProject.Item(CStr(nCurrentCase)).ScalingRecovery * 100, 1))
                Exit Sub
            Else

                oProject.Item(CStr(nCurrentCase)).ScalingRecovery = (CType(s, Double) / 100)
                PrintLine(LogFile, "Scaling recovery changed to " & s)
                Scaling(False, "UpdateScalingRecovery")
                If nCurrentPass = 1 Then
                    ChangePassFlow(1, oProject.Item(CStr(nCurrentCase)).ScalingRecovery, m_PassOpt.Recovery, "UpdateScalingRecovery")
                End If
            End If
        End If

        Exit Sub
L0:
        EH.LogError(Err, "frmMain:UpdateScalingRecovery")
    End Sub

	Private Sub txtScalingTemp_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtScalingTemp.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then System.Windows.Forms.SendKeys.Send("{TAB}")
	End Sub
	
	''' <summary>
	''' Leaving the scaling temperature box applies its value through UpdateScalingTemp.
	''' </summary>
	Private Sub txtScalingTemp_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtScalingTemp.Leave
        UpdateScalingTemp()
	End Sub
End Class
