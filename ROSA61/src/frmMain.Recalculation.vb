' Recalculates the current feed water and refreshes the main form after ion entries are edited or
' the flow or pressure unit changes. UpdateFeedTabControls drives the feed path: ReCalcSolution
' copies the ion grid into the water's impurity list, ReCalcSolutionOnpH re-splits carbonate and
' boron species for the pH, and the water is then balanced, mixed, displayed and checked for
' scaling. RecalcFlow and RecalcPressure convert every case to the new unit and refill the current
' pass and stage fields, found by matching "Pass n" and "Stage n" names against cState.
' UpdateWaterTypeList selects the stored water type in the combo box. All of them read shared
' state from oProject, cState and the ion grid table.
Option Strict Off
Option Explicit On
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports C1.Win.C1TrueDBGrid
Imports ROSA61.RosaCalcEngine

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Runs the recalculation chain for the current case and feed; nColIndex names the edited grid
	''' column (mg/l, ppm CaCO3 or meq/l) and goes to ReCalcSolution. The later steps run only when
	''' that grid read succeeds, but Scaling runs either way.
	''' </summary>
	Private Sub UpdateFeedTabControls(ByVal nColIndex As Integer, ByVal sfrom As String)
		On Error GoTo ErrHandler
		Dim blnFlag As Boolean

		Dim blnOK As Boolean
		Dim dblFeedTDS As Double
		Dim dblTDSSum As Double

		' Must come first so the impurity list holds the edited values before pH speciation and
		' balancing read them.
		blnOK = ReCalcSolution(oProject.getCase(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed), nColIndex)
		If blnOK Then
			blnOK = ReCalcSolutionOnpH(oProject.getCase(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed), blnFlag)
			' Balancing comes after the pH split so the balancing ions account for the final
			' carbonate and boron values; the mixture of all feeds is then rebuilt from this
			' water.
			Call oProject.getCase(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).CalBalancedConc(cWater.CalBase.IonicConc, mstrBalCatIon, mstrBalAnion)
			gblnDataChanged = True
			Call oProject.getCase(cState.nCurrentCase).CalWaterMixture("UpdateFeedTabControls")
			Call LoadCalIonConc2Grid(oProject.getCase(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed), "UpdateFeedTabControls")
			Call DisplayConcSum()
			dblFeedTDS = LoadTotalIons
			mblnEnableScaling = ChkScaling
			Call Ctls4EnterIons(oProject.getCase(cState.nCurrentCase).EnterIons, "UpdateFeedTabControls")
			' Load sum of component concentration in array
			dblTDSSum = FeedsTDSSum
			Call ShowFeedTDS("UpdateFeedTabControls", dblTDSSum)
			' The case's combined feed takes the TDS summed over all feeds, and its ionic strength
			' is set back to 0.
			oProject.getCase(cState.nCurrentCase).WaterFed.TDS.Value = dblTDSSum
			oProject.getCase(cState.nCurrentCase).WaterFed.IonStrength = 0
		End If
		Call Scaling(False, "frmMain:UpdateFeedTabControls")
		Exit Sub
		
ErrHandler: 
		Call EH.LogError(Err, "frmMain:UpdateFeedTabControls")
	End Sub
	''' <summary>
	''' Sums H3BO3 and H2BO3 into iTotalC, reads CO3 and HCO3, then chooses which carbonate species
	''' to derive from gas equilibrium. When both are below trace, blnNoCal is set and nothing is
	''' derived; otherwise a trace-level HCO3 or CO3 is recomputed, and if neither is at trace, pH
	''' 10.5 or above derives HCO3 and lower pH derives CO3. The boron total is then re-split by the
	''' neutral fraction: a total of 2 with fraction 0.9 gives 1.8 H3BO3 and 0.2 H2BO3. Returns True
	''' unless an error is raised.
	''' </summary>
	Private Function ReCalcSolutionOnpH(ByRef o As cWater, ByRef blnNoCal As Boolean) As Boolean
		On Error GoTo ErrHandler

		Dim dblCO3 As Double
		Dim dblHCO3 As Double
		Dim i As Short
		Dim iTotalC As Double
		Dim dblTemp As Double
		Dim iIons As Integer
		Dim sIonNames As String
		Dim oFeed As New cROSAFeed
		Dim sh As Short
		Dim sbo As Short
		Dim dblBfrac As Double

		sh = o.fdSoluteIndex("H3BO3")
		sbo = o.fdSoluteIndex("H2BO3")


		iTotalC = 0
		' Impurities are indexed from 1, matching the positions returned by fdSoluteIndex.
		For i = 1 To o.Impurities.Count
			If sh = i Then
				iTotalC = iTotalC + o.Impurities.Item(i).Concentration.Value
			ElseIf sbo = i Then
				iTotalC = iTotalC + o.Impurities.Item(i).Concentration.Value
			End If
			If UCase(Trim(o.Impurities.Item(i).Component.Short_Name)) = "CO3" Then
				dblCO3 = o.Impurities.Item(i).Concentration.Value
			ElseIf UCase(Trim(o.Impurities.Item(i).Component.Short_Name)) = "HCO3" Then
				dblHCO3 = o.Impurities.Item(i).Concentration.Value
			End If
		Next
		' The first test is strict and the second is not, so a value exactly at trace counts as
		' trace only in the second: CO3 equal to trace with HCO3 below it skips the first branch
		' and derives HCO3.
		If dblCO3 < gdblTraceCarbonate And dblHCO3 < gdblTraceBicarbonate Then
			blnNoCal = True
		Else
			If dblCO3 <= gdblTraceCarbonate Or dblHCO3 <= gdblTraceBicarbonate Then
				If dblHCO3 <= gdblTraceBicarbonate Then
					dblTemp = o.CalcGasEquilibrium(cWater.CalEquilibrium.calHCO3, iIons, sIonNames, gdblTraceCarbonate, gdblTraceBicarbonate)
				ElseIf dblCO3 <= gdblTraceCarbonate Then
					dblTemp = o.CalcGasEquilibrium(cWater.CalEquilibrium.calCO3, iIons, sIonNames, gdblTraceCarbonate, gdblTraceBicarbonate)
				End If
			ElseIf o.pH >= 10.5 Then
				dblTemp = o.CalcGasEquilibrium(cWater.CalEquilibrium.calHCO3, iIons, sIonNames, gdblTraceCarbonate, gdblTraceBicarbonate)
			Else
				dblTemp = o.CalcGasEquilibrium(cWater.CalEquilibrium.calCO3, iIons, sIonNames, gdblTraceCarbonate, gdblTraceBicarbonate)
			End If
			ReCalcSolutionOnpH = True
		End If
		dblBfrac = oFeed.BoronNeutralFraction(o.pH, mstrBalCatIon, mstrBalAnion, o)

		o.Impurities.Item(sh).Concentration.Value = dblBfrac * iTotalC
		o.Impurities.Item(sbo).Concentration.Value = (1 - dblBfrac) * iTotalC
		ReCalcSolutionOnpH = True
		Exit Function
ErrHandler:
		ReCalcSolutionOnpH = False
		Call EH.LogError(Err, "frmMain:ReCalcSolutionOnpH")
	End Function
	''' <summary>
	''' For every case, ReCalcProjOnConvUnit converts the stored flows from unit intFrom to the
	''' project flow unit; only the current case refreshes labels and text boxes.
	''' </summary>
	Private Sub RecalcFlow(ByVal intFrom As Short, ByVal sUnitName As String)
		On Error GoTo ErrHandler
		Dim i As Short
		Dim j As Short
		Dim s As String
		Dim d As Double
		Dim iPassID As Integer
		Dim iStgID As Integer
		
		For i = 1 To oProject.GetMaxCaseNum
			' The feed flow shown is a local conversion of the stored value and is done only when
			' the text box holds a number; the stored flows are converted by ReCalcProjOnConvUnit
			' below.
			If IsNumeric(txtFeedFlow.Text) Then
				d = oProject.getCase(i).WaterFed.Flow.Value
				d = goRosa.ConvertUnit(oProject.Flow_Unit_Idx, cROSAMain.QtyType.flowunit, d, intFrom, "frmMain:RecalcFlow")
				If i = cState.nCurrentCase Then
					Call FormatFeedFlow((d))
					lblFeedFlowUnit.Text = sUnitName
					lblSysFeedFlowData.Text = txtFeedFlow.Text
					lblSysFeedFlowData.Text = lblSysFeedFlowData.Text & " " & sUnitName
				End If
			End If
			Call goRosa.ReCalcProjOnConvUnit(oProject.getCase(i), intFrom, oProject.Flow_Unit_Idx, sUnitName, cROSAMain.QtyType.flowunit, False)
			If i = cState.nCurrentCase Then
				lblSysPermFlowData.Text = getFormatedNum(oProject.getCase(i).RO_System.permeate_stream.Flow.Value)
				lblSysPermFlowData.Text = lblSysPermFlowData.Text & " " & sUnitName
				txtConfigPermFlow.Text = getFormatedNum(oProject.getCase(i).RO_System.permeate_stream.Flow.Value)
				lblCfgPermFlowUnit.Text = sUnitName
				lblCfgFeedFlowUnit.Text = sUnitName
				lblBlendPermFlowUnit.Text = sUnitName
				lblPass1ConcFlowUnit.Text = sUnitName
				lblPass2ConcFlowUnit.Text = sUnitName
				txtBlendPermFlow.Text = getFormatedNum(oProject.getCase(i).RO_System.BlendPermeateFlow.Value)
				
				' Pass lookup compares names without regard to case; if no name matches, iPassID
				' stays 0 and all pass and stage fields are left unchanged.
				s = "Pass " & cState.nCurrentPass
				For j = 1 To oProject.getCase(i).RO_System.Passes.Count
					If UCase(Trim(oProject.getCase(i).RO_System.Passes.Item(j).Pass_Name)) = UCase(s) Then
						iPassID = j
						Exit For
					End If
				Next j
				If iPassID > 0 And iPassID <= oProject.getCase(i).RO_System.Passes.Count Then
					Call CalcPassFlux(oProject.getCase(i).RO_System.Passes.Item(iPassID), True, "frmMain.Recalcflow")
					s = "Stage " & cState.nCurrentStage
					For j = 1 To oProject.getCase(i).RO_System.Passes.Item(iPassID).Stages.Count
						If Trim(UCase(oProject.getCase(i).RO_System.Passes.Item(iPassID).Stages.Item(j).Stage_Name)) = UCase(s) Then
							' iStgID takes the stage's ID property rather than the loop index and
							' is then used as an index into Stages, so the bounds check below
							' skips IDs outside 1..Count.
							iStgID = oProject.getCase(i).RO_System.Passes.Item(iPassID).Stages.Item(j).ID
							Exit For
						End If
					Next j
					' Shown value is the pass permeate flow.
					d = oProject.getCase(i).RO_System.Passes.Item(iPassID).permeate_stream.Flow.Value
					txtConfigPermFlow.Text = getFormatedNum((d))
					d = oProject.getCase(i).RO_System.Passes.Item(iPassID).feed_stream.Flow.Value
					txtConfigFeedFlow.Text = getFormatedNum((d))
					d = oProject.getCase(i).RO_System.Passes.Item(iPassID).SideStream
					' A zero flow shows as sNone; when the stage is found, its recirculation flow
					' replaces the side-stream value in the same box.
					txtPass2ConcFlow.Text = IIf(d <> 0, getFormatedNum(d), sNone)
					If iStgID > 0 And iStgID <= oProject.getCase(i).RO_System.Passes.Item(iPassID).Stages.Count Then
						d = oProject.getCase(i).RO_System.Passes.Item(iPassID).Stages.Item(iStgID).RecircleStream.Flow.Value
						txtPass2ConcFlow.Text = IIf(d <> 0, getFormatedNum(d), sNone)
					End If
				End If
			End If
		Next i
		Exit Sub
		
ErrHandler: 
		Call EH.LogError(Err, "frmMain: frmMain:ReCalcFlow")
	End Sub
	''' <summary>
	''' Converts every case's pressures to the project pressure unit, then shows the booster pump
	''' and back pressure of the current pass and stage, each with sNone standing for zero.
	''' </summary>
	Private Sub RecalcPressure(ByVal intFrom As Short, ByVal sUnitName As String)
		On Error GoTo ErrHandler
		Dim i As Short
		Dim j As Short
		Dim d As Double
		Dim s As String
		Dim iPassID As Integer
		Dim iStgID As Integer
		
		lblConfigFeedPressUnit.Text = oProject.sPressUnit
		lblBackPressUnit.Text = oProject.sPressUnit
		For i = 1 To oProject.GetMaxCaseNum
			Call goRosa.ReCalcProjOnConvUnit(oProject.getCase(i), intFrom, oProject.Press_Unit_Idx, sUnitName, cROSAMain.QtyType.PressureUnit, False)
			If i = cState.nCurrentCase Then
				s = "Pass " & cState.nCurrentPass
				For j = 1 To oProject.getCase(i).RO_System.Passes.Count
					If UCase(Trim(oProject.getCase(i).RO_System.Passes.Item(j).Pass_Name)) = UCase(s) Then
						iPassID = j
						Exit For
					End If
				Next j
				If iPassID > 0 And iPassID <= oProject.getCase(i).RO_System.Passes.Count Then
					s = "Stage " & cState.nCurrentStage
					For j = 1 To oProject.getCase(i).RO_System.Passes.Item(iPassID).Stages.Count
						If Trim(UCase(oProject.getCase(i).RO_System.Passes.Item(iPassID).Stages.Item(j).Stage_Name)) = UCase(s) Then
							iStgID = oProject.getCase(i).RO_System.Passes.Item(iPassID).Stages.Item(j).ID
							Exit For
						End If
					Next j
					If iStgID > 0 And iStgID <= oProject.getCase(i).RO_System.Passes.Item(iPassID).Stages.Count Then
						d = oProject.getCase(i).RO_System.Passes.Item(iPassID).Stages.Item(iStgID).BoosterPump.Pressure.Value
						txtFeedPress.Text = IIf(d <> 0, getFormatedNum(d), sNone)
						d = oProject.getCase(i).RO_System.Passes.Item(iPassID).Stages.Item(iStgID).BackPressure.Value
						txtBackPress.Text = IIf(d <> 0, getFormatedNum(d), sNone)
					End If
				End If
			End If
		Next i
		Exit Sub
		
ErrHandler: 
		Call EH.LogError(Err, "frmMain:ReCalcPressure")
	End Sub
	''' <summary>
	''' Walks each ion grid row, finds the impurity whose component ID matches, and stores the value
	''' from the column given by intTyp. mg/l is stored as entered, ppm CaCO3 is divided by
	''' 50·|charge|/MW, and meq/l is multiplied by MW/|charge|. Example for charge 2 and MW 40.08:
	''' 100 ppm CaCO3 gives 100 / 2.495 = 40.08 mg/l, and 2 meq/l gives 2 × 20.04 = 40.08 mg/l.
	''' Returns False only if an error is raised.
	''' </summary>
	Private Function ReCalcSolution(ByRef o As cWater, ByRef intTyp As Short) As Boolean
		On Error GoTo ErrHandler
		Dim i As Short
		Dim IonConc As Double
		Dim cnstCACO3 As Single
		Dim cnsteqconc As Double
		Dim k As Short
		Dim sBorate As Short
		Dim dblCO3 As Double
		Dim dblHCO3 As Double
		Dim bCarbon As Boolean
		Dim blnChanged As Boolean
		Dim sIonName As Short
		Dim SCO3 As Short
		Dim SHCO3 As Short
		Dim iSolId As Short
		Dim dblBfrac As Double
		Dim dblTemp As Double
		Dim dblEquivWeight As Double
		Dim oFeed As New cROSAFeed
		Dim sBO2 As Short
		
		Dim iIons As Integer
		Dim sIonNames As String
		
		
		sBorate = o.fdSoluteIndex("H3BO3")
		SCO3 = o.fdSoluteIndex("CO3")
		SHCO3 = o.fdSoluteIndex("HCO3")
		' Grid rows are indexed from 0, while impurities are indexed from 1.
		For iSolId = 0 To IonT.IonTable.Rows.Count - 1
			sIonName = IonT.IonTable.Rows(iSolId)("COL_MAT_ID")
			blnChanged = False
			' A blank or non-numeric cell is read as 0.
			If IsNumeric(IonT.IonTable.Rows(iSolId)("COL_MAT_CONC")) Then
				IonConc = IonT.IonTable.Rows(iSolId)("COL_MAT_CONC")
			Else
				IonConc = 0
			End If
			For i = 1 To o.Impurities.Count
				dblTemp = o.Impurities.Item(i).Concentration.Value
				If o.Impurities.Item(i).Component.ID = sIonName Then
					Select Case intTyp
						Case COL_MAT_CONC
							Select Case i
								' A boron entry sets both H3BO3 and H2BO3 from the neutral
								' fraction at the current pH, each scaled by the same fixed
								' factor; it counts as a change only when the entry is positive.
								Case sBorate
									sBO2 = o.fdSoluteIndex("H2BO3")
									dblBfrac = oFeed.BoronNeutralFraction(o.pH, mstrBalCatIon, mstrBalAnion, o)
									o.Impurities.Item(i).Concentration.Value = dblBfrac * IonConc * 5.719703977798335
									o.Impurities.Item(sBO2).Concentration.Value = (1 - dblBfrac) * IonConc * 5.719703977798335
									If IonConc > 0 Then
										blnChanged = True
									End If
								Case SCO3
								Case SHCO3
									' An HCO3 entry is stored as given, and BalanceCarbonates then
									' adjusts the carbonate species.
									o.Impurities.Item(i).Concentration.Value = IonConc
									o.BalanceCarbonates("frmMain:ReCalcSolution")
									blnChanged = True
								Case Else
									' Values that agree to two decimals leave the impurity loop:
									' 12.341 against a stored 12.344 both round to 12.34, so
									' nothing is written and the carbonate step below is skipped
									' for that row.
									If Math.Round(IonConc, 2) = Math.Round(dblTemp, 2) Then Exit For
									' While bCarbon is set by an earlier CO3 row, other ions are
									' flagged as changed but their concentrations are not written.
									If Not bCarbon Then
										o.Impurities.Item(i).Concentration.Value = IonConc
									End If
									blnChanged = True
							End Select
						Case COL_MAT_PPM_CACO3
							' Ions with a zero CaCO3 factor are skipped, and a cell whose text
							' equals mstrppMCaCO3(i) counts as unchanged.
							If o.Impurities.Item(i).CACO3_Factor = 0 Then
							ElseIf IsNumeric(IonT.IonTable.Rows(iSolId)("COL_MAT_PPM_CACO3")) Then
								cnstCACO3 = IonT.IonTable.Rows(iSolId)("COL_MAT_PPM_CACO3")
								If Trim(IonT.IonTable.Rows(iSolId)("COL_MAT_PPM_CACO3")) = Trim(mstrppMCaCO3(i)) Then Exit For
								cnsteqconc = (50 * Math.Abs(o.Impurities.Item(i).Component.Charge)) / o.Impurities.Item(i).Component.WM.Value
								IonConc = cnstCACO3 / cnsteqconc
								o.Impurities.Item(i).Concentration.Value = IonConc
								blnChanged = True
							End If
						Case COL_MAT_CONC_MEGL
							' Neutral species have no equivalent weight, so meq/l entries for them
							' are ignored.
							If o.Impurities.Item(i).Component.Charge = 0 Then
							Else
								dblEquivWeight = o.Impurities.Item(i).Component.WM.Value / Math.Abs(o.Impurities.Item(i).Component.Charge)
								If Trim(mstrEqConc(i)) = Trim(IonT.IonTable.Rows(iSolId)("COL_MAT_CONC_MEGL")) Then Exit For
								If IsNumeric(IonT.IonTable.Rows(iSolId)("COL_MAT_CONC_MEGL")) Then
									cnstCACO3 = IonT.IonTable.Rows(iSolId)("COL_MAT_CONC_MEGL")
									IonConc = cnstCACO3 * dblEquivWeight
									o.Impurities.Item(i).Concentration.Value = IonConc
									blnChanged = True
								End If
							End If
					End Select
					If UCase(Trim(o.Impurities.Item(i).Component.Short_Name)) = "CO3" Or UCase(Trim(o.Impurities.Item(i).Component.Short_Name)) = "HCO3" Or UCase(Trim(o.Impurities.Item(i).Component.Short_Name)) = "CA" Then
						' A zero CO3, HCO3 or Ca concentration is replaced by 0.00001 so these
						' species stay nonzero for the balance and equilibrium calls that follow.
						If o.Impurities.Item(i).Concentration.Value = 0 Then o.Impurities.Item(i).Concentration.Value = 0.00001
					End If
					If (UCase(Trim(o.Impurities.Item(i).Component.Short_Name)) = "CO3" Or UCase(Trim(o.Impurities.Item(i).Component.Short_Name)) = "HCO3") And blnChanged Then
						dblCO3 = gdblTraceCarbonate
						dblHCO3 = gdblTraceBicarbonate
						For k = 1 To o.Impurities.Count
							If UCase(Trim(o.Impurities.Item(k).Component.Short_Name)) = "CO3" Then
								dblCO3 = o.Impurities.Item(k).Concentration.Value
							ElseIf UCase(Trim(o.Impurities.Item(k).Component.Short_Name)) = "HCO3" Then
								dblHCO3 = o.Impurities.Item(k).Concentration.Value
							End If
							If dblCO3 > gdblTraceCarbonate And dblHCO3 > gdblTraceBicarbonate Then Exit For
						Next
						' A changed CO3 balances the water, derives HCO3 and equilibrium CO2, and
						' sets bCarbon so that the next HCO3 row does not derive CO3 again; that
						' HCO3 row then clears the flag.
						If UCase(Trim(o.Impurities.Item(i).Component.Short_Name)) = "CO3" Then
							bCarbon = True
							o.CalBalancedConc(cWater.CalBase.IonicConc, "", "")
							dblTemp = o.CalcGasEquilibrium(cWater.CalEquilibrium.calHCO3, iIons, sIonNames, gdblTraceCarbonate, gdblTraceBicarbonate)
							o.Equi_CO2 = o.CalcGasEquilibrium(cWater.CalEquilibrium.calCOO, iIons, sIonNames, gdblTraceCarbonate, gdblTraceBicarbonate)
						ElseIf UCase(Trim(o.Impurities.Item(i).Component.Short_Name)) = "HCO3" Then
							If Not bCarbon Then
								o.CalBalancedConc(cWater.CalBase.IonicConc, "", "")
								dblTemp = o.CalcGasEquilibrium(cWater.CalEquilibrium.calCO3, iIons, sIonNames, gdblTraceCarbonate, gdblTraceBicarbonate)
							Else
								bCarbon = False
							End If
							o.Equi_CO2 = o.CalcGasEquilibrium(cWater.CalEquilibrium.calCOO, iIons, sIonNames, gdblTraceCarbonate, gdblTraceBicarbonate)
						End If
					End If
				End If
			Next
		Next
		ReCalcSolution = True
		Exit Function
		
