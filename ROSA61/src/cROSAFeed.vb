' Adjusts a project item's feed water (Fed_Adjusted) by pH dosing or softening and reports
' Langelier and Stiff & Davis indices for the raw feed, the adjusted feed and the concentrate
' (Fed_Rejected). CalcScaling is the entry point. It equilibrates and balances WaterFed, copies it
' into Fed_Adjusted, derives a concentration factor from recovery, then branches on TypeScaling.
' The branches that change pH go through priCalcRejectLSI, which doses via priCalcDosedFeed and
' priCalcAdjSulfer and then rates the result with CalcLSIonWaterConc, priTValue and priCalcLSI.
' All three waters are held by the project item and rewritten in place, so the order of copies
' matters. Failures come back through the ByRef ErrNum/ErrDesc pair or are logged by the error
' handler.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class cROSAFeed

#Region "Feed Streams"
    ''' <summary>
    ''' These select which scaling target CalcScaling meets when it sets the adjusted feed. The
    ''' first three are also the case's ScalingType codes: 0 no chemical, 1 pH adjustment, 2
    ''' ion-exchange softening.
    ''' </summary>
    Public Enum TypeScaling
        No_Chemical
        Adj_pH
        Softening
        ''' <summary>
        ''' Iterates the feed pH until the concentrate LSI is within LSAllowrance of RejLSI_SD.
        ''' </summary>
        Rej_LSI
        ''' <summary>
        ''' Iterates the feed pH until the concentrate Stiff &amp; Davis index is within
        ''' LSAllowrance of RejLSI_SD.
        ''' </summary>
        SDIndex
    End Enum


    ''' <summary>
    ''' Returns the share of boron left as neutral acid, 1/(1+10^(pH-pKa)), using oW's pKaBoricAcid;
    ''' for example pH one unit above pKa gives 1/11, about 0.091. At pH 7 or below it returns 1
    ''' without touching oW, and on an error it logs and returns 0.
    ''' </summary>
    Public Function BoronNeutralFraction(ByVal PH As Double, ByVal sc As String, ByVal sA As String, ByRef oW As cWater) As Double
        On Error GoTo L0

        Dim dblKa As Double
        Dim dblBorNeutralFrac As Double
        If PH > 7 Then ' Split boron between the anion and the neutral component
            dblKa = oW.pKaBoricAcid
            ' Rebalances oW on the given cation and anion as a side effect; the fraction itself
            ' depends only on pH and pKa.
            oW.CalBalanceIonConc(sc, sA, "cRosaFeed:BoronNeutralFraction")
            dblBorNeutralFrac = 1 / (1 + 10 ^ (PH - dblKa))
            ' Keeps the result within 0 to 1 so the two boron species computed from it never go
            ' negative.
            If dblBorNeutralFrac < 0 Then
                dblBorNeutralFrac = 0
            ElseIf dblBorNeutralFrac > 1 Then
                dblBorNeutralFrac = 1
            End If
        Else
            dblBorNeutralFrac = 1
        End If
        BoronNeutralFraction = dblBorNeutralFrac

        Exit Function

L0:
        EH.LogError(Err, "cRosaFeed:BoronNeutralFraction")
    End Function

    ''' <summary>
    ''' Writes the dosed composition into Fed_Adjusted and the chemical amount into AcidAdded. The
    ''' chemical is picked by a case-insensitive substring of Dosing_Chem.RName. An unmatched name
    ''' records a dose of 0, and a missing SO4 index exits before AcidAdded is touched.
    ''' </summary>
    Private Sub priCalcDosedFeed(ByRef oP As cROSAProjItem, ByVal sFrom As String)
        On Error GoTo L0

        Dim dblAcid As Double
        Dim dblChgB As Double
        Dim dblIS As Double
        Dim iSO4 As Short
        Dim dblSConc As Double
        Dim sc As String
        Dim sa As String
        Dim iC As Short

        iSO4 = oP.Fed_Adjusted.fdSoluteIndex("SO4")
        If iSO4 <= 0 Then
            PrintLine(LogFile, "*cRosaFeed:priCalcDosedFeed-Bad index for SO4.")
            Exit Sub
        End If

        ' Target SO4 figure that expresses the whole pH shift as if sulfuric acid had been dosed;
        ' the HCl and NaOH branches convert it to their own ion.
        dblSConc = priCalcAdjSulfer(oP)
        If InStr(1, oP.Dosing_Chem.RName, "H2SO4", CompareMethod.Text) > 0 Then
            oP.Fed_Adjusted.Impurities(iSO4).Concentration.Value = dblSConc
            ' Sulfuric acid: SO4 takes the target directly and the dose scales the SO4 increase by
            ' 98 over the SO4 component's WM value.
            dblAcid = 98 * (dblSConc - oP.WaterFed.Impurities(iSO4).Concentration.Value) / oP.Fed_Adjusted.Impurities(iSO4).Component.WM.Value
        ElseIf InStr(1, oP.Dosing_Chem.RName, "HCl", CompareMethod.Text) > 0 Then
            iC = oP.Fed_Adjusted.fdSoluteIndex("CL")
            dblChgB = oP.Fed_Adjusted.Impurities(iC).Concentration.Value
            ' Hydrochloric acid: the sulfate increase is moved onto chloride by the WM ratio and
            ' the absolute SO4 charge, so each SO4 unit becomes that many Cl units.
            dblChgB += (dblSConc - oP.WaterFed.Impurities(iSO4).Concentration.Value) _
                        * oP.Fed_Adjusted.Impurities(iC).Component.WM.Value / oP.Fed_Adjusted.Impurities(iSO4).Component.WM.Value _
                        * Math.Abs(oP.Fed_Adjusted.Impurities(iSO4).Component.Charge)
            dblAcid = (dblChgB - oP.Fed_Adjusted.Impurities(iC).Concentration.Value) / oP.Fed_Adjusted.Impurities(iC).Component.WM.Value * 36.45
            oP.Fed_Adjusted.Impurities(iC).Concentration.Value = dblChgB
        ElseIf InStr(1, oP.Dosing_Chem.RName, "NaOH", CompareMethod.Text) > 0 Then
            ' Caustic: a pH rise makes the sulfate change negative, so Na goes up. For example,
            ' ΔSO4 = -48 gives -49, Na rises by 49*46/98 = 23, and if Na started equal to the raw
            ' feed the dose is 23*40/23 = 40.
            dblAcid = 1.0208333333333333 * (dblSConc - oP.WaterFed.Impurities(iSO4).Concentration.Value)
            iC = oP.Fed_Adjusted.fdSoluteIndex("NA")
            dblChgB = oP.Fed_Adjusted.Impurities(iC).Concentration.Value
            dblChgB -= dblAcid * 46 / 98
            oP.Fed_Adjusted.Impurities(iC).Concentration.Value = dblChgB
            dblAcid = (dblChgB - oP.WaterFed.Impurities(iC).Concentration.Value) * 40 / 23
        End If
        oP.AcidAdded.Value = dblAcid
        oP.Fed_Adjusted.TDS.Value = 0
        oP.Fed_Adjusted.CalBalancedConc(cWater.CalBase.IonicConc, sc, sa)

        Exit Sub

