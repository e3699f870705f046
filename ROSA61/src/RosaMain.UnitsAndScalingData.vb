' The module looks up known ions and units, and copies scaling results held in global variables
' onto a project's feed waters. FndIonByLbl turns a solute label into a display name, short name,
' charge, mass and Diff value through its ByRef arguments. priGetUnitIdx and getUnitDesc search a
' colQty collection to convert between unit text and unit index. priAssignScalingData2Object fills
' WaterFed, then Fed_Adjusted, then Fed_Rejected when they are empty, each copied from the one
' before, so that order matters. It overwrites only the fields whose globals are non-null and
' numeric, then adds six percent-saturation entries to the rejected water.
Imports C1.Win.C1TrueDBGrid

Partial Module RosaMain

   'Community Error Handler -- there in case I want to change some code that might be common with RoChem


#Region "Public Variables/Global BLOCK"
   ' clsProducedWater Global variables
#End Region

#Region "Functions"
   'used throughout the app to get a name and mass for known solutes
   'I have moved it from the clsSolute object -- meant to replace it (though it could be assigned to that when the calc mechanism 
   'for Diff and Molecular Weight (mass) is put in place
   Public Function FndIonByLbl(ByVal Entry As String, ByRef intChgNum As Short, ByRef Mass As Single, ByRef ShortName As String, ByRef Diff As Single) As String
      Dim ion As String
      ' Trimming and upper-casing let " na " or "Na" match the "NA" branch. An unknown label
      ' matches no branch, so the function returns Nothing and leaves every ByRef argument as the
      ' caller passed it.
      ion = UCase(Trim(Entry))
      If ion = "NH4" Then
         FndIonByLbl = "Ammonium (NH4)"
         ShortName = "NH4"
         intChgNum = 1
         Mass = 18.0386
         Diff = 1.957
      ElseIf ion = "K" Then
         FndIonByLbl = "Potassium (K)"
         ShortName = "K"
         intChgNum = 1
         Mass = 39.102
         Diff = 1.957
      ElseIf ion = "NA" Then
         FndIonByLbl = "Sodium (Na)"
         ShortName = "Na"
         intChgNum = 1
         Mass = 22.99
         Diff = 1.334
      ElseIf ion = "MG" Then
         FndIonByLbl = "Magnesium (Mg)"
         ShortName = "Mg"
         intChgNum = 2
         Mass = 24.312
         Diff = 0.706
      ElseIf ion = "CA" Then
         FndIonByLbl = "Calcium (Ca)"
         ShortName = "Ca"
         intChgNum = 2
         Mass = 40.1
         Diff = 0.792
      ElseIf ion = "SR" Then
         FndIonByLbl = "Strontium (Sr)"
         ShortName = "Sr"
         intChgNum = 2
         Mass = 87.62
         Diff = 0.791
      ElseIf ion = "BA" Then
         FndIonByLbl = "Barium (Ba)"
         ShortName = "Ba"
         intChgNum = 2
         Mass = 137.34
         Diff = 0.847
      ElseIf ion = "HCO3" Then
         FndIonByLbl = "Bicarbonate (HCO3)"
         ShortName = "HCO3"
         ' Anions get negative charge numbers, and sulfate and carbonate get -2.
         intChgNum = -1
         Mass = 61.0049
         Diff = 1.185
      ElseIf ion = "NO3" Then
         FndIonByLbl = "Nitrate (NO3)"
         ShortName = "NO3"
         intChgNum = -1
         Mass = 62.0049
         Diff = 1.903
      ElseIf ion = "CL" Then
         FndIonByLbl = "Chloride (Cl)"
         ShortName = "Cl"
         intChgNum = -1
         Mass = 35.453
         Diff = 2.033
      ElseIf ion = "F" Then
         FndIonByLbl = "Fluoride (F)"
         ShortName = "F"
         intChgNum = -1
         Mass = 18.9984
         Diff = 1.475
      ElseIf ion = "SO4" Then
         FndIonByLbl = "Sulfate (SO4)"
         ShortName = "SO4"
         intChgNum = -2
         Mass = 96.0616
         Diff = 1.065
      ElseIf ion = "SIO2" Then
         FndIonByLbl = "Silica (SiO2)"
         ShortName = "SiO2"
         ' Silica is the one entry with zero charge.
         intChgNum = 0
         Mass = 60.0848
         Diff = 1.7
      ElseIf ion = "CO3" Then
         FndIonByLbl = "Carbonate (CO3)"
         ShortName = "CO3"
         intChgNum = -2
         Mass = 60.00935
         Diff = 0.923
      End If
   End Function

   ' Find the unit index for a unit given its name
   '
   Private Function priGetUnitIdx(ByVal u As String, ByRef o As colQty) As Short
      Dim ii As Short
      ' The result stays 1 when o is Nothing or no unit matches.
      priGetUnitIdx = 1   ' default unit 

      If Not o Is Nothing Then
         For ii = 1 To o.Count
            ' InStr matches a substring without regard to case, and the loop stops at the first
            ' hit. With items "mg/l" then "g/l", asking for "g/l" returns the index of "mg/l".
            If InStr(1, o.Item(ii).Unit, u, CompareMethod.Text) > 0 Then
               priGetUnitIdx = o.Item(ii).Unit_Index
               Exit For
            End If
         Next
      End If
   End Function

   ' Find the unit name given its index
   '
   Public Function getUnitDesc(ByRef idx As Short, ByRef o As colQty) As String
      Dim ii As Short

      ' When o is Nothing or no item carries idx, the function returns Nothing. idx is passed
      ' ByRef but is never changed.
      If Not o Is Nothing Then
         For ii = 1 To o.Count
            If o.Item(ii).Unit_Index = idx Then
               getUnitDesc = o.Item(ii).Unit
               Exit For
            End If
         Next
      End If
   End Function