ErrHandler: 
		ReCalcSolution = False
		Call EH.LogError(Err, "frmMain:ReCalcSolution")
	End Function
	''' <summary>
	''' Reads the case's water type ID and replaces any value outside 1..10 with 1. Under the zh-CN
	''' culture the display text comes from the resource key "wid=n"; otherwise it comes from the
	''' Description column of the matching WatersTable row. The combo box is then set to the item
	''' whose text matches exactly.
	''' </summary>
	Private Sub UpdateWaterTypeList()
		Dim sID As Short
		sID = oProject.getCase(cState.nCurrentCase).WaterFed.WaterType_ID
		On Error GoTo ErrHandler
		If sID < 1 Or sID > 10 Then sID = 1
		Dim raindx() As DataRow
		Dim sWaterTypeDisplay As String
		Dim sWaterTypeName As String
		If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
			sWaterTypeName = "wid=" & sID
			sWaterTypeDisplay = rm.GetString(sWaterTypeName)
		Else
			raindx = WatersT.WatersTable.Select("Index=" & sID)
			sWaterTypeDisplay = raindx(0).Item("Description")
		End If

		cboWater.SelectedIndex = cboWater.FindStringExact(sWaterTypeDisplay)
		
		Exit Sub
ErrHandler: 
		Call EH.LogError(Err, "frmMain:UpdateWaterTypeList")
	End Sub
End Class