L0:
        EH.LogError(Err, "cRosaFeed:priCalcDosedFeed")
    End Sub

    ''' <summary>
    ''' Doses Fed_Adjusted at its current pH and returns the LSI of the adjusted feed concentrated
    ''' by dblMf. Before the final LSI it rebuilds the concentrate twice: once from ions, then again
    ''' with updated ionic strength and saturation. If the first LSI fails it returns 0 with ErrNum
    ''' set.
    ''' </summary>
    Private Function priCalcRejectLSI(ByRef oP As cROSAProjItem, ByRef dblMf As Double, ByRef T As Single, ByRef ErrNum As Integer, ByRef ErrDesc As String) As Double
        On Error GoTo L0

        Dim dblRejTDS As Double
        Dim TempLSI As Double
        Dim iSO4 As Short

        dblRejTDS = oP.Fed_Adjusted.ReCalcTDSonScale
        iSO4 = oP.Fed_Adjusted.fdSoluteIndex("SO4")

        Call priCalcDosedFeed(oP, "cRosaFeed:priCalcRejectLSI")

        TempLSI = CalcLSIonWaterConc(oP.Fed_Adjusted, dblMf, T, ErrNum, ErrDesc, "cRosaFeed:priCalcRejectLSI")
        If ErrNum <> 0 Then
            Exit Function
        End If
        oP.CalcIPRejectFromIons(dblMf, TempLSI)
        Call priCalcLSIFromDose(oP, T, dblMf, ErrNum, ErrDesc)

        priCalcRejectLSI = CalcLSIonWaterConc(oP.Fed_Adjusted, dblMf, T, ErrNum, ErrDesc, "cRosaFeed:priCalcRejectLSI")

        Exit Function

