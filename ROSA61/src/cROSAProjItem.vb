''' <summary>
''' Holds the water chemistry and system settings for one project item and runs the water
''' calculations on them. CalWaterMixture blends the streams in WaterFeeds by their feeding
''' fractions into WaterFed. IniAdjustFeed or WaterSoftening then derive Fed_Adjusted from WaterFed
''' through CpWaterData, and CalcIPRejectFromIons or CalcIPRejectFromAdj scale concentrations by a
''' factor to build Fed_Rejected. CalcSaturation and CalStiffDavis read any of these waters to
''' produce percent-saturation entries and a Stiff-Davis value, taking safety factors and
''' coefficients from the SpareSalts collection. Most methods log errors through EH.LogError and
''' return without rethrowing, so a failure can leave a water partly updated.
''' </summary>
Public Class cROSAProjItem
    Public DateLastUpdated As System.DateTime
    Private mvarItemNum As Integer
    Private mvarParent_ID As Integer
    ''' <summary>
    ''' Input feed streams; CalWaterMixture blends these by Feeding_Fraction into mvarWaterFed, and
    ''' MaxFeedNum scans their FeedNum values.
    ''' </summary>
    Private mvarWaterFeeds As New colStream
    Private mvarSys As New cROSASys
    Private mvarBalance_Chem As cDesc
    Private mvarNote As String
    ''' <summary>
    ''' Blended feed water: rebuilt by CalWaterMixture and used as the source for Fed_Adjusted and
    ''' Fed_Rejected.
    ''' </summary>
    Private mvarWaterFed As New cWater("cROSAProjItem:WaterFed")
    ''' <summary>
    ''' Feed after adjustment: filled from WaterFed by IniAdjustFeed or CpWaterData, then altered in
    ''' place by WaterSoftening.
    ''' </summary>
    Private mvarFed_Adjusted As New cWater("cROSAProjItem:Fed_Adjusted")
    ''' <summary>
    ''' Concentrate estimate: rebuilt by CalcIPRejectFromIons or scaled from Fed_Adjusted by
    ''' CalcIPRejectFromAdj.
    ''' </summary>
    Private mvarFed_Rejected As New cWater("cROSAProjItem:Fed_Rejected")
    Private mvarDosing_Chem As cDesc
    Private mvarAcidAdded As cQty
    Private mvarScalingType As Short
    Private mvarSmallCommercial As Short '0: commercial 1: small commercial
    Private mvarScalingAcidWater As Boolean
    Private mvarFileName As String 'Modified 12/12/2005
    Private mvarResultOverviewFileName As String 'Modified 12/12/2005
    Private mvarScalingMembrane As Short
    Private mvarScalingRecovery As Double
    Private mvarEnterIons As Boolean
    ''' <summary>
    ''' Per-salt settings looked up by salt short name, with a "default" entry as fallback;
    ''' CalcSaturation reads safety factors and, for Mg(OH)2, solubility coefficients from it.
    ''' </summary>
    Private mvarSpareSalts As colSpareSalts
    ''' <summary>
    ''' Selects which stored water CalStiffDavis reads; any other value makes it use the water
    ''' passed in its optional argument.
    ''' </summary>
    Public Enum Wtyp
        WFeed
        WAdjust
        WReject
    End Enum
    Public Sub ShowWaterFed(ByVal sLoc As Object)
    End Sub
    ''' <summary>
    ''' Returns True as soon as a checked element has permeate flow at or below dblMinFlux; if the
    ''' loops finish without a match, or an error is logged, the function returns its default False.
    ''' </summary>
    Public Function HasZeroFlux(Optional ByVal dblMinFlux As Double = 0) As Boolean
        'Modified 6/20/2007: Currently we are just return true if
        'there is any element having 0 flux
        On Error GoTo eh
        Dim iP As Short
        Dim iSt As Short
        Dim iE As Short

        For iP = Me.RO_System.Passes.Count To 1 Step -1
            For iSt = Me.RO_System.Passes.Item(iP).Stages.Count To 1 Step -1
                ' Only the first pressure vessel of each stage is inspected, and within it only
                ' the last element, found by taking the element count as the index.
                iE = Me.RO_System.Passes.Item(iP).Stages.Item(iSt).PressureVessels.Item(1).Elements.Count
                ' A stage whose first vessel holds no elements is skipped rather than read at
                ' index 0.
                If iE > 0 Then
                    If Me.RO_System.Passes.Item(iP).Stages.Item(iSt).PressureVessels.Item(1).Elements.Item(iE).permeate_stream.Flow.Value <= dblMinFlux Then
                        Return True
                    End If
                End If
            Next iSt
        Next iP

        Exit Function
