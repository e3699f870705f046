' Fills element and membrane objects with design data read from the XML configuration document
' held in goConfigDB, and seeds a water object's list of saturation entries. AssignElementDataXML
' is the entry point, and its order matters: the product name is translated first, then the
' membrane type code and element type are looked up from it, and those two keys drive the membrane
' A-value, B-value and element geometry queries. Each reader uses only the first matching node,
' parses text with Val and skips empty fields, so a field missing from the data keeps whatever the
' object already held. After reading, values are converted into one fixed unit index, 1 for A and
' B values and 2 for area and lengths, and the matching unit label is copied from the global unit
' lists.
Imports System.Math
Imports System.Windows.Forms
Imports System.Xml
Imports ROSA.RosaCalcEngine.clsRosaEngine
Imports ROSA.RosaCalcEngine.clsIonExchange
Imports ROSA.RosaCalcEngine.clsProjection
Imports ROSA.RosaCalcEngine.clsReportWriter
Imports ROSA.RosaCalcEngine.clsBoronPhosphorus


Partial Module RosaMain

	''' <summary>
	''' Parses sDate into d1 with CDate. When parsing fails, d1 keeps the value the caller passed
	''' in.
	''' </summary>
	Public Sub InspectDateFormat(ByRef d1 As Date, ByVal sDate As String)
		Try
			d1 = CDate(sDate)
		Catch x As Exception
			sDate = Now()
		End Try
	End Sub



	''' <summary>
	''' Adds six saturation entries with IDs 1 to 6 to the water's SaturatedChems collection. Each
	''' one is keyed by its ID as a string. When oW is Nothing, nothing is added.
	''' </summary>
	Public Sub AssignSaturationData(ByRef oW As cWater)
		On Error GoTo EH

		Dim oSol As cSolute

		If Not oW Is Nothing Then
			With oW
				oSol = New cSolute
				oSol.Component.C_Name = "CaSO4 (% Saturation)"
				oSol.Component.Short_Name = "CaSO4"
				oSol.ID = 1
				' A non-numeric or empty global feed value leaves the concentration at whatever a
				' new cSolute starts with.
				If IsNumeric(gvarIPCaSO4FeedSat) Then
					oSol.Concentration.Value = gvarIPCaSO4FeedSat
				End If
				' The key is the ID text, so "1" here. The last argument is the label of the
				' calling routine.
				.SaturatedChems.Add(oSol, CStr(oSol.ID), "modRosaMain:AssignSaturationData")

				oSol = New cSolute
				oSol.Component.C_Name = "BaSO4 (% Saturation)"
				oSol.Component.Short_Name = "BaSO4"
				oSol.ID = 2
				If IsNumeric(gvarIPBaSO4FeedSat) Then
					oSol.Concentration.Value = gvarIPBaSO4FeedSat
				End If
				.SaturatedChems.Add(oSol, CStr(oSol.ID), "modRosaMain:AssignSaturationData")

				oSol = New cSolute
				oSol.Component.C_Name = "SrSO4 (% Saturation)"
				oSol.Component.Short_Name = "SrSO4"
				oSol.ID = 3
				If IsNumeric(gvarIPSrSO4FeedSat) Then
					oSol.Concentration.Value = gvarIPSrSO4FeedSat
				End If
				.SaturatedChems.Add(oSol, CStr(oSol.ID), "modRosaMain:AssignSaturationData")

				oSol = New cSolute
				oSol.Component.C_Name = "CaF2 (% Saturation)"
				oSol.Component.Short_Name = "CaF2"
				oSol.ID = 4
				If IsNumeric(gvarIPCaF2FeedSat) Then
					oSol.Concentration.Value = gvarIPCaF2FeedSat
				End If
				.SaturatedChems.Add(oSol, CStr(oSol.ID), "modRosaMain:AssignSaturationData")

				oSol = New cSolute
				oSol.Component.C_Name = "SiO2 (% Saturation)"
				oSol.Component.Short_Name = "SiO2"
				oSol.ID = 5
				If IsNumeric(gvarIPSiO2FeedSat) Then
					oSol.Concentration.Value = gvarIPSiO2FeedSat
				End If
				.SaturatedChems.Add(oSol, CStr(oSol.ID), "modRosaMain:AssignSaturationData")

				' Mg(OH)2 is added without reading any global value, so its concentration is never
				' set here.
				oSol = New cSolute
				oSol.Component.C_Name = "Mg(OH)2 (% Saturation)"
				oSol.Component.Short_Name = "Mg(OH)2"
				oSol.ID = 6
				.SaturatedChems.Add(oSol, CStr(oSol.ID), "modRosaMain:AssignSaturationData")
			End With
		End If

		Exit Sub