L0:
        EH.LogError(Err, "cRosaFeed:priCalcRejectLSI")
    End Function

    ''' <summary>
    ''' Runs the scaling calculation for oP in place. It returns True when it reaches the boron
    ''' step, even if a priCalcLSIFromAcid branch set ErrNum, so callers must check ErrNum as well.
    ''' Early exits (bad recovery, failed iteration) return False.
    ''' </summary>
    Public Function CalcScaling(ByVal sFrom As String, ByRef oP As cROSAProjItem, ByVal CalOption As TypeScaling, ByVal T As Single, ByVal PH As Double, ByVal RejLSI_SD As Double _
            , ByVal LkCa As Double, ByVal LkMg As Double, ByVal sBalCat As String, ByVal sBalAn As String _
            , ByRef ErrNum As Integer, ByRef ErrDesc As String, Optional ByVal MaxLoop As Short = 20, Optional ByRef LSAllowrance As Double = 0.02, Optional ByVal TempIdex As Short = 1) As Boolean
        On Error GoTo L1

        Dim dblPH As Double
        Dim dblRe As Double
        Dim B As Double
        Dim dblLSIAdj As Double
        Dim dblSDDelta As Double
        Dim dblLSDAdj As Double
        Dim dblLSIRej As Double
        Dim dblDelPH As Double
        Dim dblBoricFrac As Double
        Dim dblRejTDS As Double
        Dim iBa As Short
        Dim iBe As Short
        Dim i As Short
        Dim W As cWater
        Dim oCF As cROSAFeed


        If Not (oP Is Nothing) Then
            ' Builds the mixed feed first when WaterFed has no solutes yet.
            If oP.WaterFed.Impurities.Count = 0 Then
                oP.CalWaterMixture("cRosaFeed:CalcScaling")
            End If

            ' Raw feed LSI uses factor 1 at the feed's own temperature, independent of the T
            ' argument.
            oP.WaterFed.Lsi = CalcLSIonWaterConc(oP.WaterFed, 1, oP.WaterFed.Temperature.Value, ErrNum, ErrDesc, "cRosaFeed:CalcScaling")

            ' CO2 equilibrium, OH from pH and ion balance are settled on WaterFed before it is
            ' copied, so every later copy starts from the balanced water.
            oP.WaterFed.CalcGasEquilibrium(cWater.CalEquilibrium.calCOO, ErrNum, ErrDesc, 0.00000001, 0.00000001)
            oP.WaterFed.CalOHonPH()
            oP.WaterFed.CalBalanceIonConc(sBalCat, sBalAn, "cRosaFeed:CalcScaling")

            oP.CpWaterData(oP.WaterFed, oP.Fed_Adjusted, True)

            oP.Fed_Adjusted.Temperature.Value = T
            ' Concentration factor from recovery: 0.75 recovery gives 1/(1-0.75) = 4.
            dblRe = 1 / (1 - oP.ScalingRecovery)

            If (oP.RO_System.Passes.Item(1).SideStream > 0) And (oP.RO_System.Passes.Count = 2) Then
                ' Two-pass system with a pass-1 side stream: feed 100, permeate 70, pass-2
                ' concentrate 10 and side stream 4 give 100/(100-70-6), about 4.17.
                dblRe = oP.RO_System.feed_stream.Flow.Value / (oP.RO_System.feed_stream.Flow.Value - oP.RO_System.permeate_stream.Flow.Value - (oP.RO_System.Passes.Item(2).Concentrate_Stream.Flow.Value - oP.RO_System.Passes.Item(1).SideStream))
            End If

            ' A negative factor means recovery above 100%; this returns False with error 103.
            If dblRe < 0 Then
                ErrNum = 103
                ErrDesc = "Recovery value beyond 100%."
                PrintLine(LogFile, "Recovery value beyond 100%.")
                Exit Function
            End If
            Select Case CalOption
                Case TypeScaling.No_Chemical
                    oP.Fed_Adjusted.pH = oP.WaterFed.pH
                    Call priCalcLSIFromAcid(oP, T, dblRe, ErrNum, ErrDesc)
                Case TypeScaling.Adj_pH
                    oP.Fed_Adjusted.pH = PH
                    ' A target pH equal to the raw pH is handled like no chemical, with no dosing
                    ' step changing pH.
                    If oP.Fed_Adjusted.pH = oP.WaterFed.pH Then
                        Call priCalcLSIFromAcid(oP, T, dblRe, ErrNum, ErrDesc)
                    Else
                        oP.Fed_Rejected.Lsi = priCalcRejectLSI(oP, dblRe, T, ErrNum, ErrDesc)
                    End If
                Case TypeScaling.Rej_LSI
                    oP.Fed_Adjusted.pH = PH
                    oP.Fed_Rejected.Lsi = priCalcRejectLSI(oP, dblRe, T, ErrNum, ErrDesc)
                    If ErrNum <> 0 Then
                        Exit Function
                    End If
                    ' Signed gap between the achieved and target concentrate LSI; the loop below
                    ' drives it under LSAllowrance.
                    dblLSIRej = oP.Fed_Rejected.Lsi - RejLSI_SD

                    If Math.Abs(dblLSIRej) >= LSAllowrance Then
                        ' Saves the current adjusted feed into W, so it can be put back if the
                        ' iteration ends without converging.
                        W = oP.WaterFeeds.Stream
                        oP.CpWaterData(oP.Fed_Adjusted, W, False)
                        i = 0
                        While Math.Abs(dblLSIRej) >= LSAllowrance

                            i += 1
                            ' From the second round on, Fed_Adjusted is reset to raw water at the
                            ' new pH. This keeps doses from stacking across rounds.
                            If i > 1 Then 'Correct Fed_Adjusted to original adjusted.
                                dblPH = oP.Fed_Adjusted.pH
                                oP.CpWaterData(oP.WaterFed, oP.Fed_Adjusted, False)
                                oP.Fed_Adjusted.pH = dblPH
                            End If
                            ' Damped step: a concentrate LSI 0.5 above target lowers the feed pH
                            ' by 0.3.
                            oP.Fed_Adjusted.pH = oP.Fed_Adjusted.pH - 0.6 * dblLSIRej

                            dblRejTDS = oP.Fed_Adjusted.ReCalcTDSonScale
                            Call priCalcDosedFeed(oP, "cRosaFeed:CalcScaling")
                            dblLSIAdj = CalcLSIonWaterConc(oP.Fed_Adjusted, dblRe, T, ErrNum, ErrDesc, "cRosaFeed:CalcScaling")
                            If ErrNum <> 0 Then
                                Exit While
                            End If
                            ' Rebuilds the concentrate from the new adjusted feed, so
                            ' Fed_Rejected.Lsi reflects this round's pH.
                            oP.CalcIPRejectFromIons(CDbl(dblRe), dblLSIAdj)
                            ' The round counter is checked after the work, so up to MaxLoop+1
                            ' rounds run before error 104.
                            If i > MaxLoop Then
                                ErrNum = 104
                                ErrDesc = "Reject LSI does not converge after " & CStr(i) & " rounds of LSI calculation."
                                Exit While
                            End If

                            dblLSIRej = oP.Fed_Rejected.Lsi - RejLSI_SD
                        End While
                    End If

                    ' On success, the calculation is redone once from raw water at the converged
                    ' pH, and the reported concentrate LSI is pinned to the target. Otherwise the
                    ' saved feed from W is restored.
                    If (ErrNum = 0) Or (Math.Abs(dblLSIRej) < LSAllowrance) Then
                        dblPH = oP.Fed_Adjusted.pH
                        oP.CpWaterData(oP.WaterFed, oP.Fed_Adjusted, False)
                        oP.Fed_Adjusted.pH = dblPH
                        If oP.Fed_Adjusted.pH = oP.WaterFed.pH Then
                            Call priCalcLSIFromAcid(oP, T, dblRe, ErrNum, ErrDesc)
                        Else
                            oP.Fed_Rejected.Lsi = priCalcRejectLSI(oP, dblRe, T, ErrNum, ErrDesc)
                        End If
                        oP.Fed_Rejected.Lsi = RejLSI_SD
                    ElseIf Not W Is Nothing Then
                        oP.CpWaterData(W, oP.Fed_Adjusted, False)
                    End If
                    If ErrNum <> 0 Then
                        Exit Function
                    End If
                ' Same scheme as Rej_LSI, but it compares the concentrate Stiff & Davis index and
                ' steps by half the gap.
                Case TypeScaling.SDIndex
                    oP.Fed_Adjusted.pH = PH
                    oP.Fed_Rejected.Lsi = priCalcRejectLSI(oP, dblRe, T, ErrNum, ErrDesc)
                    dblSDDelta = oP.Fed_Rejected.StiffDavis - RejLSI_SD
                    If Math.Abs(dblSDDelta) >= LSAllowrance Then
                        W = oP.WaterFeeds.Stream
                        oP.CpWaterData(oP.Fed_Adjusted, W, False)
                        i = 0
                        While Math.Abs(dblSDDelta) >= LSAllowrance
                            i += 1
                            If i > 1 Then 'Correct Fed_Adjusted to original adjusted.
                                dblPH = oP.Fed_Adjusted.pH
                                oP.CpWaterData(oP.WaterFed, oP.Fed_Adjusted, False)
                                oP.Fed_Adjusted.pH = dblPH
                            End If

                            ' A positive gap lowers pH. A negative gap raises pH when it is below
                            ' the previous round's gap (0 in round one), and lowers it otherwise.
                            ' For example, a first-round gap of -0.3 raises pH by 0.15.
                            If dblSDDelta > 0 Then
                                dblDelPH = 0.5
                                oP.Fed_Adjusted.pH = oP.Fed_Adjusted.pH - 0.5 * dblSDDelta
                            ElseIf dblSDDelta < dblLSDAdj Then
                                dblDelPH = 1
                                oP.Fed_Adjusted.pH = oP.Fed_Adjusted.pH - 0.5 * dblSDDelta
                            Else
                                dblDelPH = 1
                                oP.Fed_Adjusted.pH = oP.Fed_Adjusted.pH + 0.5 * dblSDDelta
                            End If

                            ' Only the side effects are needed here: priCalcRejectLSI refreshes
                            ' Fed_Rejected.StiffDavis through priCalcLSIFromDose.
                            dblLSIAdj = priCalcRejectLSI(oP, dblRe, T, ErrNum, ErrDesc)
                            If ErrNum <> 0 Then
                                Exit While
                            End If
                            If i > MaxLoop Then
                                ErrNum = 104
                                ErrDesc = "Reject Stiff Davis does not converge after " & CStr(i) & " rounds of Stiff Davis calculation."
                                PrintLine(LogFile, "*" & ErrDesc)
                                Exit While
                            End If

                            ' Keeps this round's gap so the next round's branch can compare
                            ' against it.
                            dblLSDAdj = dblSDDelta
                            dblSDDelta = oP.Fed_Rejected.StiffDavis - RejLSI_SD
                        End While
                    End If
                    ' Finishes like Rej_LSI, pinning the reported concentrate Stiff & Davis index
                    ' to the target on success and restoring W otherwise.
                    If (ErrNum = 0) Or (Math.Abs(dblSDDelta) < LSAllowrance) Then
                        dblPH = oP.Fed_Adjusted.pH
                        oP.CpWaterData(oP.WaterFed, oP.Fed_Adjusted, False)
                        oP.Fed_Adjusted.pH = dblPH
                        dblLSIAdj = priCalcRejectLSI(oP, dblRe, T, ErrNum, ErrDesc)
                        oP.Fed_Rejected.StiffDavis = RejLSI_SD
                    ElseIf Not W Is Nothing Then
                        oP.CpWaterData(W, oP.Fed_Adjusted, False)
                    End If
                    If ErrNum <> 0 Then
                        Exit Function
                    End If
                Case TypeScaling.Softening
                    ' Softening applies the Ca and Mg leakages to the feed; the index calculation
                    ' then proceeds as for an unchanged pH.
                    dblPH = oP.WaterSoftening(LkCa, LkMg)
                    Call priCalcLSIFromAcid(oP, T, dblRe, ErrNum, ErrDesc)
            End Select

        End If

' Every branch that does not exit early falls through to here. Total boron is split between H3BO3
' and H2BO3 at the final adjusted pH: with a fraction of 0.8 and a total of 5, H3BO3 gets 4 and
' H2BO3 gets 1.
L0:
        oCF = New cROSAFeed

        iBa = oP.Fed_Adjusted.fdSoluteIndex("H2BO3")
        iBe = oP.Fed_Adjusted.fdSoluteIndex("H3BO3")
        dblLSIAdj = oP.Fed_Adjusted.Impurities(iBa).Concentration.Value + oP.Fed_Adjusted.Impurities(iBe).Concentration.Value
        B = oCF.BoronNeutralFraction(oP.Fed_Adjusted.pH, sBalCat, sBalAn, oP.Fed_Adjusted)
        oP.Fed_Adjusted.Impurities(iBe).Concentration.Value = B * dblLSIAdj
        oP.Fed_Adjusted.Impurities(iBa).Concentration.Value = (1 - B) * dblLSIAdj

        Return True

L1:
        EH.LogError(Err, "cRosaFeed:CalcScaling")
        Return False

    End Function

    ''' <summary>
    ''' Returns the raw SO4 plus sulfate-weighted terms for the extra CO2, the carbonate removed,
    ''' and the OH and H changes from the raw to the adjusted pH. Lowering pH adds to SO4 and
    ''' raising it subtracts. For example, going from pH 7 to 6, the H term adds 48000*(1e-6 - 1e-7)
    ''' = 0.0432 and the OH term adds 48000*(1e-7 - 1e-8) = 0.00432.
    ''' </summary>
    Private Function priCalcAdjSulfer(ByRef oP As cROSAProjItem) As Double
        On Error GoTo L0

        Dim iSO4 As Short
        Dim iCO3 As Short
        Dim ConvIn As Double
        Dim pH_old As Double

        iSO4 = oP.WaterFed.fdSoluteIndex("SO4")
        iCO3 = oP.WaterFed.fdSoluteIndex("CO3")

        pH_old = oP.WaterFed.pH

        Return (oP.WaterFed.Impurities(iSO4).Concentration.Value + 48 * (oP.Fed_Adjusted.Equi_CO2 - oP.WaterFed.Equi_CO2) _
                    + 48 * (oP.WaterFed.Impurities(iCO3).Concentration.Value - oP.Fed_Adjusted.Impurities(iCO3).Concentration.Value) / 60 _
                    + 48000 * (10 ^ (pH_old - 14) - 10 ^ (oP.Fed_Adjusted.pH - 14)) _
                    + 48000 * (10 ^ (-oP.Fed_Adjusted.pH) - 10 ^ (-pH_old)))

L0:
        EH.LogError(Err, "cRosaFeed:priCalcAdjSulfer")
    End Function

    ''' <summary>
    ''' Computes the adjusted feed LSI at factor 1 and its ionic strength, then rebuilds the
    ''' concentrate. It then refreshes saturation and Stiff &amp; Davis for raw, adjusted and
    ''' concentrate, passed to CalStiffDavis as 0, 1 and 2.
    ''' </summary>
    Private Sub priCalcLSIFromDose(ByRef oP As cROSAProjItem, ByVal T As Single, ByVal dblMf As Double, ByRef ErrNum As Integer, ByRef ErrDesc As String)
        On Error GoTo L0
        Dim iSO4 As Short
        Dim iBicar As Short
        Dim ConvIn As Double
        Dim DblLSI As Double


        iSO4 = oP.Fed_Adjusted.fdSoluteIndex("SO4")

        oP.Fed_Adjusted.Lsi = CalcLSIonWaterConc(oP.Fed_Adjusted, 1, T, ErrNum, ErrDesc, "cRosaFeed:priCalcLSIFromDose")

        If ErrNum <> 0 Then
            Exit Sub
        End If
        iBicar = oP.WaterFed.fdSoluteIndex("HCO3")

        ' Ionic strength is shifted from the raw value by fixed weights on the SO4 gain and the
        ' HCO3 loss; a 48 rise in SO4 alone adds 0.001.
        ConvIn = oP.WaterFed.IonStrength + 0.0000208333334919337 * (oP.Fed_Adjusted.Impurities(iSO4).Concentration.Value - oP.WaterFed.Impurities(iSO4).Concentration.Value) _
            - 0.00000819672186480602 * (oP.WaterFed.Impurities(iBicar).Concentration.Value - oP.Fed_Adjusted.Impurities(iBicar).Concentration.Value)
        ' A negative ionic strength stops the calculation with error 105 before any concentrate or
        ' saturation values are recomputed.
        If ConvIn < 0 Then
            ErrNum = 105
            ErrDesc = "Error in calculation of adjusted ionic strength - the Ion Strength becomes a negative value."
            Exit Sub
        End If
        oP.Fed_Adjusted.IonStrength = ConvIn
        With oP
            oP.CalcIPRejectFromAdj(CDbl(dblMf))

            .CalcSaturation(.WaterFed, "cRosaFeed:priCalcLSIFromDose")
            .CalcSaturation(.Fed_Adjusted, "cRosaFeed:priCalcLSIFromDose")
            .CalcSaturation(.Fed_Rejected, "cRosaFeed:priCalcLSIFromDose")
            .WaterFed.StiffDavis = .CalStiffDavis(0, T, .WaterFed.pH, Nothing)
            .Fed_Adjusted.StiffDavis = .CalStiffDavis(1, T, .Fed_Adjusted.pH, Nothing)
            .Fed_Rejected.StiffDavis = .CalStiffDavis(2, T, .Fed_Rejected.pH, Nothing)

        End With

        Exit Sub