eh:
        Call EH.LogError(Err, "cROSAProjItem:HasZeroFlux")
    End Function
    ''' <summary>
    ''' Rebuilds oW.SaturatedChems with six entries, IDs 1 to 6. Each entry's Concentration holds a
    ''' solubility limit and its Equiv_Conc holds the percent saturation, computed as ion product /
    ''' (limit × safety factor) × 100. The sFrom argument is not read.
    ''' </summary>
    Public Sub CalcSaturation(ByVal oW As cWater, ByVal sFrom As String)
        '4/17/2003: Add CaF2 and SiO2
        On Error GoTo eh
        Dim dA_KSP As Double
        Dim dB_KSP As Double
        Dim dC_KSP As Double
        Dim dCation As Double
        Dim dKsp As Double
        Dim dAnion As Double
        Dim iCation_Index As Short
        Dim iAnion_Index As Short
        Dim iSt As Short
        Dim oS As cSolute
        Dim sInfo As String
        Dim dt As Short 'Modified 6/28/2006
        sInfo = "% Saturation"
        ' A missing water leaves nothing to rebuild, so the method returns before touching any
        ' collection.
        If oW Is Nothing Then Exit Sub
        'Remove the Current Chem
        iSt = oW.SaturatedChems.Count
        ' Removing from the highest index down keeps each remaining index valid while the
        ' collection shrinks.
        For dt = iSt To 1 Step -1
            oW.SaturatedChems.Remove(dt)
        Next dt
        'CaSO4
        dA_KSP = -0.0004
        dB_KSP = 0.0022
        dC_KSP = 0.00008
        oS = New cSolute
        oS.Component.Charge = 0
        oS.Component.C_Name = "CaSO4 (% Saturation)"
        oS.Component.Short_Name = "CaSO4"
        oS.ID = 1
        Dim oSpSalt As cSpareSalt
        oSpSalt = mvarSpareSalts.Item("CaSO4")
        If oSpSalt Is Nothing Then
            oSpSalt = mvarSpareSalts.Item("default")
        End If
        ' dKsp holds the salt's safety factor rather than a solubility product; it multiplies the
        ' chart limit in the denominator, so a factor above 1 lowers the reported saturation.
        dKsp = oSpSalt.SafetyFactor
        Dim dChartIS As Double
        ' The ionic strength is clamped to the range 0.01 to 1.8 before the chart fit is
        ' evaluated: an IonStrength of 0.005 is read as 0.01, and 2.5 is read as 1.8.
        If oW.IonStrength < 0.01 Then
            dChartIS = 0.01
        ElseIf oW.IonStrength > 1.8 Then
            dChartIS = 1.8
        Else
            dChartIS = oW.IonStrength
        End If
        ' The limit is a quadratic in the clamped ionic strength, A·I² + B·I + C; a result of zero
        ' or less skips the saturation step and stores 0.
        oS.Concentration.Value = dA_KSP * dChartIS * dChartIS + dB_KSP * dChartIS + dC_KSP
        If oS.Concentration.Value > 0 Then
            iCation_Index = oW.fdSoluteIndex("Ca")
            If iCation_Index > 0 AndAlso oW.Impurities.Item(iCation_Index).Component.Charge <> 0 Then
                ' Equivalent concentration is divided by the ion charge and by 1000; for example,
                ' Equiv_Conc 4 with charge 2 gives 0.002. A missing ion or a zero charge leaves
                ' the previous value of dCation, which is 0 on this first use.
                dCation = oW.Impurities.Item(iCation_Index).Equiv_Conc.Value / oW.Impurities.Item(iCation_Index).Component.Charge / 1000.0#
            End If
            ' For sulfate the absolute charge is used, so a negative charge still gives a positive
            ' amount.
            iAnion_Index = oW.fdSoluteIndex("SO4")
            If iAnion_Index > 0 AndAlso oW.Impurities.Item(iAnion_Index).Component.Charge <> 0 Then
                'A fix here to use SO4's Equiv_Conc to calculate the %
                'Modified 4/22/2004: Item.Charge lost its sign once it is read from XML
                dAnion = oW.Impurities.Item(iAnion_Index).Equiv_Conc.Value / System.Math.Abs(oW.Impurities.Item(iAnion_Index).Component.Charge) / 1000.0# 'A fix 3/11/2004
            End If
            If Not (oS.Concentration.Value = 0) And Not (dKsp = 0) Then
                ' When the ion product equals limit × safety factor, the result is exactly 100; a
                ' product twice that size gives 200.
                oS.Equiv_Conc.Value = dCation * dAnion / (oS.Concentration.Value * dKsp) * 100.0#
            End If
        Else
            oS.Concentration.Value = 0.0#
        End If
        ' Each entry is keyed by its ID as text, "1" through "6", so it can be found by position
        ' or by key.
        oW.SaturatedChems.Add(oS, CStr(oS.ID), "cROSAProjItem:CalcSaturation")
        'BaSO4
        oS = New cSolute
        dA_KSP = -0.000000002
        dB_KSP = 0.00000001
        dC_KSP = -0.00000000003
        oS.Component.Charge = 0
        oS.Component.C_Name = "BaSO4 (% Saturation)"
        oS.Component.Short_Name = "BaSO4"
        oS.ID = 2
        oSpSalt = mvarSpareSalts.Item("BaSO4")
        If oSpSalt Is Nothing Then
            oSpSalt = mvarSpareSalts.Item("default")
        End If
        dKsp = oSpSalt.SafetyFactor
        If oW.IonStrength < 0.01 Then
            dChartIS = 0.01
        ElseIf oW.IonStrength > 1.8 Then
            dChartIS = 1.8
        Else
            dChartIS = oW.IonStrength
        End If
        ' Below an ionic strength of 0.026 the BaSO4 limit is a fixed constant instead of the
        ' quadratic fit.
        If oW.IonStrength < 0.026 Then
            oS.Concentration.Value = 0.00000000023
        Else
            oS.Concentration.Value = dA_KSP * dChartIS * dChartIS + dB_KSP * dChartIS + dC_KSP
        End If
        If oS.Concentration.Value > 0 Then
            dCation = 0
            iCation_Index = oW.fdSoluteIndex("Ba")
            If iCation_Index > 0 Then
                dCation = oW.Impurities.Item(iCation_Index).Equiv_Conc.Value / oW.Impurities.Item(iCation_Index).Component.Charge / 1000.0#
            End If
            iAnion_Index = oW.fdSoluteIndex("SO4")
            If iAnion_Index > 0 Then
                dAnion = oW.Impurities.Item(iAnion_Index).Equiv_Conc.Value / System.Math.Abs(oW.Impurities.Item(iAnion_Index).Component.Charge) / 1000.0#
            End If
            If (oS.Concentration.Value > 0#) And (dKsp > 0#) Then
                oS.Equiv_Conc.Value = dCation * dAnion / (oS.Concentration.Value * dKsp) * 100.0#
            End If
        Else
            oS.Concentration.Value = 0.0#
        End If
        oW.SaturatedChems.Add(oS, CStr(oS.ID), "cROSAProjItem:CalcSaturation")
        'SrSO4
        dA_KSP = -0.000009
        dB_KSP = 0.00003
        dC_KSP = 0.0000001
        oS = New cSolute
        oS.Component.Charge = 0
        oS.Component.C_Name = "SrSO4 (% Saturation)"
        oS.Component.Short_Name = "SrSO4"
        oS.ID = 3
        oSpSalt = mvarSpareSalts.Item("SrSO4")
        If oSpSalt Is Nothing Then
            oSpSalt = mvarSpareSalts.Item("default")
        End If
        dKsp = oSpSalt.SafetyFactor
        'Restrict for the ionstream between 0.01 and 1.8

        If oW.IonStrength < 0.01 Then
            dChartIS = 0.01
        ElseIf oW.IonStrength > 1.8 Then
            dChartIS = 1.8
        Else
            dChartIS = oW.IonStrength
        End If
        oS.Concentration.Value = dA_KSP * dChartIS * dChartIS + dB_KSP * dChartIS + dC_KSP
        If oS.Concentration.Value > 0 Then
            dCation = 0
            ' Strontium is converted the same way as calcium and barium; dCation is reset first so
            ' a missing Sr ion contributes zero.
            iCation_Index = oW.fdSoluteIndex("Sr")
            If iCation_Index > 0 Then
                dCation = oW.Impurities.Item(iCation_Index).Equiv_Conc.Value / oW.Impurities.Item(iCation_Index).Component.Charge / 1000.0#
            End If
            oS.Equiv_Conc.Value = dCation * dAnion / (oS.Concentration.Value * dKsp) * 100.0#
        Else
            oS.Concentration.Value = 0.0#
        End If
        oW.SaturatedChems.Add(oS, CStr(oS.ID), "cROSAProjItem:CalcSaturation")
        'CaF2
        dA_KSP = 0
        dB_KSP = 0.00000000007
        dC_KSP = 0.0000000003
        oS = New cSolute
        oS.Component.Charge = 0
        oS.Component.C_Name = "CaF2 (% Saturation)"
        oS.Component.Short_Name = "CaF2"
        oS.ID = 4
        oSpSalt = mvarSpareSalts.Item("CaSO4")
        If oSpSalt Is Nothing Then
            oSpSalt = mvarSpareSalts.Item("default")
        End If
        dKsp = oSpSalt.SafetyFactor
        'Frequently Fluoride does not have an entering concentration
        'Set Ksp = 5.2 * 10 ^ -11
        oS.Concentration.Value = 0.000000000052
        ' The CaF2 limit is set to a positive constant just above, so this branch is always taken.
        If oS.Concentration.Value > 0 Then
            dCation = 0
            dAnion = 0
            iCation_Index = oW.fdSoluteIndex("Ca")
            If iCation_Index > 0 Then
                dCation = oW.Impurities.Item(iCation_Index).Equiv_Conc.Value / oW.Impurities.Item(iCation_Index).Component.Charge / 1000.0#
            End If
            iAnion_Index = oW.fdSoluteIndex("F")
            If iAnion_Index > 0 Then
                dAnion = oW.Impurities.Item(iAnion_Index).Equiv_Conc.Value / System.Math.Abs(oW.Impurities.Item(iAnion_Index).Component.Charge) / 1000.0#
            End If
            ' Fluoride appears twice in the product because each CaF2 unit carries two fluoride
            ' ions, so doubling the fluoride quadruples the percent saturation.
            oS.Equiv_Conc.Value = dCation * dAnion * dAnion / (oS.Concentration.Value * dKsp) * 100.0#
        Else
            oS.Concentration.Value = 0.0#
            oS.Equiv_Conc.Value = 0.0#
        End If
        oW.SaturatedChems.Add(oS, CStr(oS.ID), "cROSAProjItem:CalcSaturation")
        'SiO2
        oS = New cSolute
        oS.Component.Charge = 0
        oS.Component.C_Name = "SiO2 (% Saturation)"
        oS.Component.Short_Name = "SiO2"
        oS.ID = 5
        oSpSalt = mvarSpareSalts.Item("CaSO4")
        If oSpSalt Is Nothing Then
            oSpSalt = mvarSpareSalts.Item("default")
        End If
        dKsp = oSpSalt.SafetyFactor
        'Calculate solubility
        'Modified 5/17/2005
        If oW.Temperature.Unit_Index <= 1 Then
            oS.Concentration.Value = 75 + oW.Temperature.Value * 2
        ElseIf oW.Temperature.Unit_Index = 2 Then '(Temp[F]:32 to 122)
            oS.Concentration.Value = 75 + (oW.Temperature.Value - 32) * 5 / 9 * 2
        End If
        ' Outside pH 7 to 7.8 the limit is scaled by a pH factor; at pH 6 the factor is −0.1232×6
        ' + 1.8634 = 1.1242, so a limit of 125 becomes about 140.5.
        If oW.pH < 7 Then
            oS.Concentration.Value = oS.Concentration.Value * (-0.1232 * oW.pH + 1.8634)
        ElseIf oW.pH > 7.8 Then
            oS.Concentration.Value = oS.Concentration.Value * 0.0087 * System.Math.Exp(0.6042 * oW.pH)
        End If
        If oS.Concentration.Value > 0 Then
            dCation = 0
            iCation_Index = oW.fdSoluteIndex("SiO2")
            If iCation_Index > 0 Then
                ' Silica is compared by its mass concentration directly, without the charge or
                ' 1000 division used for the ionic salts.
                dCation = oW.Impurities.Item(iCation_Index).Concentration.Value
            End If
            oS.Equiv_Conc.Value = dCation / (oS.Concentration.Value * dKsp) * 100.0#
        End If
        oW.SaturatedChems.Add(oS, CStr(oS.ID), "cROSAProjItem:CalcSaturation")
        'Mg(OH)2
        dA_KSP = 0
        dB_KSP = 0
        dC_KSP = 0.000000000012
        oS = New cSolute
        oS.Component.Charge = 0
        oS.Component.C_Name = "Mg(OH)2 (% Saturation)"
        oS.Component.Short_Name = "Mg(OH)2"
        oS.ID = 6
        ' Only a dedicated Mg(OH)2 entry replaces the hard-coded A, B and C coefficients; when the
        ' "default" entry is used it supplies just the safety factor.
        oSpSalt = mvarSpareSalts.Item("Mg(OH)2")
        If oSpSalt Is Nothing Then
            oSpSalt = mvarSpareSalts.Item("default")
        Else
            dA_KSP = oSpSalt.A_KSP
            dB_KSP = oSpSalt.B_KSP
            dC_KSP = oSpSalt.C_KSP
        End If
        dKsp = oSpSalt.SafetyFactor
        'Caculate the solubility product from Ionic strength based
        dChartIS = oW.IonStrength
        oS.Concentration.Value = dA_KSP * dChartIS * dChartIS + dB_KSP * dChartIS + dC_KSP
        If oS.Concentration.Value > 0 Then
            dCation = 0
            iCation_Index = oW.fdSoluteIndex("Mg")
            If iCation_Index > 0 Then
                dCation = oW.Impurities.Item(iCation_Index).Equiv_Conc.Value / oW.Impurities.Item(iCation_Index).Component.Charge / 1000.0#
            End If
            iAnion_Index = oW.fdSoluteIndex("OH")
            ' Hydroxide comes from pH, not from an OH solute: at pH 9 it is 10^(9−14) = 0.00001,
            ' and it is squared in the product below.
            dAnion = 10 ^ (oW.pH - 14)
            oS.Equiv_Conc.Value = dCation * dAnion * dAnion / (oS.Concentration.Value * dKsp) * 100.0#
        Else
            oS.Concentration.Value = 0.0#
            oS.Equiv_Conc.Value = 0.0#
        End If
        oW.SaturatedChems.Add(oS, CStr(oS.ID), "cROSAProjItem:CalcSaturation")

        Exit Sub
eh:
        Call EH.LogError(Err, "cROSAProjItem:CalcSaturation")
    End Sub
    ''' <summary>
    ''' Returns a Stiff-Davis style value for the chosen water: the given pH minus a calcium term, a
    ''' bicarbonate term and an ionic-strength and temperature term. temp and pH come from the
    ''' caller, not from the water.
    ''' </summary>
    Public Function CalStiffDavis(ByVal ut As Wtyp, ByVal temp As Double, ByVal pH As Single, Optional ByRef o As cWater = Nothing) As Double
        '3/19/2003
        '[H+] + [Ca2+] = [OH-] + [HCO3-] + 2 [CO3-] + 0.8 [SO4-]
        'SI = pH - (PHc - PHt)
        'Parameter                  Formula
        'pHc                        F (Ca++, HCO3-, TDS, T)
        '[Ca++]+ (mg/L as CaCO3)>40 (2.5 [Ca++] - pCa++)
        'HCO3- + (mg/L as CaCO3)>0  (0.82 [HCO3-] - pHCO3-)
        'PH = pC + pa
        '[Ca++] mg/L is a mass concentration
        '[Ca++] mg/L as CaCO3 = 2.5 [Ca++]
        'so at the pH difference between the sample (pHs) and the equilibrium
        'pHt will be zero.
        Dim dCa As Double
        Dim dDH As Double
        Dim dHCO3 As Double
        Dim dIS As Double
        Dim iCa_Index As Short
        Dim iHCO3_Index As Short
        On Error GoTo eh
        Dim oDW As cWater
        ' WFeed, WAdjust and WReject read the stored waters; any other value falls through to the
        ' optional argument o.
        Select Case ut
            Case Wtyp.WFeed
                oDW = mvarWaterFed
            Case Wtyp.WAdjust
                oDW = mvarFed_Adjusted
            Case Wtyp.WReject
                oDW = mvarFed_Rejected
            Case Else
                oDW = o
        End Select
        ' The result stays 0 when the water is missing or when either Ca or HCO3 is absent or not
        ' positive.
        dDH = 0
        If Not (oDW Is Nothing) Then
            dIS = oDW.IonStrength
            'Modified 6/5/2006
            iCa_Index = oDW.fdSoluteIndex("Ca")
            If iCa_Index > 0 Then
                dCa = oDW.Impurities.Item(iCa_Index).Concentration.Value
            End If
            iHCO3_Index = oDW.fdSoluteIndex("HCO3")
            If iHCO3_Index > 0 Then
                dHCO3 = oDW.Impurities.Item(iHCO3_Index).Concentration.Value
            End If
            ' Both concentrations must be positive because their logarithms are taken below.
            If dCa > 0.0# And dHCO3 > 0.0# Then
                If dIS < 0.5 Then
                    ' Each logarithm is taken in base 10 as Log(x)/Log(10). For example, Ca of 100
                    ' gives 5 − log10(250) ≈ 2.602. The third term switches form at ionic
                    ' strengths of 0.5 and 1.1; the last band is linear in ionic strength and
                    ' needs no logarithm of it.
                    dDH = pH - (5 - System.Math.Log(dCa * 2.5) / System.Math.Log(10)) - (4.69897 - System.Math.Log(dHCO3 * 0.82) / System.Math.Log(10)) - (3.9075 + 0.925 * System.Math.Log(dIS) / System.Math.Log(10) - 0.0192 * temp)
                ElseIf dIS < 1.1 Then
                    dDH = pH - (5 - System.Math.Log(dCa * 2.5) / System.Math.Log(10)) - (4.69897 - System.Math.Log(dHCO3 * 0.82) / System.Math.Log(10)) - (3.88 + 0.7788 * System.Math.Log(dIS) / System.Math.Log(10) - 0.0188 * temp)
                Else
                    dDH = pH - (5 - System.Math.Log(dCa * 2.5) / System.Math.Log(10)) - (4.69897 - System.Math.Log(dHCO3 * 0.82) / System.Math.Log(10)) - (3.9207 + 0.0495 * dIS - 0.0179 * temp)
                End If
            End If
        End If
        Return dDH