EH:
		EH.LogError(Err, "modRosaMain:AssignSaturationData")
	End Sub

	''' <summary>
	''' Copies geometry, hydraulic and fitting data for the element's Ele_Type, which
	''' priAssignEleDescriptionXML must already have set. Only the first matching row is used. Apart
	''' from PWTID, every child node is read without a Nothing check. If one is missing, the
	''' resulting error jumps to EH, and the later fields and the unit conversion below are left
	''' undone.
	''' </summary>
	Private Sub priAssignElementDataXML(ByRef oEle As cElement)
		On Error GoTo EH

		Dim i As Short
		Dim xnlEleProp As XmlNodeList = goConfigDB.SelectNodes("/dataroot/XREF_ELEMENT_DATA[Ele_Type='" & Trim(oEle.Ele_Type) & "']")

		' When no row matches, the conversion below still runs on whatever values the element
		' already holds.
		If xnlEleProp.Count <> 0 Then
			If xnlEleProp.Item(0).SelectSingleNode("brineThickness").InnerText <> "" Then
				oEle.brineThickness.Value = Val(xnlEleProp.Item(0).SelectSingleNode("brineThickness").InnerText)
			End If

			If xnlEleProp.Item(0).SelectSingleNode("PressDropCo").InnerText <> "" Then
				oEle.PressDropCoefficient = Val(xnlEleProp.Item(0).SelectSingleNode("PressDropCo").InnerText)
			End If

			If xnlEleProp.Item(0).SelectSingleNode("PressDropExponent").InnerText <> "" Then
				oEle.PressDropExponent = Val(xnlEleProp.Item(0).SelectSingleNode("PressDropExponent").InnerText)
			End If

			If xnlEleProp.Item(0).SelectSingleNode("PolarizationCo").InnerText <> "" Then
				oEle.PolarizationCoefficient = Val(xnlEleProp.Item(0).SelectSingleNode("PolarizationCo").InnerText)
			End If

			If xnlEleProp.Item(0).SelectSingleNode("PolarizationExpo").InnerText <> "" Then
				oEle.PolarizationExponent = Val(xnlEleProp.Item(0).SelectSingleNode("PolarizationExpo").InnerText)
			End If

			If xnlEleProp.Item(0).SelectSingleNode("ByPassFlowFactor").InnerText <> "" Then
				oEle.ByPassFlowFactor = Val(xnlEleProp.Item(0).SelectSingleNode("ByPassFlowFactor").InnerText)
			End If

			If xnlEleProp.Item(0).SelectSingleNode("Effective_SArea").InnerText <> "" Then
				oEle.Effective_Surface_Area.Value = Val(xnlEleProp.Item(0).SelectSingleNode("Effective_SArea").InnerText)
			End If

			If xnlEleProp.Item(0).SelectSingleNode("Leaf_Len").InnerText <> "" Then
				oEle.Leaf_Length.Value = Val(xnlEleProp.Item(0).SelectSingleNode("Leaf_Len").InnerText)
			End If

			If xnlEleProp.Item(0).SelectSingleNode("PathLen").InnerText <> "" Then
				oEle.pathLength.Value = Val(xnlEleProp.Item(0).SelectSingleNode("PathLen").InnerText)
			End If

			' This index names the unit the area value was stored in. ConvertUnit uses it as the
			' source unit further down.
			If xnlEleProp.Item(0).SelectSingleNode("SArea_Unit").InnerText <> "" Then
				oEle.Effective_Surface_Area.Unit_Index = Val(xnlEleProp.Item(0).SelectSingleNode("SArea_Unit").InnerText)
			End If

			If xnlEleProp.Item(0).SelectSingleNode("Fouling_Factor").InnerText <> "" Then
				oEle.Membrane.fouling_factor = Val(xnlEleProp.Item(0).SelectSingleNode("Fouling_Factor").InnerText)
			End If

			' PWTID is the only field whose node may be absent without raising an error.
			If (Not xnlEleProp.Item(0).SelectSingleNode("PWTID") Is Nothing) AndAlso xnlEleProp.Item(0).SelectSingleNode("PWTID").InnerText <> "" Then
				oEle.PWTID = Val(xnlEleProp.Item(0).SelectSingleNode("PWTID").InnerText)
			End If

			If xnlEleProp.Item(0).SelectSingleNode("PWTLength").InnerText <> "" Then
				oEle.PWTLength = Val(xnlEleProp.Item(0).SelectSingleNode("PWTLength").InnerText)
			End If

			If xnlEleProp.Item(0).SelectSingleNode("InterConnID").InnerText <> "" Then
				oEle.InterConnID = Val(xnlEleProp.Item(0).SelectSingleNode("InterConnID").InnerText)
			End If

			If xnlEleProp.Item(0).SelectSingleNode("InterConnLength").InnerText <> "" Then
				oEle.InterConnLength = Val(xnlEleProp.Item(0).SelectSingleNode("InterConnLength").InnerText)
			End If

			If xnlEleProp.Item(0).SelectSingleNode("AdapterID").InnerText <> "" Then
				oEle.AdapterID = Val(xnlEleProp.Item(0).SelectSingleNode("AdapterID").InnerText)
			End If

			If xnlEleProp.Item(0).SelectSingleNode("AdapterLength").InnerText <> "" Then
				oEle.AdapterLength = Val(xnlEleProp.Item(0).SelectSingleNode("AdapterLength").InnerText)
			End If

			If xnlEleProp.Item(0).SelectSingleNode("PermOutletID").InnerText <> "" Then
				oEle.PermOutletID = Val(xnlEleProp.Item(0).SelectSingleNode("PermOutletID").InnerText)
			End If

			' This is the only field reset when its text is empty; the others keep their prior
			' value.
			If xnlEleProp.Item(0).SelectSingleNode("AvgLengthFactor").InnerText <> "" Then
				oEle.AvgLengthFactor = Val(xnlEleProp.Item(0).SelectSingleNode("AvgLengthFactor").InnerText)
			Else
				oEle.AvgLengthFactor = 0.0
			End If

			' One length unit serves both leaf length and path length. Brine thickness has its own
			' Thickness_Unit.
			If xnlEleProp.Item(0).SelectSingleNode("Len_Unit").InnerText <> "" Then
				oEle.Leaf_Length.Unit_Index = Val(xnlEleProp.Item(0).SelectSingleNode("Len_Unit").InnerText)
				oEle.pathLength.Unit_Index = Val(xnlEleProp.Item(0).SelectSingleNode("Len_Unit").InnerText)
			End If

			If xnlEleProp.Item(0).SelectSingleNode("Thickness_Unit").InnerText <> "" Then
				oEle.brineThickness.Unit_Index = Val(xnlEleProp.Item(0).SelectSingleNode("Thickness_Unit").InnerText)
			End If
		End If

		' Converts the area from its stored unit index into unit index 2. The loop then copies the
		' label of the goAreaUnit entry whose index is 2. If no entry has index 2, the value is
		' converted but Unit and Unit_Index keep their old settings.
		oEle.Effective_Surface_Area.Value = goRosa.ConvertUnit(2, cROSAMain.QtyType.AreaUnit, oEle.Effective_Surface_Area.Value, oEle.Effective_Surface_Area.Unit_Index, "modRosaMain:priAssignElementDataXML")
		For i = 1 To goAreaUnit.Count
			If goAreaUnit(i).Unit_Index = 2 Then
				oEle.Effective_Surface_Area.Unit = goAreaUnit(i).Unit
				oEle.Effective_Surface_Area.Unit_Index = goAreaUnit(i).Unit_Index
				Exit For
			End If
		Next i

		' All three lengths are converted into index 2, so one pass over goLenUnit can set a
		' shared label on each of them.
		oEle.pathLength.Value = goRosa.ConvertUnit(2, cROSAMain.QtyType.LengthUnit, oEle.pathLength.Value, oEle.pathLength.Unit_Index, "modRosaMain:priAssignElementDataXML")
		oEle.Leaf_Length.Value = goRosa.ConvertUnit(2, cROSAMain.QtyType.LengthUnit, oEle.Leaf_Length.Value, oEle.Leaf_Length.Unit_Index, "modRosaMain:priAssignElementDataXML")
		oEle.brineThickness.Value = goRosa.ConvertUnit(2, cROSAMain.QtyType.LengthUnit, oEle.brineThickness.Value, oEle.brineThickness.Unit_Index, "modRosaMain:priAssignElementDataXML")
		For i = 1 To goLenUnit.Count
			If goLenUnit(i).Unit_Index = 2 Then
				oEle.pathLength.Unit = goLenUnit(i).Unit
				oEle.pathLength.Unit_Index = goLenUnit(i).Unit_Index
				oEle.Leaf_Length.Unit = goLenUnit(i).Unit
				oEle.Leaf_Length.Unit_Index = goLenUnit(i).Unit_Index
				oEle.brineThickness.Unit = goLenUnit(i).Unit
				oEle.brineThickness.Unit_Index = goLenUnit(i).Unit_Index
				Exit For
			End If
		Next i

		' Hydraulic diameter is derived only after conversion, so it shares the brine thickness
		' unit. For example, a thickness of 0.8 gives 0.4. Only the Unit label is copied here, not
		' Unit_Index.
		oEle.Hydraulic_Diameter.Unit = oEle.brineThickness.Unit
		oEle.Hydraulic_Diameter.Value = oEle.brineThickness.Value / 2

		Exit Sub
EH:
		EH.LogError(Err, "modRosaMain:priAssignElementDataXML")
	End Sub

	''' <summary>
	''' Maps a product name to a replacement name taken from the first matching PROD_NAME_OUT. When
	''' there is no match, the input comes back unchanged. The argument itself is not modified.
	''' </summary>
	Private Function priTranslateEleProdXML(ByRef strProductName As String) As String
		Dim xnlProdTranslate As XmlNodeList = goConfigDB.SelectNodes("/dataroot/XREF_PRODUCT_TRANSLATION[PROD_NAME_IN='" & strProductName & "']/PROD_NAME_OUT")

		If xnlProdTranslate.Count <> 0 Then
			priTranslateEleProdXML = xnlProdTranslate.Item(0).InnerText
		Else
			priTranslateEleProdXML = strProductName
		End If
	End Function


	''' <summary>
	''' Sets Ele_Type from the trimmed product name. When no row matches, Ele_Type is left as it
	''' was.
	''' </summary>
	Private Sub priAssignEleDescriptionXML(ByRef oEle As cElement)
		Dim xnlEleType As XmlNodeList = goConfigDB.SelectNodes("/dataroot/XREF_ELEMENT_TYPE[ProductName='" & Trim(oEle.ProdName) & "']/Element_Type")

		If xnlEleType.Count <> 0 Then
			oEle.Ele_Type = xnlEleType.Item(0).InnerText
		End If

	End Sub

	''' <summary>
	''' Each step keys on a value set by the step before it. The translated ProdName feeds the type
	''' code and the element type, MTypeCode selects the membrane rows, and Ele_Type selects the
	''' element row. An error at any step skips the rest.
	''' </summary>
	Public Sub AssignElementDataXML(ByRef oEle As cElement)
		On Error GoTo EH
		oEle.ProdName = priTranslateEleProdXML(oEle.ProdName)
		oEle.Membrane.MTypeCode = priAssignMemTypeCodeXML(oEle.ProdName)

		priAssignEleDescriptionXML(oEle)
		priAssignMemValsXML(oEle.Membrane, oEle.Membrane.MTypeCode)
		priAssignMemBvalsXML(oEle.Membrane, oEle.Membrane.MTypeCode)
		priAssignElementDataXML(oEle)

		Exit Sub