L0:
        EH.LogError(Err, "cRosaFeed:priCalcLSIFromDose")
    End Sub

    ''' <summary>
    ''' Returns the LSI of oW concentrated by dblMf. TDS, HCO3 and Ca are multiplied by dblMf, and
    ''' pH is raised by log10(dblMf) when the factor exceeds 1.01: a factor of 4 turns pH 7.0 into
    ''' about 7.60. A factor of 1 rates the water as it is.
    ''' </summary>
    Public Function CalcLSIonWaterConc(ByRef oW As cWater, ByVal dblMf As Double, ByVal T As Single, ByRef ErrNum As Integer, ByRef ErrDesc As String, ByVal sFrom As String) As Double
        On Error GoTo L0

        Dim PH_adj As Double
        Dim pf_tot As Double
        Dim dblCaConc As Double
        Dim dblBiConc As Double
        Dim dblPTDS As Double
        Dim iHC As Short
        Dim iCa As Short
        Dim IT As Double

        PH_adj = oW.pH
        If dblMf > 1.01 Then
            pf_tot = oW.pH + Math.Log(dblMf) / Math.Log(10)
        Else
            pf_tot = oW.pH
        End If

        dblPTDS = oW.TDS.Value * dblMf

        iHC = oW.fdSoluteIndex("HCO3")
        ' A solute index of 1 or less leaves the concentration at 0. For HCO3 that ends in error
        ' 102 ("No Bicarbonate") with a return of 0, which also keeps the later logarithm from
        ' seeing a nonpositive value.
        If iHC > 1 Then
            dblBiConc = oW.Impurities(iHC).Concentration.Value * dblMf
        End If
        If dblBiConc < 0 Then
            ErrNum = 102
            ErrDesc = "Negative Bicarbonate"
            Exit Function
        ElseIf dblBiConc = 0 Then
            ErrNum = 102
            ErrDesc = "No Bicarbonate"
            Exit Function
        End If

        iCa = oW.fdSoluteIndex("Ca")

        If iCa > 1 Then
            dblCaConc = oW.Impurities(iCa).Concentration.Value * dblMf
        End If

        IT = priTValue(T)
        ' Calcium is floored at gdblTraceCalcium so the calcium logarithm in priCalcLSI stays
        ' defined.
        If dblCaConc <= gdblTraceCalcium Then
            dblCaConc = gdblTraceCalcium
        End If

        CalcLSIonWaterConc = priCalcLSI(dblPTDS, IT, dblCaConc, dblBiConc, pf_tot)

        Exit Function

L0:
        EH.LogError(Err, "cRosaFeed:CalcLSIonWaterConc")
    End Function

    ''' <summary>
    ''' Used when dosing does not move pH. The concentrate LSI is taken from Fed_Adjusted before
    ''' dosing, then Fed_Rejected is seeded as a copy of the dosed feed carrying that LSI. Finally
    ''' the concentrate, saturation and Stiff &amp; Davis values are rebuilt as in
    ''' priCalcLSIFromDose.
    ''' </summary>
    Private Sub priCalcLSIFromAcid(ByRef oP As cROSAProjItem, ByVal T As Single, ByRef dblMf As Double, ByRef ErrNum As Integer, ByRef ErrDesc As String)
        On Error GoTo L0

        Dim LsiO As Double

        LsiO = CalcLSIonWaterConc(oP.Fed_Adjusted, dblMf, T, ErrNum, ErrDesc, "cRosaFeed:priCalcLSIFromAcid")
        If ErrNum <> 0 Then
            Exit Sub
        End If
        Call priCalcDosedFeed(oP, "cRosaFeed:priCalcLSIFromAcid")

        With oP
            .CpWaterData(.Fed_Adjusted, .Fed_Rejected, False)
            .Fed_Rejected.Lsi = LsiO
            .Fed_Adjusted.Lsi = CalcLSIonWaterConc(.Fed_Adjusted, 1, T, ErrNum, ErrDesc, "cRosaFeed:priCalcLSIFromAcid")
            .CalcIPRejectFromAdj(dblMf)

            .CalcSaturation(.WaterFed, "cRosaFeed:priCalcLSIFromAcid")
            .CalcSaturation(.Fed_Adjusted, "cRosaFeed:priCalcLSIFromAcid")
            .CalcSaturation(.Fed_Rejected, "cRosaFeed:priCalcLSIFromAcid")
            .WaterFed.StiffDavis = .CalStiffDavis(0, T, .WaterFed.pH, Nothing)
            .Fed_Adjusted.StiffDavis = .CalStiffDavis(1, T, .Fed_Adjusted.pH, Nothing)
            .Fed_Rejected.StiffDavis = .CalStiffDavis(2, T, .Fed_Rejected.pH, Nothing)


        End With
        Exit Sub

L0:
        EH.LogError(Err, "cRosaFeed:priCalcLSIFromAcid")
    End Sub

    ''' <summary>
    ''' Temperature term for priCalcLSI: converts °C to °F, then applies one of three quadratics
    ''' split at 95 and 155 °F. For example, 25 °C is 77 °F, which gives 2.75 - 0.0925*(6.29 -
    ''' 1.08225), about 2.268.
    ''' </summary>
    Private Function priTValue(ByVal T As Single) As Double
        On Error GoTo L0

        Dim R As Double

        R = 1.8 * T + 32

        If R <= 95 Then
            Return 2.75 - 0.0925 * (0.17 * (R - 40) - 0.00025F * (R ^ 2 - 1600))
        ElseIf R <= 155 Then
            Return 2.07 - 0.0925 * (0.153 * (R - 95) - 0.0002275 * (R ^ 2 - 9025))
        Else
            Return 1.556 - 0.0925 * (0.16 * (R - 155) - 0.00025F * (R ^ 2 - 24025))
        End If

L0:
        EH.LogError(Err, "cRosaFeed:priTValue")
    End Function

    ''' <summary>
    ''' Returns Phr minus a saturation term A. The base R adds a log10(TDS) term whose slope and
    ''' offset depend on the TDS range (10, 55 and 1720 are the breaks) to the temperature term. A
    ''' then subtracts log10(Ca/40000) and log10(Bic/61000) from R. With Ca 40 and Bic 61 each log
    ''' is -3, so A = R + 6.
    ''' </summary>
    Private Function priCalcLSI(ByVal TDS As Double, ByVal ITVal As Double, ByVal Ca As Double, ByVal Bic As Double, ByVal Phr As Double) As Double
        On Error GoTo L0

        Dim A As Double
        Dim R As Double

        If TDS <= 10 Then
            R = ITVal - 0.22
        ElseIf TDS < 55 Then
            R = ITVal - 0.272 + 0.05 * (Math.Log(TDS) / Math.Log(10))
        ElseIf TDS < 1720 Then
            R = ITVal - 0.374 + 0.108 * (Math.Log(TDS) / Math.Log(10))
        Else
            R = ITVal - 0.183 + 0.05 * (Math.Log(TDS) / Math.Log(10))
        End If

        ' Without calcium only the bicarbonate term is used; Bic must be positive, which
        ' CalcLSIonWaterConc enforces before calling.
        If Ca > 0 Then
            A = R - Math.Log(Ca / 40000) / Math.Log(10) - Math.Log(Bic / 61000) / Math.Log(10)
        Else
            A = R - Math.Log(Bic / 61000) / Math.Log(10)
        End If

        Return Phr - A

L0:
        EH.LogError(Err, "cRosaFeed:priCalcLSI")
    End Function


#End Region

End Class