#End Region
#Region "SUBROUTINES"
   Private Sub priAssignScalingData2Object(ByRef oProj As cROSAProjItem)
      ' Any error jumps to the logger at the end and skips the remaining steps. The waters keep
      ' whatever was already written to them.
      On Error GoTo ErrorHandler

      ' ALL LOCAL DECLARATIONS
      Dim index As Short
      Dim AllD As cSolute

      Dim wt As cWater

      If Not oProj Is Nothing Then
         ' If the feed has no impurities yet, the mixture is computed so there is something to
         ' copy into the adjusted water.
         If oProj.WaterFed.Impurities.Count = 0 Then
            oProj.CalWaterMixture("modRosaMain:priAssignScalingData2Object")
         End If
         ' If the adjusted water is empty, it is filled from the feed so that fdSoluteIndex can
         ' find HCO3 and CO3 below.
         If oProj.Fed_Adjusted.Impurities.Count = 0 Then
            oProj.CpWaterData(oProj.WaterFed, oProj.Fed_Adjusted, False)
         End If

         ' Soft water forces pH adjustment and sets ScalingAcidWater True, whatever gintScaleOpn
         ' holds.
         If gintSoftwater Then 'Soft water flagged
            oProj.ScalingType = cROSAFeed.TypeScaling.Adj_pH
            oProj.ScalingAcidWater = True
         Else
            ' Option 0 means no chemical. Every other value means pH adjustment.
            Select Case gintScaleOpn
               Case 0
                  oProj.ScalingType = cROSAFeed.TypeScaling.No_Chemical
               Case Else
                  oProj.ScalingType = cROSAFeed.TypeScaling.Adj_pH
            End Select
            oProj.ScalingAcidWater = gintScaleCalcOk
         End If

         wt = oProj.Fed_Adjusted
         With wt
            ' Only a positive adjusted pH is used. Zero, negative, null or non-numeric values fall
            ' back to the feed pH, so gvarPHADJ = 0 gives the feed's pH.
            If Not IsDBNull(gvarPHADJ) And IsNumeric(gvarPHADJ) Then
               If gvarPHADJ > 0 Then
                  .pH = gvarPHADJ
               Else
                  .pH = oProj.WaterFed.pH
               End If
            Else
               .pH = oProj.WaterFed.pH
            End If
            ' Each remaining field keeps its copied value unless its global is present and
            ' numeric.
            If Not IsDBNull(gvarLSIAdj) And IsNumeric(gvarLSIAdj) Then .Lsi = gvarLSIAdj
            If Not IsDBNull(gvarIsAdj) And IsNumeric(gvarIsAdj) Then .IonStrength = gvarIsAdj
            ' The solute index is looked up again before each concentration write, because HCO3
            ' and CO3 sit at different positions.
            index = .fdSoluteIndex("HCO3")
            If Not IsDBNull(gvarBicAdj) And IsNumeric(gvarBicAdj) Then .Impurities.Item(index).Concentration.Value = gvarBicAdj
            If Not IsDBNull(gvarCooAdj) And IsNumeric(gvarCooAdj) Then .Equi_CO2 = gvarCooAdj
            index = .fdSoluteIndex("CO3")
            If Not IsDBNull(gvarCo3Adj) And IsNumeric(gvarCo3Adj) Then .Impurities.Item(index).Concentration.Value = gvarCo3Adj
            If Not IsDBNull(gvarTDSAdj) And IsNumeric(gvarTDSAdj) Then .TDS.Value = gvarTDSAdj
         End With

         ' Saturation data is assigned only after the adjusted overrides are in place.
         Call AssignSaturationData(oProj.Fed_Adjusted)

         ' An empty rejected water is copied from the adjusted water after its overrides. It
         ' therefore starts with the adjusted pH, LSI and other values before its own overrides
         ' replace them.
         If oProj.Fed_Rejected.Impurities.Count = 0 Then
            oProj.CpWaterData(oProj.Fed_Adjusted, oProj.Fed_Rejected, False)
         End If


         wt = oProj.Fed_Rejected
         With wt
            ' Unlike the adjusted water, the rejected pH has no fallback. A missing value leaves
            ' the copied pH in place.
            If Not IsDBNull(gvarpHRej) And IsNumeric(gvarpHRej) Then .pH = gvarpHRej
            If Not IsDBNull(gvarLSiRej) And IsNumeric(gvarLSiRej) Then .Lsi = gvarLSiRej
            If Not IsDBNull(gvarIsRej) And IsNumeric(gvarIsRej) Then .IonStrength = gvarIsRej
            index = .fdSoluteIndex("HCO3")
            If Not IsDBNull(gvarBicRej) And IsNumeric(gvarBicRej) Then .Impurities.Item(index).Concentration.Value = gvarBicRej
            If Not IsDBNull(gvarCooRej) And IsNumeric(gvarCooRej) Then .Equi_CO2 = gvarCooRej
            index = .fdSoluteIndex("CO3")
            If Not IsDBNull(gvarCo3Rej) And IsNumeric(gvarCo3Rej) Then .Impurities.Item(index).Concentration.Value = gvarCo3Rej
            If Not IsDBNull(gvarTDSRej) And IsNumeric(gvarTDSRej) Then .TDS.Value = gvarTDSRej

            '************************
            '* Load % SAT components  *
            '*   Cal Sulfate
            '*   Barium Sulfate
            '*   Strontium Sulfate
            '*   Calcium Fluoride
            '*   Silica
            '*   Magnesium Hydroxide

            AllD = New cSolute
            ' The first saturation entry starts from a new cSolute. Each later one starts from the
            ' object that SaturatedChems.Solute returns.
            AllD.Component.C_Name = "CaSO4 (% Saturation)"
            AllD.Component.Short_Name = "CaSO4"
            AllD.ID = 1
            If Not IsDBNull(gvarIPCaSO4RejSat) And IsNumeric(gvarIPCaSO4RejSat) Then AllD.Concentration.Value = gvarIPCaSO4RejSat
            ' Each entry is added with its ID as text, giving the keys "1" to "6" in this order.
            .SaturatedChems.Add(AllD, CStr(AllD.ID), "modRosaMain:priAssignScalingData2Object")

            AllD = .SaturatedChems.Solute
            AllD.Component.C_Name = "BaSO4 (% Saturation)"
            AllD.Component.Short_Name = "BaSO4"
            AllD.ID = 2
            If Not IsDBNull(gvarIPBaSO4RejSat) And IsNumeric(gvarIPBaSO4RejSat) Then AllD.Concentration.Value = gvarIPBaSO4RejSat
            .SaturatedChems.Add(AllD, CStr(AllD.ID), "modRosaMain:priAssignScalingData2Object")

            AllD = .SaturatedChems.Solute
            AllD.Component.C_Name = "SrSO4 (% Saturation)"
            AllD.Component.Short_Name = "SrSO4"
            AllD.ID = 3
            If Not IsDBNull(gvarIPSrSO4RejSat) And IsNumeric(gvarIPSrSO4RejSat) Then AllD.Concentration.Value = gvarIPSrSO4RejSat
            .SaturatedChems.Add(AllD, CStr(AllD.ID), "modRosaMain:priAssignScalingData2Object")

            AllD = .SaturatedChems.Solute
            AllD.Component.C_Name = "CaF2 (% Saturation)"
            AllD.Component.Short_Name = "CaF2"
            AllD.ID = 4
            If Not IsDBNull(gvarIPCaF2RejSat) And IsNumeric(gvarIPCaF2RejSat) Then AllD.Concentration.Value = gvarIPCaF2RejSat
            .SaturatedChems.Add(AllD, CStr(AllD.ID), "modRosaMain:priAssignScalingData2Object")

            AllD = .SaturatedChems.Solute
            AllD.Component.C_Name = "SiO2 (% Saturation)"
            AllD.Component.Short_Name = "SiO2"
            AllD.ID = 5
            If Not IsDBNull(gvarIPSiO2RejSat) And IsNumeric(gvarIPSiO2RejSat) Then AllD.Concentration.Value = gvarIPSiO2RejSat
            .SaturatedChems.Add(AllD, CStr(AllD.ID), "modRosaMain:priAssignScalingData2Object")

            AllD = .SaturatedChems.Solute
            AllD.Component.C_Name = "Mg(OH)2 (% Saturation)"
            AllD.Component.Short_Name = "Mg(OH)2"
            AllD.ID = 6
            ' No global supplies a Mg(OH)2 value, so this entry is added without setting its
            ' concentration here.
            .SaturatedChems.Add(AllD, CStr(AllD.ID), "modRosaMain:priAssignScalingData2Object")

         End With
      End If

      Exit Sub
ErrorHandler:
      ' The error is logged under this module's label and is not raised again, so the caller is
      ' not told that the assignment stopped partway.
      EH.LogError(Err, "modRosaMain:priAssignScalingData2Object")
   End Sub
#End Region


End Module