EH:
		EH.LogError(Err, "modRosaMain:AssignElementDataXML")
	End Sub

	''' <summary>
	''' Returns the membrane type code for a product name from the first matching row. When no row
	''' matches, three specific names fall back to fixed codes. Any other unmatched name is never
	''' assigned, so the function returns Nothing.
	''' </summary>
	Private Function priAssignMemTypeCodeXML(ByVal strProductName As String) As String
		Dim xnlProdTypeCode As XmlNodeList = goConfigDB.SelectNodes("/dataroot/XREF_PRODUCT_MEMBRANE[ProductName='" & strProductName & "']/Membrane")

		If xnlProdTypeCode.Count <> 0 Then
			priAssignMemTypeCodeXML = xnlProdTypeCode.Item(0).InnerText
		Else
			If strProductName = "*SW30HRLE-400i" Then
				priAssignMemTypeCodeXML = "*SWLE 400"
			End If
			If strProductName = "*SW30XLE-400i" Then
				priAssignMemTypeCodeXML = "*XUS219219-1"
			End If
			If strProductName = "*SW3012000" Then
				priAssignMemTypeCodeXML = "*XUS219219-2"
			End If
		End If
	End Function


	''' <summary>
	''' Replaces the membrane's Na, Mg and Ca B-value collections with the rows for the trimmed type
	''' code. If there are no rows, the existing collections are kept as they are. Each row's Ion_1
	''' picks the collection and its Ion_2 names the component. Rows whose Ion_1 is none of the
	''' three are built and then dropped.
	''' </summary>
	Public Sub priAssignMemBvalsXML(ByRef oMem As cMembrane, ByVal strTypDesc As String)
		On Error GoTo EH

		Dim Na, Ca, Mg As Short
		Dim oBVal As cBValue
		Dim strName, strTempDescName, strTempKey, strCompare As String
		Dim intBSet As Short

		Dim xnlBValues As XmlNodeList = goConfigDB.SelectNodes("/dataroot/qry_BVAL[Membrane='" & Trim(strTypDesc) & "']")
		Dim xdNode As XmlNode

		If xnlBValues.Count <> 0 Then
			' Removal runs from the last position down, so the positions still to be removed stay
			' valid as items go.
			For Na = oMem.B_value_Na_stream.Count To 1 Step -1
				oMem.B_value_Na_stream.Remove(Na)
			Next
			For Na = oMem.B_value_Mg_stream.Count To 1 Step -1
				oMem.B_value_Mg_stream.Remove(Na)
			Next
			For Na = oMem.B_value_Ca_stream.Count To 1 Step -1
				oMem.B_value_Ca_stream.Remove(Na)
			Next

			' Each collection has its own counter, so keys restart at 1 in every collection and
			' follow document order. For example, rows Na, Mg, Na give Na keys "1" and "2" and Mg
			' key "1".
			intBSet = 1
			Mg = 1
			Ca = 1

			For Each xdNode In xnlBValues
				strTempDescName = Trim(xdNode.SelectSingleNode("Ion_1").InnerText)

				oBVal = New cBValue
				With oBVal
					.Component.C_Name = Trim(xdNode.SelectSingleNode("Ion_2").InnerText)
					.Component.Short_Name = Trim(xdNode.SelectSingleNode("Ion_2").InnerText)

					' An empty B_Val or Unit_Idx leaves that part of the new cBValue at its
					' initial value.
					If xdNode.SelectSingleNode("B_Val").InnerText <> "" Then .Qty.Value = Val(xdNode.SelectSingleNode("B_Val").InnerText)
					.Qty.Unit = Trim(xdNode.SelectSingleNode("Unit").InnerText)
					If xdNode.SelectSingleNode("Unit_Idx").InnerText <> "" Then .Qty.Unit_Index = Val(xdNode.SelectSingleNode("Unit_Idx").InnerText)

					' Convert B Values to the unit represented by .Unit_Index = 1.
					If .Qty.Unit_Index <> 1 Then
						.Qty.Value = goRosa.ConvertUnit(1, cROSAMain.QtyType.BValueUnit, .Qty.Value, .Qty.Unit_Index, "modRosaMain:priAssignMemBvalsXML")

						' After conversion, the label and index are taken from the goBVUnit entry
						' with index 1. If none exists, the converted value keeps the unit label
						' read from the row.
						For Na = 1 To goBVUnit.Count
							If goBVUnit(Na).Unit_Index = 1 Then
								.Qty.Unit = goBVUnit(Na).Unit
								.Qty.Unit_Index = goBVUnit(Na).Unit_Index
								Exit For
							End If
						Next
					End If
				End With

				' Ion_1 is trimmed and upper-cased, so "na", " Na" and "NA" all go to the Na
				' collection.
				strCompare = UCase(strTempDescName)
				If strCompare = "NA" Then
					strTempKey = CStr(intBSet)
					oMem.B_value_Na_stream.Add(oBVal, strTempKey)
					intBSet = intBSet + 1
				ElseIf strCompare = "MG" Then
					strTempKey = CStr(Mg)
					oMem.B_value_Mg_stream.Add(oBVal, strTempKey)
					Mg = Mg + 1
				ElseIf strCompare = "CA" Then
					strTempKey = CStr(Ca)
					oMem.B_value_Ca_stream.Add(oBVal, strTempKey)
					Ca = Ca + 1
				End If
			Next xdNode
		End If

		Exit Sub
EH:
		EH.LogError(Err, "modRosaMain:priAssignMemBvalsXML")
	End Sub

	''' <summary>
	''' Reads A value, leakage, polysulfone solids, temperature correction factors, pH coefficients
	''' and availability flags from the first row for the type code. Empty fields keep their prior
	''' value. A missing child node raises an error that jumps to EH, skipping the remaining fields
	''' and the A-value conversion.
	''' </summary>
	Private Sub priAssignMemValsXML(ByRef oMem As cMembrane, ByVal strTypDesc As String)
		On Error GoTo EH

		Dim i As Short
		Dim xnlMemberInfo As XmlNodeList = goConfigDB.SelectNodes("/dataroot/qry_Membrane_Data[Membrane='" & strTypDesc & "']")

		If xnlMemberInfo.Count <> 0 Then
			If xnlMemberInfo.Item(0).SelectSingleNode("A_Val").InnerText <> "" Then
				oMem.A_value.Value = Val(xnlMemberInfo.Item(0).SelectSingleNode("A_Val").InnerText)
			End If

			If xnlMemberInfo.Item(0).SelectSingleNode("Pct_Poly_Sulflon").InnerText <> "" Then
				oMem.dPercentPolySulfoneSolids = Val(xnlMemberInfo.Item(0).SelectSingleNode("Pct_Poly_Sulflon").InnerText)
			End If

			If xnlMemberInfo.Item(0).SelectSingleNode("Leakage_Factor").InnerText <> "" Then
				oMem.leakage_factor = Val(xnlMemberInfo.Item(0).SelectSingleNode("Leakage_Factor").InnerText)
			End If

			' The label from the file survives only when Unit_Idx is 1. Any other index leads to
			' conversion below, which replaces the label with the goAVUnit entry for index 1.
			If xnlMemberInfo.Item(0).SelectSingleNode("Unit").InnerText <> "" Then
				oMem.A_value.Unit = xnlMemberInfo.Item(0).SelectSingleNode("Unit").InnerText
			End If

			If xnlMemberInfo.Item(0).SelectSingleNode("Unit_Idx").InnerText <> "" Then
				oMem.A_value.Unit_Index = Val(xnlMemberInfo.Item(0).SelectSingleNode("Unit_Idx").InnerText)
			End If

			' TCF Values
			If xnlMemberInfo.Item(0).SelectSingleNode("A_TCF_Factor_Lo").InnerText <> "" Then
				oMem.A_TCF_Factor_Lo = Val(xnlMemberInfo.Item(0).SelectSingleNode("A_TCF_Factor_Lo").InnerText)
			End If
			If xnlMemberInfo.Item(0).SelectSingleNode("A_TCF_Factor_Hi").InnerText <> "" Then
				oMem.A_TCF_Factor_Hi = Val(xnlMemberInfo.Item(0).SelectSingleNode("A_TCF_Factor_Hi").InnerText)
			End If

			If xnlMemberInfo.Item(0).SelectSingleNode("B_TCF_Factor_Lo").InnerText <> "" Then
				oMem.B_TCF_Factor_Lo = Val(xnlMemberInfo.Item(0).SelectSingleNode("B_TCF_Factor_Lo").InnerText)
			End If
			If xnlMemberInfo.Item(0).SelectSingleNode("B_TCF_Factor_Hi").InnerText <> "" Then
				oMem.B_TCF_Factor_Hi = Val(xnlMemberInfo.Item(0).SelectSingleNode("B_TCF_Factor_Hi").InnerText)
			End If

			' pH Coefficients
			If xnlMemberInfo.Item(0).SelectSingleNode("PH_A").InnerText <> "" Then
				oMem.BVal_pH_CO_A = Val(xnlMemberInfo.Item(0).SelectSingleNode("PH_A").InnerText)
			End If
			If xnlMemberInfo.Item(0).SelectSingleNode("PH_B").InnerText <> "" Then
				oMem.BVal_pH_CO_B = Val(xnlMemberInfo.Item(0).SelectSingleNode("PH_B").InnerText)
			End If
			If xnlMemberInfo.Item(0).SelectSingleNode("PH_C").InnerText <> "" Then
				oMem.BVal_pH_CO_C = Val(xnlMemberInfo.Item(0).SelectSingleNode("PH_C").InnerText)
			End If
			If xnlMemberInfo.Item(0).SelectSingleNode("PH_D").InnerText <> "" Then
				oMem.BVal_pH_CO_D = Val(xnlMemberInfo.Item(0).SelectSingleNode("PH_D").InnerText)
			End If
			If xnlMemberInfo.Item(0).SelectSingleNode("PH_E").InnerText <> "" Then
				oMem.BVal_pH_CO_E = Val(xnlMemberInfo.Item(0).SelectSingleNode("PH_E").InnerText)
			End If
			If xnlMemberInfo.Item(0).SelectSingleNode("PH_F").InnerText <> "" Then
				oMem.BVal_pH_CO_F = Val(xnlMemberInfo.Item(0).SelectSingleNode("PH_F").InnerText)
			End If
			If xnlMemberInfo.Item(0).SelectSingleNode("PH_G").InnerText <> "" Then
				oMem.BVal_pH_CO_G = Val(xnlMemberInfo.Item(0).SelectSingleNode("PH_G").InnerText)
			End If
			' The calculation type and the three flags that follow are parsed with Val into
			' numeric or flag fields. Text that does not start with digits becomes 0.
			If xnlMemberInfo.Item(0).SelectSingleNode("PH_CalcType").InnerText <> "" Then
				oMem.BVal_pH_CO_CalcType = Val(xnlMemberInfo.Item(0).SelectSingleNode("PH_CalcType").InnerText)
			End If
			If xnlMemberInfo.Item(0).SelectSingleNode("Boron_Avail").InnerText <> "" Then
				oMem.CanCalcBoron = Val(xnlMemberInfo.Item(0).SelectSingleNode("Boron_Avail").InnerText)
			End If
			If xnlMemberInfo.Item(0).SelectSingleNode("Phos_Avail").InnerText <> "" Then
				oMem.CanCalcPhos = Val(xnlMemberInfo.Item(0).SelectSingleNode("Phos_Avail").InnerText)
			End If
			If xnlMemberInfo.Item(0).SelectSingleNode("Misc_Avail").InnerText <> "" Then
				oMem.MiscCheck = Val(xnlMemberInfo.Item(0).SelectSingleNode("Misc_Avail").InnerText)
			End If
		End If

		' Convert A Value to the unit represented by .Unit_Index = 1
		If oMem.A_value.Unit_Index <> 1 Then
			' This runs even when no row matched, so an A value already on the membrane with
			' another unit index is converted too.
			oMem.A_value.Value = goRosa.ConvertUnit(1, cROSAMain.QtyType.AValueUnit, oMem.A_value.Value, oMem.A_value.Unit_Index, "modRosaMain:priAssignMemValsXML")
			For i = 1 To goAVUnit.Count
				If goAVUnit(i).Unit_Index = 1 Then
					oMem.A_value.Unit = goAVUnit(i).Unit
					oMem.A_value.Unit_Index = goAVUnit(i).Unit_Index
					Exit For
				End If
			Next i
		End If

		Exit Sub
EH:
		EH.LogError(Err, "modRosaMain:priAssignMemValsXML")
	End Sub

End Module