eh:
        Call EH.LogError(Err, "cROSAProjItem:CalStiffDavis")
    End Function
    Public Property EnterIons() As Boolean
        Get
            EnterIons = mvarEnterIons
        End Get
        Set(ByVal Value As Boolean)
            mvarEnterIons = Value
        End Set
    End Property
    Public Property ScalingRecovery() As Double
        Get
            ScalingRecovery = mvarScalingRecovery
        End Get
        Set(ByVal Value As Double)
            mvarScalingRecovery = Value
        End Set
    End Property
    Public Property ResultFileName() As String
        Get
            ResultFileName = mvarFileName
        End Get
        Set(ByVal Value As String)
            mvarFileName = Value
        End Set
    End Property
    Public Property ResultOverviewFileName() As String
        Get
            ResultOverviewFileName = mvarResultOverviewFileName
        End Get
        Set(ByVal Value As String)
            mvarResultOverviewFileName = Value
        End Set
    End Property

    Public Property ScalingMembrane() As Short
        Get
            ScalingMembrane = mvarScalingMembrane
        End Get
        Set(ByVal Value As Short)
            mvarScalingMembrane = Value
        End Set
    End Property

    Public Property ScalingAcidWater() As Boolean
        Get
            ScalingAcidWater = mvarScalingAcidWater
        End Get
        Set(ByVal Value As Boolean)
            mvarScalingAcidWater = Value
        End Set
    End Property
    Public Property SmallCommercial() As Short
        Get
            SmallCommercial = mvarSmallCommercial
        End Get
        Set(ByVal Value As Short)
            mvarSmallCommercial = Value
        End Set
    End Property
    Public Property ScalingType() As Short
        Get
            ScalingType = mvarScalingType
        End Get
        Set(ByVal Value As Short)
            mvarScalingType = Value
        End Set
    End Property
    ''' <summary>
    ''' A new cQty is created on first read, so the getter never returns Nothing unless Nothing was
    ''' assigned and the getter then replaces it.
    ''' </summary>
    Public Property AcidAdded() As cQty
        Get
            If mvarAcidAdded Is Nothing Then
                mvarAcidAdded = New cQty
            End If
            AcidAdded = mvarAcidAdded
        End Get
        Set(ByVal Value As cQty)
            mvarAcidAdded = Value
        End Set
    End Property

    ''' <summary>
    ''' A new cDesc is created on first read when none is set.
    ''' </summary>
    Public Property Dosing_Chem() As cDesc
        Get
            If mvarDosing_Chem Is Nothing Then
                mvarDosing_Chem = New cDesc
            End If
            Dosing_Chem = mvarDosing_Chem
        End Get
        Set(ByVal Value As cDesc)
            mvarDosing_Chem = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter replaces the instance; the calculation methods write to the field directly, so a
    ''' water obtained earlier from the getter may no longer be the stored one after
    ''' CalcIPRejectFromIons runs.
    ''' </summary>
    Public Property Fed_Rejected() As cWater
        Get
            Fed_Rejected = mvarFed_Rejected
        End Get
        Set(ByVal Value As cWater)
            mvarFed_Rejected = Value
        End Set
    End Property
    Public Property Fed_Adjusted() As cWater
        Get
            Fed_Adjusted = mvarFed_Adjusted
        End Get
        Set(ByVal Value As cWater)
            mvarFed_Adjusted = Value
        End Set
    End Property
    Public Property Note() As String
        Get
            Note = mvarNote
        End Get
        Set(ByVal Value As String)
            mvarNote = Value
        End Set
    End Property

    ''' <summary>
    ''' A new cDesc is created on first read when none is set.
    ''' </summary>
    Public Property Balance_Chem() As cDesc
        Get
            If mvarBalance_Chem Is Nothing Then
                mvarBalance_Chem = New cDesc
            End If
            Balance_Chem = mvarBalance_Chem
        End Get
        Set(ByVal Value As cDesc)
            mvarBalance_Chem = Value
        End Set
    End Property
    ''' <summary>
    ''' The system tree of passes, stages, pressure vessels and elements that HasZeroFlux walks.
    ''' </summary>
    Public Property RO_System() As cROSASys
        Get
            RO_System = mvarSys
        End Get
        Set(ByVal Value As cROSASys)
            mvarSys = Value
        End Set
    End Property
    Public Property WaterFed() As cWater
        Get
            WaterFed = mvarWaterFed
        End Get
        Set(ByVal Value As cWater)
            mvarWaterFed = Value
        End Set
    End Property

    Public Property WaterFeeds() As colStream
        Get
            WaterFeeds = mvarWaterFeeds
        End Get
        Set(ByVal Value As colStream)
            mvarWaterFeeds = Value
        End Set
    End Property
    Public Property Parent_ID() As Integer
        Get
            Parent_ID = mvarParent_ID
        End Get
        Set(ByVal Value As Integer)
            mvarParent_ID = Value
        End Set
    End Property
    Public Property ItemNum() As Integer
        Get
            ItemNum = mvarItemNum
        End Get
        Set(ByVal Value As Integer)
            mvarItemNum = Value
        End Set
    End Property

    ''' <summary>
    ''' A new collection is created on first read through this property.
    ''' </summary>
    Public Property SpareSalts() As colSpareSalts
        Get
            If mvarSpareSalts Is Nothing Then
                mvarSpareSalts = New colSpareSalts
            End If
            SpareSalts = mvarSpareSalts
        End Get
        Set(ByVal Value As colSpareSalts)
            mvarSpareSalts = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the largest FeedNum among the feed streams, or 0 when there are no feeds or none has
    ''' a positive FeedNum, since the running maximum starts at 0.
    ''' </summary>
    Public Function MaxFeedNum() As Short
        Dim bCount As Short
        Dim in_Counter As Short
        If Not (mvarWaterFeeds Is Nothing) Then
            For in_Counter = mvarWaterFeeds.Count To 1 Step -1
                If bCount < mvarWaterFeeds.Item(in_Counter).FeedNum Then bCount = mvarWaterFeeds.Item(in_Counter).FeedNum
            Next in_Counter
        End If
        MaxFeedNum = bCount
    End Function
    ''' <summary>
    ''' Makes the adjusted feed a full copy of the blended feed, including its impurities and a
    ''' recomputed equivalent concentration.
    ''' </summary>
    Public Sub IniAdjustFeed()
        If Not (mvarWaterFed Is Nothing) Then
            Call CpWaterData(mvarWaterFed, mvarFed_Adjusted)
        End If
    End Sub
    ''' <summary>
    ''' Clears the scalar chemistry fields of oW but leaves its impurities in place, and sets
    ''' Solute_Count to their current number.
    ''' </summary>
    Public Sub ResetWaterData(ByRef oW As cWater)
        oW.Feeding_Fraction = 0
        oW.FeedNum = 0
        oW.Equi_CO2 = 0
        oW.pH = 0
        oW.Lsi = 0
        oW.IonStrength = 0
        oW.Solute_Count = oW.Impurities.Count
        oW.Water_Type = ""
    End Sub
    ''' <summary>
    ''' Rebuilds oTarget's impurity list from oSrc's components, keyed by position ("1", "2", ...).
    ''' Concentrations are not copied.
    ''' </summary>
    Public Sub AssignComponent(ByRef oSrc As cWater, ByRef oTarget As cWater)
        'Modified 3/11/2004
        Dim iiSrc As Short
        Dim iiTarget As Short
        Dim oS As cSolute
        On Error GoTo eh
        ' oTarget is ByRef, so a water created here is returned to the caller.
        If oTarget Is Nothing Then
            oTarget = New cWater("cROSAProjItem:AssignComponent")
        End If
        'Remove the Current chem
        For iiTarget = oTarget.Impurities.Count To 1 Step -1
            oTarget.Impurities.Remove(iiTarget)
        Next iiTarget
        For iiSrc = 1 To oSrc.Impurities.Count
            oS = oSrc.Impurities.Solute
            oS.Component = oSrc.Impurities.Item(iiSrc).Component
            oTarget.Impurities.Add(oS, CStr(iiSrc), "cROSAProjItem:AssignComponent")
        Next iiSrc
        Exit Sub
eh:
        Call EH.LogError(Err, "cROSAProjItem:AssignComponent")
    End Sub

    ''' <summary>
    ''' Copies scalar fields, flow, pressure, TDS and temperature from oSrc into an existing
    ''' oTarget, then rebuilds its impurities as new solutes keyed by Component.ID and recomputes
    ''' equivalent concentrations. When oTarget is Nothing the method returns without doing
    ''' anything.
    ''' </summary>
    Public Sub CpWaterData(ByRef oSrc As cWater, ByRef oTarget As cWater, Optional ByVal cpBalanced As Boolean = False)
        Dim iiSrc As Short
        Dim iiTarget As Short
        Dim oS As cSolute
        On Error GoTo eh
        If oTarget Is Nothing Then
            Exit Sub
        End If
        oTarget.Feeding_Fraction = oSrc.Feeding_Fraction
        oTarget.FeedNum = oSrc.FeedNum
        oTarget.Flow.CV = oSrc.Flow.CV
        oTarget.Flow.ID = oSrc.Flow.ID
        oTarget.Flow.Unit = oSrc.Flow.Unit
        oTarget.Flow.Unit_Index = oSrc.Flow.Unit_Index
        oTarget.Flow.Value = oSrc.Flow.Value
        oTarget.Equi_CO2 = oSrc.Equi_CO2
        oTarget.ID = oSrc.ID
        oTarget.pH = oSrc.pH
        oTarget.Lsi = oSrc.Lsi
        oTarget.IonStrength = oSrc.IonStrength
        oTarget.StiffDavis = oSrc.StiffDavis
        oTarget.Pressure.Value = oSrc.Pressure.Value
        oTarget.Pressure.Unit = oSrc.Pressure.Unit
        oTarget.Pressure.Unit_Index = oSrc.Pressure.Unit_Index
        ' Saturation entries are appended to whatever oTarget already holds; the same solute
        ' objects are added, not new ones.
        For iiSrc = 1 To oSrc.SaturatedChems.Count
            oS = oSrc.SaturatedChems.Item(iiSrc)
            oTarget.SaturatedChems.Add(oS, CStr(iiSrc), "cRosaProjItem:CpWaterData")
        Next iiSrc
        oTarget.Solute_Count = oSrc.Solute_Count
        oTarget.TDS.Value = oSrc.TDS.Value
        oTarget.TDS.Unit = oSrc.TDS.Unit
        oTarget.TDS.Unit_Index = oSrc.TDS.Unit_Index
        oTarget.Temperature.ID = oSrc.Temperature.ID
        oTarget.Temperature.Unit = oSrc.Temperature.Unit
        oTarget.Temperature.Unit_Index = oSrc.Temperature.Unit_Index
        oTarget.Temperature.Value = oSrc.Temperature.Value
        oTarget.Water_Type = oSrc.Water_Type
        'Remove the Current chem
        For iiTarget = oTarget.Impurities.Count To 1 Step -1
            oTarget.Impurities.Remove(iiTarget)
        Next iiTarget
        For iiSrc = 1 To oSrc.Impurities.Count
            'Modified 7/3/2008
            oS = New cSolute
            oS.Balance_Conc.Value = oSrc.Impurities.Item(iiSrc).Balance_Conc.Value
            ' With cpBalanced set, each copy's Concentration takes the source's Balance_Conc, so
            ' the target starts from the balanced values; Balance_Conc itself is copied either
            ' way.
            If cpBalanced = False Then
                oS.Concentration.Value = oSrc.Impurities.Item(iiSrc).Concentration.Value
            Else
                oS.Concentration.Value = oSrc.Impurities.Item(iiSrc).Balance_Conc.Value
            End If
            oS.CACO3_Factor = oSrc.Impurities.Item(iiSrc).CACO3_Factor
            oS.Equiv_Conc.Value = oSrc.Impurities.Item(iiSrc).Equiv_Conc.Value
            oS.Component = oSrc.Impurities.Item(iiSrc).Component
            oS.Ion_Strength_Factor = oSrc.Impurities.Item(iiSrc).Ion_Strength_Factor
            oS.Component.DataEntry = oSrc.Impurities.Item(iiSrc).Component.DataEntry
            'End 7/3/2008
            oTarget.Impurities.Add(oS, CStr(oS.Component.ID), "cRosaProjItem:CpWaterData")
        Next iiSrc
        ' Equivalent concentrations are recomputed from the copied values rather than trusted from
        ' the source.
        oTarget.CalEquivConc()
        Exit Sub
eh:
        Call EH.LogError(Err, "cROSAProjItem:CpWaterData")
    End Sub
    ''' <summary>
    ''' Builds Fed_Rejected as a fresh copy of WaterFed, then scales selected concentrations by the
    ''' factor Mf. SO4 takes Fed_Adjusted's values × Mf; the other matched ions scale their own
    ''' Balance_Conc. The pH is shifted by log10(Mf) and Lsi is set from dLsi. Nothing happens when
    ''' WaterFed has no impurities.
    ''' </summary>
    Public Sub CalcIPRejectFromIons(ByVal Mf As Double, ByVal dLsi As Double)
        Dim bTrans As Boolean
        Dim ii As Short
        Dim iiS As Short
        Dim iSt As Short
        Dim sTrans() As String = New String(4) {}
        On Error GoTo eh
        sTrans(0) = "Ba"
        sTrans(1) = "Ca"
        sTrans(2) = "Sr"
        sTrans(3) = "F"
        sTrans(4) = "SiO2"
        If Me.WaterFed.Impurities.Count > 0 Then
            ' A new instance replaces the field, so any earlier reference to Fed_Rejected is left
            ' unchanged.
            mvarFed_Rejected = New cWater("cRosaProjItem:CalcIPRejectFromIons")
            Call CpWaterData(Me.WaterFed, Fed_Rejected)
            ' The SO4 index is found in Fed_Adjusted and reused on Fed_Rejected, which assumes
            ' both waters list their solutes in the same order.
            iiS = Fed_Adjusted.fdSoluteIndex("SO4")
            'Beginning 7/3/2008
            If iiS > 0 Then
                Fed_Rejected.Impurities.Item(iiS).Balance_Conc.Value = Fed_Adjusted.Impurities.Item(iiS).Balance_Conc.Value * Mf
                Fed_Rejected.Impurities.Item(iiS).Concentration.Value = Fed_Adjusted.Impurities.Item(iiS).Concentration.Value * Mf
            End If
            For ii = 1 To mvarFed_Rejected.Impurities.Count
                bTrans = False
                ' Matching is a case-insensitive substring test on Short_Name, so any name
                ' containing "Ba", "Ca", "Sr", "F" or "SiO2" is scaled.
                For iSt = LBound(sTrans, 1) To UBound(sTrans, 1)
                    If InStr(1, mvarFed_Rejected.Impurities.Item(ii).Component.Short_Name, sTrans(iSt), CompareMethod.Text) > 0 Then
                        bTrans = True
                        Exit For
                    End If
                Next iSt
                If bTrans = True Then
                    If System.Math.Abs(mvarFed_Rejected.Impurities.Item(ii).Component.Charge) <> 0 Then
                        mvarFed_Rejected.Impurities.Item(ii).Balance_Conc.Value = mvarFed_Rejected.Impurities.Item(ii).Balance_Conc.Value * Mf
                    Else
                        mvarFed_Rejected.Impurities.Item(ii).Balance_Conc.Value = mvarFed_Rejected.Impurities.Item(ii).Balance_Conc.Value * Mf
                    End If
                End If
            Next ii
            mvarFed_Rejected.CalEquivConc()
            ' The pH rises by log10(Mf): with Mf = 4 it goes up by about 0.602, for example from
            ' 7.0 to 7.6.
            mvarFed_Rejected.pH = Fed_Adjusted.pH + System.Math.Log(Mf) / System.Math.Log(10)
            mvarFed_Rejected.Lsi = dLsi
        End If
        Exit Sub
eh:
        Call EH.LogError(Err, "cROSAProjItem:CalcIPRejectFromIons")
    End Sub

    ''' <summary>
    ''' Scales every impurity of the adjusted feed by Mf into Fed_Rejected, along with TDS, and
    ''' raises the pH by log10(Mf); Equi_CO2 is carried over unscaled.
    ''' </summary>
    Public Sub CalcIPRejectFromAdj(ByVal Mf As Double)
        Dim ii As Short
        On Error GoTo eh
        ' Mf must be positive because its logarithm is taken for the pH shift.
        If Not (mvarFed_Adjusted Is Nothing) And Mf > 0 Then
            ' An existing Fed_Rejected is reused as is, so its impurity list must match
            ' Fed_Adjusted's order, since values are copied by index below.
            If mvarFed_Rejected Is Nothing Then
                mvarFed_Rejected = New cWater("cRosaProjItem:CalcIPRejectFromAdj")
                Call CpWaterData(mvarFed_Adjusted, mvarFed_Rejected)
            End If
            For ii = 1 To mvarFed_Rejected.Impurities.Count
                mvarFed_Rejected.Impurities.Item(ii).Balance_Conc.Value = mvarFed_Adjusted.Impurities.Item(ii).Balance_Conc.Value * Mf
                mvarFed_Rejected.Impurities.Item(ii).Concentration.Value = mvarFed_Adjusted.Impurities.Item(ii).Concentration.Value * Mf
            Next ii
            mvarFed_Rejected.pH = mvarFed_Adjusted.pH + System.Math.Log(Mf) / System.Math.Log(10)
            mvarFed_Rejected.TDS.Value = mvarFed_Adjusted.TDS.Value * Mf
            mvarFed_Rejected.Equi_CO2 = mvarFed_Adjusted.Equi_CO2
            mvarFed_Rejected.CalEquivConc()
        End If
        Exit Sub
eh:
        Call EH.LogError(Err, "cROSAProjItem:CalcIPRejectFromAdj")
    End Sub
    ''' <summary>
    ''' Rebuilds WaterFed from the feed streams. A single feed is copied directly. Several feeds are
    ''' blended by Feeding_Fraction: concentrations, [H+], [OH-] and temperature are summed, the pH
    ''' is solved from the water equilibrium, and the result is rebalanced. The sFrom argument is
    ''' not read.
    ''' </summary>
    Public Sub CalWaterMixture(ByVal sFrom As String)
        Dim ii As Short
        Dim iJ As Short
        Dim dBalanceConc As Double
        Dim dSoluteConc As Double
        Dim dH As Double
        Dim dOH As Double
        Dim dIonConc() As Double = New Double(18) {}
        Dim dTemperature As Double
        Dim iFI_MXFeed As Short
        Dim iiP As Short 'Point to the imurties of the index of the feed stream which posses maximum imprities
        Dim iP As Short
        Dim iT As Short
        Dim oW As cWater
        Dim oS As cSolute
        Dim oSoluteT() As cSolute
        On Error GoTo eh
        ' The existing impurities of WaterFed are cleared, or a new water is created, before
        ' anything is added.
        If Not (mvarWaterFeeds Is Nothing) Then
            If Not (mvarWaterFed Is Nothing) Then
                For ii = mvarWaterFed.Impurities.Count To 1 Step -1
                    mvarWaterFed.Impurities.Remove(ii)
                Next ii
            Else
                mvarWaterFed = New cWater("cROSAProjItem:CalWaterMixture")
            End If
            ' With exactly one feed its impurities are copied as new solutes keyed by position,
            ' and only the pH is taken from it; the method returns before the temperature, OH and
            ' Rebalance steps used for blends.
            If mvarWaterFeeds.Count = 1 Then 'The only stream which is Wtype.Wfeed
                For ii = 1 To mvarWaterFeeds.Item(1).Impurities.Count
                    oS = New cSolute
                    oS.Balance_Conc.Value = mvarWaterFeeds.Item(1).Impurities.Item(ii).Balance_Conc.Value
                    oS.Concentration.Value = mvarWaterFeeds.Item(1).Impurities.Item(ii).Concentration.Value
                    oS.CACO3_Factor = mvarWaterFeeds.Item(1).Impurities.Item(ii).CACO3_Factor
                    oS.Equiv_Conc.Value = mvarWaterFeeds.Item(1).Impurities.Item(ii).Equiv_Conc.Value
                    oS.Component = mvarWaterFeeds.Item(1).Impurities.Item(ii).Component
                    oS.Ion_Strength_Factor = mvarWaterFeeds.Item(1).Impurities.Item(ii).Ion_Strength_Factor
                    mvarWaterFed.Impurities.Add(oS, CStr(ii), "cROSAProjItem:CalWaterMixture")
                    'Threre will be only one feed
                    mvarWaterFed.pH = mvarWaterFeeds.Item(1).pH
                Next ii
                Exit Sub
            End If
            'Second feed
            'Modified 2/21/2003
            For iT = 1 To mvarWaterFeeds.Count
                ' The feed with the most impurities is remembered in iiP, and its solute list
                ' later seeds the slots of the blend.
                If iFI_MXFeed < mvarWaterFeeds.Item(iT).Impurities.Count Then
                    iFI_MXFeed = mvarWaterFeeds.Item(iT).Impurities.Count
                    iiP = iT
                End If
                If mvarWaterFeeds.Item(iT).Impurities.Count > 0 Then
                    ' Each non-empty feed has its carbonates balanced before its concentrations
                    ' are summed, so the blend uses balanced values.
                    Call mvarWaterFeeds.Item(iT).BalanceCarbonates("cRosaProjItem:CalWaterMixture")
                End If
            Next iT

            If iFI_MXFeed > 0 Then
                ' ReDim gives indices 0 to iFI_MXFeed; only 1 and above are used. When no feed has
                ' impurities the array stays unallocated and the slot loops do not run.
                ReDim oSoluteT(iFI_MXFeed)
            End If

            ' Slots are pre-filled with the components of the largest feed, so a matching
            ' Component.ID finds its slot regardless of the order of the other feeds.
            For ii = 1 To iFI_MXFeed
                oSoluteT(ii) = New cSolute
                oSoluteT(ii).Component = mvarWaterFeeds.Item(iiP).Impurities.Item(ii).Component
            Next ii
            dH = 0
            dOH = 0
            dTemperature = 0
            For iP = 1 To mvarWaterFeeds.Count
                oW = mvarWaterFeeds.Item(iP)
                ' dH sums fraction-weighted [H+], dOH sums fraction-weighted [OH-], and dTemperature
                ' sums fraction-weighted temperature. The temperature is a weighted mean only when
                ' the fractions add up to 1.
                dH += 10 ^ -(oW.pH) * oW.Feeding_Fraction
                dOH += (10 ^ (oW.pH - 14)) * oW.Feeding_Fraction
                dTemperature += oW.Temperature.Value * oW.Feeding_Fraction
                For iJ = 1 To oW.Impurities.Count
                    oS = oW.Impurities.Item(iJ)
                    For ii = 1 To iFI_MXFeed
                        ' A slot with a positive ID accumulates a matching solute; a slot with ID
                        ' 0 or less is taken over by the current solute. In both cases the inner
                        ' loop stops after the first hit.
                        If oSoluteT(ii).Component.ID > 0 Then
                            If oSoluteT(ii).Component.ID = oS.Component.ID Then
                                dSoluteConc = oSoluteT(ii).Concentration.Value + oS.Concentration.Value * oW.Feeding_Fraction
                                oSoluteT(ii).Concentration.Value = dSoluteConc
                                dBalanceConc = oSoluteT(ii).Balance_Conc.Value + oS.Balance_Conc.Value * oW.Feeding_Fraction
                                oSoluteT(ii).Balance_Conc.Value = dBalanceConc
                                Exit For
                            End If
                        Else
                            oSoluteT(ii) = New cSolute
                            oSoluteT(ii).Component = oS.Component
                            oSoluteT(ii).CACO3_Factor = oS.CACO3_Factor
                            oSoluteT(ii).Ion_Strength_Factor = oS.Ion_Strength_Factor
                            dSoluteConc = oS.Concentration.Value * oW.Feeding_Fraction
                            oSoluteT(ii).Concentration.Value = dSoluteConc
                            dBalanceConc = oS.Balance_Conc.Value * oW.Feeding_Fraction
                            oSoluteT(ii).Balance_Conc.Value = dBalanceConc
                            Exit For
                        End If
                    Next ii
                Next iJ
            Next iP
            Dim dConcDiff As Double
            dConcDiff = dOH - dH
            ' The combined [H+] is the positive root of h² + (dOH − dH)·h − 1e-14 = 0, so that h −
            ' 1e-14/h equals the net acid. For two feeds at pH 7, each with fraction 0.5, the
            ' difference is 0, h = √(4e-14)/2 = 1e-7, and the pH is 7.
            dH = (-dConcDiff + System.Math.Sqrt(dConcDiff * dConcDiff + 0.00000000000004)) / 2
            dOH = 0.00000000000001 / dH
            mvarWaterFed.pH = -System.Math.Log(dH) / System.Math.Log(10)
            mvarWaterFed.Temperature.Value = dTemperature
            ' Only slots with a positive component ID become impurities of WaterFed, keyed by that
            ' ID.
            For ii = 1 To iFI_MXFeed
                If oSoluteT(ii).Component.ID > 0 Then
                    mvarWaterFed.Impurities.Add(oSoluteT(ii), CStr(oSoluteT(ii).Component.ID), "cROSAProjItem:CalWaterMixture")
                End If
            Next ii
            ' An OH solute left at zero is filled from the blended pH: [OH-] × molecular weight ×
            ' 1000.
            iiP = mvarWaterFed.fdSoluteIndex("OH")
            If iiP > 0 Then
                If mvarWaterFed.Impurities.Item(iiP).Concentration.Value = 0 Then
                    If dH > dOH Then
                        mvarWaterFed.Impurities.Item(iiP).Concentration.Value = 10 ^ (mvarWaterFed.pH - 14) * (mvarWaterFed.Impurities.Item(iiP).Component.WM.Value * 1000)
                    Else
                        mvarWaterFed.Impurities.Item(iiP).Concentration.Value = dOH * mvarWaterFed.Impurities.Item(iiP).Component.WM.Value * 1000
                    End If
                End If
            End If

            'Modified 4/8/2008
            mvarWaterFed.TDS.Value = 0
            ' TDS is zeroed first so that Rebalance starts from the rebuilt solutes; an empty
            ' blend is left unbalanced.
            If mvarWaterFed.Impurities.Count > 0 Then mvarWaterFed.Rebalance()
        End If
        Exit Sub
eh:
        Call EH.LogError(Err, "cROSAProjItem:CalWaterMixture")
    End Sub

    ''' <summary>
    ''' Softens Fed_Adjusted by ion exchange: Ca and Mg are reduced to the residuals rmCa and rmMg,
    ''' Ba and Sr are removed completely, and the removed equivalents are added back as sodium.
    ''' Returns the sodium mass added. Each index lookup is used directly, so the adjusted feed is
    ''' expected to hold Ca, Mg, Ba, Sr and Na.
    ''' </summary>
    Public Function WaterSoftening(Optional ByVal rmCa As Double = 0, Optional ByVal rmMg As Double = 0) As Double
        Dim dC As Double
        Dim dS As Double
        Dim iSt As Short
        On Error GoTo eh
        ' An empty adjusted feed is first filled from WaterFed so there is something to soften.
        If Me.Fed_Adjusted.Impurities.Count = 0 Then
            Call CpWaterData(Me.WaterFed, Me.Fed_Adjusted)
        End If
        iSt = Me.Fed_Adjusted.fdSoluteIndex("Ca")
        ' A residual above the current level leaves the ion unchanged and counts nothing.
        ' Otherwise the removed mass is converted to equivalents: Ca 100 with rmCa 10, charge 2
        ' and WM 40.08 gives 90 × 2 / 40.08 ≈ 4.49.
        dS = Me.Fed_Adjusted.Impurities.Item(iSt).Concentration.Value - rmCa
        If dS < 0 Then
            dS = 0
        Else
            Me.Fed_Adjusted.Impurities.Item(iSt).Concentration.Value = rmCa
            dS = dS * System.Math.Abs(Me.Fed_Adjusted.Impurities.Item(iSt).Component.Charge) / Me.Fed_Adjusted.Impurities.Item(iSt).Component.WM.Value
        End If
        dC = dS
        iSt = Me.Fed_Adjusted.fdSoluteIndex("Mg")
        dS = Me.Fed_Adjusted.Impurities.Item(iSt).Concentration.Value - rmMg
        If dS < 0 Then
            dS = 0
        Else
            Me.Fed_Adjusted.Impurities.Item(iSt).Concentration.Value = rmMg
            dS = dS * System.Math.Abs(Me.Fed_Adjusted.Impurities.Item(iSt).Component.Charge) / Me.Fed_Adjusted.Impurities.Item(iSt).Component.WM.Value
        End If
        dC += dS
        ' Barium and strontium have no residual argument; their whole mass is converted to
        ' equivalents and their concentration is set to 0.
        iSt = Me.Fed_Adjusted.fdSoluteIndex("Ba")
        dS = Me.Fed_Adjusted.Impurities.Item(iSt).Concentration.Value * System.Math.Abs(Me.Fed_Adjusted.Impurities.Item(iSt).Component.Charge) / Me.Fed_Adjusted.Impurities.Item(iSt).Component.WM.Value
        dC += dS
        Me.Fed_Adjusted.Impurities.Item(iSt).Concentration.Value = 0
        iSt = Me.Fed_Adjusted.fdSoluteIndex("Sr")
        dS = Me.Fed_Adjusted.Impurities.Item(iSt).Concentration.Value * System.Math.Abs(Me.Fed_Adjusted.Impurities.Item(iSt).Component.Charge) / Me.Fed_Adjusted.Impurities.Item(iSt).Component.WM.Value
        dC += dS
        Me.Fed_Adjusted.Impurities.Item(iSt).Concentration.Value = 0
        iSt = Me.Fed_Adjusted.fdSoluteIndex("Na")
        ' The summed equivalents become sodium mass through Na's WM/charge: 4.49 equivalents ×
        ' 22.99 / 1 ≈ 103.3 added to Na.
        dC = dC * Me.Fed_Adjusted.Impurities.Item(iSt).Component.WM.Value / System.Math.Abs(Me.Fed_Adjusted.Impurities.Item(iSt).Component.Charge)
        Me.Fed_Adjusted.Impurities.Item(iSt).Concentration.Value = Me.Fed_Adjusted.Impurities.Item(iSt).Concentration.Value + dC
        WaterSoftening = dC

        ' After the sodium increase, the water is rebalanced using Na and Cl as the balancing
        ' ions, and then its equivalent concentrations are recomputed.
        Me.Fed_Adjusted.CalBalanceIonConc("Na", "Cl", "cRosaProjItem:WaterSoftening")
        Me.Fed_Adjusted.CalEquivConc()

        Exit Function
eh:
        Call EH.LogError(Err, "cROSAProjItem:WaterSoftening")
    End Function
    ''' <summary>
    ''' Writes the first 18 impurity concentrations of the feed, adjusted and rejected waters side
    ''' by side to RosaMain.LogFile, each with four decimals and followed by the solute's short
    ''' name.
    ''' </summary>
    Public Sub ListScalingStreams(ByVal sFrom As String)
        Dim iC As Short

        ' Nothing is logged unless all three waters have impurities.
        If mvarWaterFed.Impurities.Count = 0 Then Exit Sub
        If mvarFed_Adjusted.Impurities.Count = 0 Then Exit Sub
        If mvarFed_Rejected.Impurities.Count = 0 Then Exit Sub
        PrintLine(RosaMain.LogFile, "")
        PrintLine(RosaMain.LogFile, "Feed Streams state from " & sFrom)
        PrintLine(RosaMain.LogFile, "FEED", "ADJF", "REJF")
        ' Rows are read by the same index from each water, so the three lists are assumed to share
        ' solute order.
        For iC = 1 To 18
            PrintLine(RosaMain.LogFile, mvarWaterFed.Impurities.Item(iC).Concentration.Value.ToString("0.0000"), mvarFed_Adjusted.Impurities.Item(iC).Concentration.Value.ToString("0.0000"), mvarFed_Rejected.Impurities.Item(iC).Concentration.Value.ToString("0.0000"), mvarWaterFed.Impurities.Item(iC).Component.Short_Name)
        Next iC
        PrintLine(RosaMain.LogFile, "")
    End Sub
End Class
