Option Strict Off
Option Explicit On
''' <summary>
''' Methods that read the temperature treat it as degrees C and convert it from Fahrenheit when
''' Unit_Index is 2.
''' </summary>
Public Class cWater
    ''' <summary>
    ''' Signed mass added to the balancing ion by the last CalBalanceIonConc run: positive when an
    ''' anion was added, negative when a cation was added. Read through AddBalanceIon.
    ''' </summary>
    Private mdblAddedBalIons As Double
    ''' <summary>
    ''' Cached solute count. Solute_Count refills it from Impurities only while it is zero, so later
    ''' additions are not reflected until it is set back to 0 through the setter.
    ''' </summary>
    Dim mlngNumSolute As Integer
    Private mvarWarnings As Collection
    ''' <summary>
    ''' Solute list that the calculations walk by 1-based index. Short_Name lookups decide which
    ''' entry is CO3, HCO3, H2CO3, the borates or OH.
    ''' </summary>
    Private mvarImpurities As New colSolutes
    Private mvarSaturated As New colSolutes

    'local copy
    Private mvarWater_Type As String
    Private mvarWaterTypeID As Short = 1
    Private mvarPressure As cQty
    Private mvarFlow As cQty
    Private mvarTemperature As cQty
    ''' <summary>
    ''' Stored pH, 7.6 until set. Rebalance, AdjustpH and the calPH branch of CalcGasEquilibrium
    ''' overwrite it.
    ''' </summary>
    Private mvarPH As Double = 7.6
    Private mvarFeeding_Fraction As Single 'local copy
    Private mvarID As Short 'local copy
    ''' <summary>
    ''' Cached TDS. The TDS getter recomputes it from the solutes when it is Nothing or its Value is
    ''' 0, and ReCalcTDSonScale adjusts it in place.
    ''' </summary>
    Private mvarTDS As cQty 'local copy
    Private mvarFeedNum As Short = 1
    Private mvarTCations As Double
    Private mvarTAnions As Double
    Private mvarLSI As Double
    ''' <summary>
    ''' Written by ReCalcTDSonScale and by the calCOO branch of CalcGasEquilibrium, and added into
    ''' TotalCarbon on a Concentration ÷ WM basis.
    ''' </summary>
    Private mvarEqui_CO2 As Double
    ''' <summary>
    ''' Overwritten by every IonStrength Get, so the 0.0001 default and any value assigned through
    ''' Set last only until the next read.
    ''' </summary>
    Private mvarIonStrength As Double = 0.0001
    Private mvarStiffDavis As Double
    Private mvarOsmoticPressure As cQty
    Public MyOwner As String 'BB829
    ''' <summary>
    ''' Filled by TableInit with a reference table of 18 solutes; the calculations in this class
    ''' read Impurities, not this table.
    ''' </summary>
    Public dtImpurities As DataTable

    ''' <summary>
    ''' Records only the owner string passed in; collections come from field initializers, and
    ''' quantities are created lazily by the property getters.
    ''' </summary>
    Public Sub New(ByVal strOwner As String)
        MyOwner = strOwner
    End Sub

    ''' <summary>
    ''' Selects how CalBalancedConc derives concentrations. IonicConc and Ca_Factor rebalance from
    ''' Concentration, BalanceConc rebuilds Concentration from Equiv_Conc, and EquivConc has no
    ''' branch, so that call changes nothing.
    ''' </summary>
    Public Enum CalBase
        IonicConc = 0
        EquivConc = 1
        Ca_Factor = 2
        BalanceConc = 3
    End Enum

    ''' <summary>
    ''' Selects which quantity CalcGasEquilibrium solves for: pH, CO3, HCO3, or the H2CO3 term
    ''' (calCOO) that also sets Equi_CO2.
    ''' </summary>
    Public Enum CalEquilibrium
        calPH = 0
        calCO3 = 1
        calHCO3 = 2
        calCOO = 3
    End Enum

    'ri5.7.10 1109,1110,1112,1336
    Enum TypeCarbonate
        ''' <summary>
        ''' Selects which carbonate fraction priAlphaValue returns; H3CO3 selects the undissociated
        ''' fraction, H² over the common denominator.
        ''' </summary>
        CO3 = 0
        HCO3 = 1
        H3CO3 = 2
    End Enum

    ''' <summary>
    ''' A cached TDS of exactly 0 counts as not yet computed, so water whose solutes sum to 0 is
    ''' summed again on each read. The unit string priCalcTDSonSolutes fills in is not used here.
    ''' </summary>
    Public Property TDS() As cQty
        Get
            Dim strUnit As String
            'most of the time this is calculated based on concentrations of solutes
            If mvarTDS Is Nothing Then
                mvarTDS = New cQty
                mvarTDS.Value = priCalcTDSonSolutes(strUnit)
            Else
                If mvarTDS.Value = 0 Then
                    mvarTDS.Value = priCalcTDSonSolutes(strUnit)
                End If
            End If
            TDS = mvarTDS
        End Get
        Set(value As cQty)
            mvarTDS = value
        End Set
    End Property

    ''' <summary>
    ''' Zeroes all three concentration forms of every solute but keeps the solutes; cached TDS, pH
    ''' and Equi_CO2 keep their values.
    ''' </summary>
    Sub ResetWaterConc()
        For n As Short = 1 To Me.Impurities.Count
            Me.Impurities.Item(n).Concentration.Value = 0
            Me.Impurities.Item(n).Balance_Conc.Value = 0
            Me.Impurities.Item(n).Equiv_Conc.Value = 0
        Next
    End Sub


    ''' <summary>
    ''' Writes a trace line to LogFile, then sums z² × Balance_Conc ÷ WM ÷ 1,000,000 over solutes
    ''' with nonzero WM and scales the total by 29.22. For example, SO4 with z = -2, Balance_Conc 96
    ''' and WM 96 adds 4 × 96 ÷ 96 ÷ 1e6 = 4e-6 before scaling.
    ''' </summary>
    Public Function ISEquivNaClConcentration() As Double
        Dim C As Double
        Dim i As Short
        Dim s As cSolute
        Dim Im As Double
        PrintLine(LogFile, " cWater:ISEquivNaClConcentration")
        C = 0
        For i = 1 To mvarImpurities.Count
            s = mvarImpurities.Item(i)
            If s.Component.WM.Value <> 0 Then
                C = C + CShort(s.Component.Charge * s.Component.Charge) * s.Balance_Conc.Value / s.Component.WM.Value / 1000000.0#
            End If
            s = Nothing
        Next
        Im = C * 29.22
        ISEquivNaClConcentration = Im
    End Function

    ''' <summary>
    ''' Computes I = 0.5 × Σ(c × z²) with c in mol/L, derived from Concentration, WM and the current
    ''' TDS, skipping solutes with WM 0. Reading Me.TDS here may compute and cache TDS as a side
    ''' effect.
    ''' </summary>
    Private Function priCalcIonStrength() As Double
        Dim conc As Double  ' assuming concentration was done in mg/L.
        Dim dblI As Double
        Dim i As Short

        If Not mvarImpurities Is Nothing Then
            For i = 1 To mvarImpurities.Count
                If mvarImpurities.Item(i).Component.WM.Value <> 0 Then
                    'I = 0.5 * sum(C * Z^2), where C = concentration (molar) and Z = charge.
                    'Converting to Molar
                    conc = ((mvarImpurities.Item(i).Concentration.Value * 1000) / (mvarImpurities.Item(i).Component.WM.Value * (1000000.0# - Me.TDS.Value)))
                    ' Worked example: Ca at 40.08 mg/L with WM 40.08 and TDS 1000 gives c = 40080
                    ' ÷ (40.08 × 999000) ≈ 1.001e-3, adding 0.5 × 1.001e-3 × 4 ≈ 2.0e-3 to I.
                    dblI = dblI + ((0.5# * conc * mvarImpurities.Item(i).Component.Charge * mvarImpurities.Item(i).Component.Charge))
                End If
            Next
        End If
        priCalcIonStrength = dblI
    End Function

    ''' <summary>
    ''' Get recomputes from the solutes and stores the result each time, so a value assigned through
    ''' Set is replaced on the next read.
    ''' </summary>
    Public Property IonStrength() As Double
        'ri5.7.10 1105 for computing stiffness
        Get
            'most of the time this is calculated based on concentrations of solutes
            mvarIonStrength = priCalcIonStrength()
            IonStrength = mvarIonStrength
        End Get
        Set(value As Double)
            mvarIonStrength = value
        End Set
    End Property
    Public Property StiffDavis() As Double
        Get
            StiffDavis = mvarStiffDavis
        End Get
        Set(value As Double)
            mvarStiffDavis = value
        End Set
    End Property

    Public Property Equi_CO2() As Double
        Get
            Equi_CO2 = mvarEqui_CO2
        End Get
        Set(value As Double)
            mvarEqui_CO2 = value
        End Set
    End Property

    Public Property Lsi() As Double
        Get
            Lsi = mvarLSI
        End Get
        Set(value As Double)
            mvarLSI = value
        End Set
    End Property
    ''' <summary>
    ''' Recomputed on each read as Σ Concentration ÷ WM × z over positively charged solutes, and
    ''' also cached in mvarTCations. For example, Ca at 40.08 mg/L with WM 40.08 and z 2 contributes
    ''' 2.
    ''' </summary>
    Public ReadOnly Property TotalCations() As Double
        Get
            mvarTCations = priSumUnBalancedIons(True)
            TotalCations = mvarTCations

        End Get
    End Property
    ''' <summary>
    ''' Same sum over negatively charged solutes using |z|; Cl at 35.453 mg/L with WM 35.453
    ''' contributes 1.
    ''' </summary>
    Public ReadOnly Property TotalAnions() As Double
        Get
            mvarTAnions = priSumUnBalancedIons(False)
            TotalAnions = mvarTAnions

        End Get
    End Property

    ''' <summary>
    ''' Holds the mass added by the most recent CalBalanceIonConc that matched an ion, and 0 before
    ''' any has.
    ''' </summary>
    Public ReadOnly Property AddBalanceIon() As Double
        Get
            AddBalanceIon = mdblAddedBalIons
        End Get
    End Property

    Public Property FeedNum() As Short
        Get
            FeedNum = mvarFeedNum
        End Get
        Set(value As Short)
            mvarFeedNum = value

        End Set
    End Property
    Public Property ID() As Short
        Get
            ID = mvarID
        End Get
        Set(value As Short)
            mvarID = value

        End Set
    End Property

    Public Property WaterType_ID() As Short
        Get
            WaterType_ID = mvarWaterTypeID
        End Get
        Set(value As Short)
            mvarWaterTypeID = value
        End Set
    End Property

    Public Property Feeding_Fraction() As Single
        Get
            Feeding_Fraction = mvarFeeding_Fraction
        End Get

        Set(value As Single)
            mvarFeeding_Fraction = value
        End Set
    End Property
    Public Property Solute_Count() As Integer
        Get
            ' A count of 0 triggers a refresh from Impurities, so an empty list is counted again
            ' on every read.
            If mlngNumSolute = 0 Then
                If Not mvarImpurities Is Nothing Then
                    mlngNumSolute = mvarImpurities.Count
                End If
            End If
            Solute_Count = mlngNumSolute
        End Get
        Set(value As Integer)
            mlngNumSolute = value
        End Set
    End Property
    ''' <summary>
    ''' Plain stored value; setting it does not respeciate anything, so callers use CalOHonPH or
    ''' BalanceCarbonates to bring OH or the carbonates in line with a new pH.
    ''' </summary>
    Public Property pH() As Double
        Get
            pH = mvarPH
        End Get
        Set(value As Double)
            mvarPH = value
        End Set
    End Property

    ''' <summary>
    ''' Created empty on first read so callers can set Value and Unit_Index directly. pKaB,
    ''' Rebalance, BalanceCarbonates and the parameterless pKa functions read mvarTemperature
    ''' directly, so it must exist before they run.
    ''' </summary>
    Public Property Temperature() As cQty
        Get
            If mvarTemperature Is Nothing Then
                mvarTemperature = New cQty
            End If
            Temperature = mvarTemperature
        End Get
        Set(value As cQty)
            mvarTemperature = value
        End Set
    End Property

    Public Property Flow() As cQty
        Get
            If mvarFlow Is Nothing Then
                mvarFlow = New cQty
            End If
            Flow = mvarFlow
        End Get
        Set(value As cQty)
            mvarFlow = value
        End Set
    End Property

    Public Property Pressure() As cQty
        Get
            If mvarPressure Is Nothing Then
                mvarPressure = New cQty
            End If
            Pressure = mvarPressure
        End Get
        Set(value As cQty)
            mvarPressure = value
        End Set
    End Property

    Public Property Water_Type() As String
        Get
            Water_Type = mvarWater_Type
        End Get
        Set(value As String)
            mvarWater_Type = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the collection does not reset the cached solute count or the cached TDS.
    ''' </summary>
    Public Property Impurities() As colSolutes
        Get
            Impurities = mvarImpurities
        End Get
        Set(value As colSolutes)
            mvarImpurities = value
        End Set
    End Property

    Public Property SaturatedChems() As colSolutes
        Get
            SaturatedChems = mvarSaturated
        End Get
        Set(value As colSolutes)
            mvarSaturated = value
        End Set
    End Property
    Public Property Warnings() As Collection
        'These are warnings such as feed is saturated, feed is out of the validity range
        Get
            If mvarWarnings Is Nothing Then
                mvarWarnings = New Collection
            End If
            Warnings = mvarWarnings
        End Get
        Set(value As Collection)
            mvarWarnings = value
        End Set
    End Property
    ''' <summary>
    ''' Computed on each read through pKaB from the current temperature and solutes.
    ''' </summary>
    Public ReadOnly Property pKaBoricAcid() As Double
        Get
            pKaBoricAcid = pKaB()
        End Get
    End Property

    Public Property OsmoticPressure() As cQty
        Get
            If mvarOsmoticPressure Is Nothing Then
                mvarOsmoticPressure = New cQty
            End If
            OsmoticPressure = mvarOsmoticPressure
        End Get
        Set(value As cQty)
            mvarOsmoticPressure = value
        End Set
    End Property

    ''' <summary>
    ''' Net charge as cations minus anions in TotalCations units; a positive result means excess
    ''' positive charge. Also refreshes both cached totals.
    ''' </summary>
    Private Function priUnBalancedIons() As Double
        mvarTCations = priSumUnBalancedIons(True)
        mvarTAnions = priSumUnBalancedIons(False)

        priUnBalancedIons = mvarTCations - mvarTAnions
    End Function

    ''' <summary>
    ''' Sums Concentration ÷ WM × |z| over solutes of the chosen sign, so neutral solutes fall in
    ''' neither sum. It returns 0 when Impurities is Nothing, and 0 when an error is logged by the
    ''' handler.
    ''' </summary>
    Private Function priSumUnBalancedIons(ByVal blnCation As Boolean) As Double
        Dim dblCharge As Double
        On Error GoTo Err_Handler
        Dim i As Short

        If Not mvarImpurities Is Nothing Then
            For i = 1 To mvarImpurities.Count
                If blnCation Then
                    'Sum positive charges
                    If mvarImpurities.Item(i).Component.Charge > 0 Then _
                    dblCharge = dblCharge + mvarImpurities.Item(i).Concentration.Value / mvarImpurities.Item(i).Component.WM.Value * System.Math.Abs(mvarImpurities.Item(i).Component.Charge)
                Else
                    'sum negative charges
                    If mvarImpurities.Item(i).Component.Charge < 0 Then _
                    dblCharge = dblCharge + mvarImpurities.Item(i).Concentration.Value / mvarImpurities.Item(i).Component.WM.Value * System.Math.Abs(mvarImpurities.Item(i).Component.Charge)
                End If
            Next
            priSumUnBalancedIons = dblCharge
        End If
        Exit Function
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:priSumUnBalancedIons")
    End Function

    ''' <summary>
    ''' Charge-balances the water by adding mass to one named ion: the anion in sAnion when cations
    ''' exceed anions, otherwise the cation in sCat. Names compare case-insensitively after
    ''' trimming.
    ''' </summary>
    Public Sub CalBalanceIonConc(ByVal sCat As String, ByVal sAnion As String, ByVal sFrom As String)
        'user should specify which ions to balance the charge if needed
        'ri57 704, changed to not just consider Na+ or Cl-
        On Error GoTo Err_Handler
        Dim dblUnBalanced As Double
        Dim i As Short
        Dim sBalanceIon As String

        dblUnBalanced = priUnBalancedIons()

        ' A net of exactly 0 takes the cation branch, which then adds 0 mg/L.
        If dblUnBalanced > 0 Then 'positive charge
            'balance by anions
            sBalanceIon = UCase(Trim(sAnion))
        Else
            'balanced by cations
            sBalanceIon = UCase(Trim(sCat))
        End If

        ' Every solute's Balance_Conc restarts from its Concentration, so repeated calls do not
        ' pile up earlier balancing additions.
        For i = 1 To mvarImpurities.Count
            mvarImpurities.Item(i).Balance_Conc.Value = mvarImpurities.Item(i).Concentration.Value
            ' If no solute matches the name, Balance_Conc ends as a plain copy of Concentration
            ' and AddBalanceIon keeps its previous value.
            If UCase(Trim(mvarImpurities.Item(i).Component.Short_Name)) = sBalanceIon Then
                'add balance concentration
                dblUnBalanced = dblUnBalanced * mvarImpurities.Item(i).Component.WM.Value / Math.Abs(mvarImpurities.Item(i).Component.Charge)
                ' Converts the charge excess to mass of the chosen ion by × WM ÷ |z|; for example,
                ' an excess of 0.5 balanced with CL (WM 35.453, z -1) adds 17.73 mg/L. Taking the
                ' absolute value means Balance_Conc can only grow here.
                mvarImpurities.Item(i).Balance_Conc.Value = mvarImpurities.Item(i).Balance_Conc.Value + Math.Abs(dblUnBalanced)
                ' Keeps the sign, so an added cation is recorded as a negative amount.
                mdblAddedBalIons = dblUnBalanced '953
            End If
        Next
        Exit Sub
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:CalBalancedIonConc")
    End Sub

    ''' <summary>
    ''' Brings the three concentration forms into agreement, starting from the form uBase names;
    ''' nothing happens when Impurities is Nothing or uBase is EquivConc.
    ''' </summary>
    Public Function CalBalancedConc(ByVal uBase As CalBase, ByVal sCat As String, ByVal sAnion As String) As Boolean
        On Error GoTo Err_Handler
        Dim i As Short

        'adjust all concentrations based on balance concentrations
        'uBase tells which base is used
        If Not mvarImpurities Is Nothing Then
            Select Case uBase
                Case cWater.CalBase.IonicConc, cWater.CalBase.Ca_Factor
                    'balance the charge and recalculate all equivalent concentrations
                    CalBalanceIonConc(sCat, sAnion, "cWater:CalBalancedConc")
                    ' Must follow the balancing step because CalEquivConc reads the Balance_Conc
                    ' values that step writes.
                    CalEquivConc()
                Case cWater.CalBase.BalanceConc
                    For i = 1 To mvarImpurities.Count
                        ' Rebuilds Concentration by multiplying Equiv_Conc by CACO3_Factor when
                        ' the factor is nonzero, so a factor of 2.5 and Equiv_Conc 100 give 250.
                        ' Solutes with factor 0 copy Equiv_Conc unchanged.
                        If mvarImpurities.Item(i).CACO3_Factor <> 0 Then
                            'convert CaCO3 back to mg/L
                            mvarImpurities.Item(i).Concentration.Value = mvarImpurities.Item(i).Equiv_Conc.Value * mvarImpurities.Item(i).CACO3_Factor
                        Else
                            mvarImpurities.Item(i).Concentration.Value = mvarImpurities.Item(i).Equiv_Conc.Value
                        End If

                    Next
            End Select
        End If
        Exit Function
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:CalBalancedConc")
    End Function


    ''' <summary>
    ''' Returns K0 + b − pKa for boric acid, where pKa, K0 and the correction b are fitted
    ''' expressions in temperature and Im. dblTempK holds the Celsius value and TempK1 the Kelvin
    ''' value. On error the handler logs and the result is 0.
    ''' </summary>
    Private Function pKaB() As Double
        'calculate Temp effect on Ka of boric acid
        On Error GoTo Err_Handler
        Dim dblTempK As Double
        Dim pKa As Double
        Dim b As Double
        Dim i As Short
        Dim K0 As Double
        Dim deltaK0 As Double
        Dim Lamda As Double

        'first make sure Temp is in Deg C
        dblTempK = mvarTemperature.Value

        ' Unit_Index 2 is read as Fahrenheit and converted; any other index is used as degrees C.
        If mvarTemperature.Unit_Index = 2 Then
            'convert to Deg C
            dblTempK = (dblTempK - 32) * 5 / 9
        End If
        'Convert Tc to Kelvin
        Dim TempK1 As Double
        TempK1 = dblTempK + 273.15

        'Calculate dissociation constant Ka
        '  Step1, calculate ionic strength Im
        '         Im = 0.5 (c1*Z1^2+c2*Z2^2+c3*Z3^2+...)
        Dim Im As Double = 0
        ' Im is Σ z² × Concentration ÷ WM, halved and divided by 1000 by the /2000 below. This sum
        ' has no TDS correction, unlike priCalcIonStrength.
        For i = 1 To mvarImpurities.Count
            Dim s As cSolute
            s = mvarImpurities.Item(i)
            Im = Im + CShort(s.Component.Charge * s.Component.Charge) * s.Concentration.Value / s.Component.WM.Value
            s = Nothing
        Next
        ' Example: Na at 22.99 mg/L and Cl at 35.453 mg/L each contribute 1, so Im = 2 ÷ 2000 =
        ' 0.001.
        Im = Im / 2000.0#

        'Calculate pKa (pKa = -log(Ka))
        pKa = 1573.21 / TempK1 + 28.6059 + 0.012078 * TempK1 + -13.2258 * Math.Log(TempK1) / Math.Log(10) + (0.325 + -0.00033 * TempK1) * Im + -0.0912 * Im ^ 1.5

        'ri5.7.10 1105
        K0 = 4217.08490359625 / TempK1 + (-4.38394037567627) + 0.0142187353625138 * TempK1
        ' deltaK0 and Lamda share the same quadratic-in-Celsius times Kelvin term, and both scale
        ' with √Im, so at Im = 0 deltaK0 is 0 and Lamda is 1.
        deltaK0 = -3628000.0# * Math.Sqrt(Im) / ((0.0008424 * dblTempK * dblTempK + -0.3983 * dblTempK + 87.73) * TempK1) ^ 1.5
        Lamda = 1 + 181.08 * Math.Sqrt(Im) / ((0.0008424 * dblTempK * dblTempK + -0.3983 * dblTempK + 87.73) * TempK1) ^ 0.5

        ' With Im = 0 every term of b vanishes, leaving K0 − pKa.
        b = deltaK0 / Lamda + (0.266 + 0.00052 * dblTempK) * Im + (-0.035 + -0.000488 * dblTempK) * Im ^ 1.5
        pKaB = K0 + b - pKa
        Exit Function
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:pKaB")
    End Function

    ''' <summary>
    ''' Returns the second carbonate constant (HCO3 to H + CO3) as a pK from degrees C and an
    ''' ionic-strength sum; Tc is passed ByRef but not changed. Rebalance and BalanceCarbonates call
    ''' it, and the carbonate helpers reach it through priCalcDissociateConst.
    ''' </summary>
    Private Function pKaHCO3(ByRef Tc As Double) As Double
        '(HCO3><H)+(CO3) Ka2
        On Error GoTo Err_Handler
        Dim i As Integer
        Dim Im As Double = 0
        ' This overload counts every solute, OH included, in the sum.
        For i = 1 To mvarImpurities.Count
            Dim s As cSolute
            s = mvarImpurities.Item(i)
            Im = Im + CShort(s.Component.Charge * s.Component.Charge) * s.Concentration.Value / s.Component.WM.Value
            s = Nothing
        Next

        'convert g/L to dimensionless unit for HCO3- Im.
        Dim b As Double
        ' b, the sum scaled by 29.22, feeds both ln_A and Lamda.
        b = Im * 29.22

        'ri5.7.10 1105
        Dim K0, Lamda, ln_A As Double

        Dim Tk As Double
        ' This overload converts to Kelvin with 273.16, while the parameterless overload uses
        ' 273.15.
        Tk = Tc + 273.16
        ln_A = 1.00005143702176 + -7.37300817291169E-06 * Tc + -2.8158767373654E-06 * Tc ^ 2 + _
            (7.92342954016285E-07 + -2.84895225565125E-09 * Tc + 2.84159531718951E-11 * Tc ^ 2) * b + _
            (-4.47519211620818E-13 + 3.87353879770305E-15 * Tc + -3.57340640226748E-17 * Tc ^ 2) * _
            b ^ 2
        ' ln_A stays close to 1 for small Tc and b, so Lamda is roughly b ÷ 1000.
        Lamda = 0.001 * b / ln_A
        K0 = 2902.39 / Tk + 0.02379 * Tk - 6.416 + -0.38533 * Lamda ^ (1 / 3) + -0.000193433 * Lamda * Tk + 0.05121 * Lamda

        ' Above 34.99, K0 is extended with terms in (Tc − 25) and (Lamda − 35); at exactly 25 °C
        ' and Lamda 35 every added term is 0.
        If Lamda > 34.99 Then
            'beyond the range of computation, extrapolation is done as suggested by the author
            K0 = K0 + (-0.00006) * (Tc - 25) ^ 2 + (-0.0012) * (Tc - 25) + (0.00018381 * (Tc - 25) + 0.0085829) * (Lamda - 35.0#) + (0.00000004 * (Tc - 25) + 0.000102283) * (Lamda - 35.0#) ^ 2
        End If

        pKaHCO3 = K0
        Exit Function
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:pKaHCO3")
    End Function


    ''' <summary>
    ''' Returns the first carbonate constant (H2CO3 to H + HCO3) using the same ionic-strength sum
    ''' and ln_A as pKaHCO3, with its own K0 coefficients.
    ''' </summary>
    Private Function pKaH2CO3(ByRef Tc As Double) As Double
        '(H2CO3S><H)+(HCO3) Ka1
        On Error GoTo Err_Handler
        Dim i As Integer
        Dim Im As Double = 0
        For i = 1 To mvarImpurities.Count
            Dim s As cSolute
            s = mvarImpurities.Item(i)
            Im = Im + CShort(s.Component.Charge * s.Component.Charge) * s.Concentration.Value / s.Component.WM.Value
            s = Nothing
        Next

        'convert g/L to dimensionless unit for HCO3- Im.
        Dim b As Double
        b = Im * 29.22 'convert from mole/L to dimensionless unit

        'ri5.7.10 1105
        Dim K0, Lamda, ln_A As Double

        Dim Tk As Double
        Tk = Tc + 273.16
        ln_A = 1.00005143702176 + -7.37300817291169E-06 * Tc + -2.8158767373654E-06 * Tc ^ 2 + _
            (7.92342954016285E-07 + -2.84895225565125E-09 * Tc + 2.84159531718951E-11 * Tc ^ 2) * b + _
            (-4.47519211620818E-13 + 3.87353879770305E-15 * Tc + -3.57340640226748E-17 * Tc ^ 2) * _
            b ^ 2
        Lamda = 0.001 * b / ln_A
        K0 = 3404.71 / Tk + 0.032786 * Tk - 14.809 + -0.15747 * Lamda ^ (1 / 3)

        ' This extension carries a constant −0.014, so even at 25 °C and Lamda 35 the pK drops by
        ' 0.014.
        If Lamda > 34.99 Then
            'beyond the range of computation, extrapolation is done as suggested by the author
            K0 = K0 + (-0.000095) * (Tc - 25) ^ 2 + (-0.00355) * (Tc - 25) - 0.014 + (0.0000914286) * (Lamda - 35) ^ 2 + (0.0013143) * (Lamda - 35)
        End If

        pKaH2CO3 = K0
        Exit Function
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:pKaH2CO3")
    End Function


    ''' <summary>
    ''' Turns a pK into K by 10^(−pK): intOpt 1 gives the H2CO3 constant and any other value gives
    ''' the HCO3 constant. A pK of 10 gives 1e-10.
    ''' </summary>
    Private Function priCalcDissociateConst(ByVal intOpt As Short, ByVal Tc As Double) As Double
        'intOpt:1 -H2CO3 2 - HCO3
        If intOpt = 1 Then
            priCalcDissociateConst = 10 ^ (-pKaH2CO3(Tc))
        Else
            priCalcDissociateConst = 10 ^ (-pKaHCO3(Tc))
        End If
    End Function

    ''' <summary>
    ''' Returns the fraction of total carbonate in the selected form at the given pH, with H =
    ''' 10^(−pH) and the common denominator H² + K1·H + K1·K2, so the three fractions sum to 1.
    ''' </summary>
    Private Function priAlphaValue(ByVal uOpt As TypeCarbonate, ByVal pH As Double, ByVal Tc As Double, ByRef K1 As Double, ByRef K2 As Double) As Double
        On Error GoTo Err_Handler
        Dim Temp As Double
        Temp = (10 ^ -pH)

        Select Case uOpt
            Case TypeCarbonate.CO3
                priAlphaValue = K1 * K2 / (Temp * Temp + K1 * Temp + K1 * K2)
            Case TypeCarbonate.HCO3
                ' Example: when H equals K1 and K2 is much smaller, this HCO3 fraction is close to
                ' 1/2 and H2CO3 takes nearly all of the other half.
                priAlphaValue = K1 * Temp / (Temp * Temp + K1 * Temp + K1 * K2)
            Case TypeCarbonate.H3CO3
                priAlphaValue = Temp * Temp / (Temp * Temp + K1 * Temp + K1 * K2)
        End Select
        Exit Function
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:priAlphaValue")
    End Function

    ''' <summary>
    ''' Sums Concentration over every solute except the one named H2CO3; with solutes of 100, 50 and
    ''' H2CO3 at 20, the result is 150. If there is no H2CO3 entry, fdSoluteIndex gives -1 and
    ''' nothing is skipped.
    ''' </summary>
    Private Function priCalcTDSonSolutes(ByRef strUnit As String) As Double
        'TDS will change if CO3, HCO3 and H2CO3(g) vary due to the change of CO2 and pH
        'TDS excludes H2CO3(g)
        'TDS=SUM(all solute except H2CO3(g)
        Dim Sum As Double
        On Error GoTo Err_Handler
        Dim i, yndx As Short
        yndx = fdSoluteIndex("H2CO3")

        If Me.Impurities.Count > 0 Then
            ' Reports the unit of the first solute only, and the sum adds all values as if they
            ' share it.
            strUnit = Me.Impurities.Item(1).Concentration.Unit
        End If
        For i = 1 To Me.Impurities.Count
            If i <> yndx Then Sum = Sum + Me.Impurities.Item(i).Concentration.Value
        Next
        priCalcTDSonSolutes = Sum
        Exit Function
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:priCalcTDSonSolutes")
    End Function

    ' ------------------------------------------------------------------------------- pH '
    Public Function ReCalcTDSonScale() As Double
        'Total Carbon must be calculated before calling this one
        Dim Tk2 As Double
        ' Respeciates the carbonates at the stored pH from the total carbon, then shifts TDS by
        ' the change in HCO3 and CO3. Both CO3 and HCO3 must be in Impurities. TotalCarbon reads
        ' Equi_CO2 before this method overwrites it, so the earlier state must be current.
        On Error GoTo Err_Handler
        Dim CO2g, CO3, HCO3, K1, K2, dblOldCO3, dblOldHCO3, H2CO3 As Double
        Dim indexCO3, indexHCO3 As Short

        indexCO3 = fdSoluteIndex("CO3")
        ' Old values come from Balance_Conc, while the new ones are written to both Balance_Conc
        ' and Concentration.
        dblOldCO3 = Me.Impurities.Item(indexCO3).Balance_Conc.Value

        indexHCO3 = fdSoluteIndex("HCO3")
        dblOldHCO3 = Me.Impurities.Item(indexHCO3).Balance_Conc.Value


        'carbonic_effect
        If Me.Temperature.Unit_Index <= 1 Then
            ' Unit_Index 0 or 1 is taken as degrees C, and 2 is converted from Fahrenheit.
            Tk2 = Me.Temperature.Value
        ElseIf Me.Temperature.Unit_Index = 2 Then
            Tk2 = (Me.Temperature.Value - 32) * 5 / 9
        End If

        K1 = priCalcDissociateConst(1, Tk2)
        K2 = priCalcDissociateConst(2, Tk2)

        ' H2CO3 here holds the total carbon returned by TotalCarbon, which each alpha fraction
        ' below splits.
        H2CO3 = TotalCarbon()
        ' Fractions become masses through the factors 61, 44 and 60 for HCO3, CO2 and CO3; the CO2
        ' share is kept only as Equi_CO2, not as a solute.
        HCO3 = 61 * H2CO3 * priAlphaValue(TypeCarbonate.HCO3, pH, Tk2, K1, K2)
        CO2g = 44 * H2CO3 * priAlphaValue(TypeCarbonate.H3CO3, pH, Tk2, K1, K2)
        CO3 = 60 * H2CO3 * priAlphaValue(TypeCarbonate.CO3, pH, Tk2, K1, K2)

        'calculate TDS of solution
        Dim newTDS As Double
        ' TDS moves by 26/61 of the HCO3 drop and 26/30 of the CO3 rise; for example, HCO3 falling
        ' from 122 to 61 with CO3 unchanged lowers TDS by 61 × 26/61 = 26.
        newTDS = Me.TDS.Value - (dblOldHCO3 - HCO3) * 26 / 61 - (CO3 - dblOldCO3) * 26 / 30
        Me.Impurities.Item(indexCO3).Balance_Conc.Value = CO3
        Me.Impurities.Item(indexHCO3).Balance_Conc.Value = HCO3
        Me.Impurities.Item(indexCO3).Concentration.Value = CO3
        Me.Impurities.Item(indexHCO3).Concentration.Value = HCO3
        ' Writing through Me.TDS.Value updates the cached object, so later reads return newTDS
        ' rather than a fresh sum unless newTDS is 0.
        Me.TDS.Value = newTDS
        ' Dividing by 44 returns CO2 to the per-WM basis on which TotalCarbon adds it.
        mvarEqui_CO2 = CO2g / 44 'convert from mg/L to mole/L
        ' CalEquivConc reads Balance_Conc, which now holds the new carbonate values, so Equiv_Conc
        ' follows them.
        CalEquivConc()
        ReCalcTDSonScale = newTDS
        Exit Function
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:ReCalcTDSonScale")
    End Function

    ''' <summary>
    ''' Estimates pH by finding an H+ value (dblDeno) and returning −log10 of it. If dblDeno is left
    ''' at 0 or below, lngErrNum becomes 103 and the raised error is logged by the handler, so the
    ''' function returns 0.
    ''' </summary>
    Public Function CalcPH(ByVal dblCO2 As Double, ByVal dblCO3 As Double, ByVal dblHCO3 As Double, ByVal dblTemp As Double, ByRef lngErrNum As Integer, ByRef strErrDesc As String) As Double
        'CO2, CO3, HCO3 and solution temp
        'will return estimated pH value
        Dim dblDeno As Double
        On Error GoTo Err_Handler
        Dim dblD As Double
        Dim dblK1, dblK2 As Double
        Dim dblA As Double

        dblK1 = priCalcDissociateConst(1, dblTemp)
        dblK2 = priCalcDissociateConst(2, dblTemp)
        ' Needs CO2 and the CO3 + HCO3 sum both positive; otherwise dblDeno stays 0 and the error
        ' path runs.
        If dblCO3 + dblHCO3 > 0 And dblCO2 > 0 Then
            ' dblA is the ratio of ionic carbon to CO2; CO2 of 2 with CO3 + HCO3 of 3 gives 1.5,
            ' which takes the carbonate-rich branch.
            dblA = (dblCO3 + dblHCO3) / dblCO2
            ' For dblA above 1 the factor (1 − dblA) is negative, so the bracket exceeds K1 and
            ' dblD is positive whenever K1 is.
            dblD = dblK1 * (dblK1 - 4 * dblK2 * (1 - dblA))
            ' A ratio of exactly 1 sets H+ to K2 directly, which also avoids the zero divisor
            ' 2·(dblA − 1) in the branch below.
            If dblA = 1 Then
                'special condition
                dblDeno = dblK2
            ElseIf dblA > 1 Then
                'carbonate rich
                If dblD > 0 Then
                    dblD = Math.Sqrt(dblD)
                    ' Root of the quadratic divided by 2·(dblA − 1); with dblA = 1.5 the divisor
                    ' is 1.
                    dblDeno = (dblK1 + dblD) / (2 * (dblA - 1))
                End If
            ElseIf dblA < 1 Then
                'bicarbonate rich
                If dblHCO3 > 0 Then dblDeno = 5.011872336272725E-07 * (dblCO2 / dblHCO3)
            End If
        End If
        ' In the bicarbonate-rich case (dblA below 1), dblDeno is a fixed constant times CO2 ÷
        ' HCO3, and it stays 0 when HCO3 is 0.
        If dblDeno > 0 Then
            CalcPH = -Math.Log(dblDeno) / Math.Log(10)
        Else
            'error
            lngErrNum = 103
            strErrDesc = "pH value calculation failed on the concentration provided."
            ' Err.Raise jumps to Err_Handler below, so the error is logged there and the caller
            ' learns of it only through lngErrNum and strErrDesc.
            Err.Raise(lngErrNum, "Calculate pH value", strErrDesc)
        End If
        Exit Function
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:CalcPH")
    End Function


    ''' <summary>
    ''' Sets OH to 10^(pH − 14) mol/L × WM × 1000 from the stored pH; at pH 10 with WM 17 that is
    ''' 1e-4 × 17 × 1000 = 1.7. Does nothing when no OH solute exists, and changes only
    ''' Concentration.
    ''' </summary>
    Public Function CalOHonPH() As Double
        'adjust OH- conc due to the change of pH
        On Error GoTo Err_Handler
        Dim id As Short

        id = fdSoluteIndex("OH")
        If id > 0 Then
            'adjust OH- concentration due to change of pH
            Me.Impurities.Item(id).Concentration.Value = (10 ^ (Me.pH - 14)) * Me.Impurities.Item(id).Component.WM.Value * 1000
        End If

        Exit Function
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:CalOHonPH")
    End Function

    'dblTraceCO3: default = 0.00000001
    'dblTraceHCO3: default = 0.00000001
    Public Function CalcGasEquilibrium(ByVal uOpt As CalEquilibrium, ByRef lngErrNum As Integer, ByRef strErrDesc As String, Optional ByVal dblTraceCO3 As Double = 0.00000001, Optional ByVal dblTraceHCO3 As Double = 0.00000001) As Double
        'calculate HCO3 concentration due to estimated CO3=>HCO3
        Dim Temp As Double
        ' Works from Equiv_Conc: CO3 is halved to undo its charge of 2 and HCO3 is used as is,
        ' which puts both on a Concentration ÷ WM basis. If either solute is missing, it returns 0
        ' and changes nothing.
        On Error GoTo Err_Handler
        Dim K1, K2 As Double
        Dim CO3, HCO3, a1, a2, a3 As Double
        Dim idCO3, idHCO3, idH2CO3 As Short

        If Me.Temperature.Unit_Index <= 1 Then
            Temp = Me.Temperature.Value
        ElseIf Me.Temperature.Unit_Index = 2 Then
            Temp = (Me.Temperature.Value - 32) * 5 / 9
        End If

        '01/29/2004 bug fixing
        idCO3 = fdSoluteIndex("CO3")
        If idCO3 > 0 Then
            'convert to mole/L
            CO3 = (Me.Impurities.Item(idCO3).Equiv_Conc.Value) / 2
        Else
            Exit Function
        End If

        idHCO3 = fdSoluteIndex("HCO3")
        If idHCO3 > 0 Then
            HCO3 = (Me.Impurities.Item(idHCO3).Equiv_Conc.Value)
        Else
            Exit Function
        End If

        'if no equivalent concentration present
        If HCO3 + CO3 <= 0 Then
            ' When both are 0, the equivalents are rebuilt from Balance_Conc and read again, so
            ' water that has only Balance_Conc filled still yields values.
            CalEquivConc()
            CO3 = (Me.Impurities.Item(idCO3).Equiv_Conc.Value) / 2
            HCO3 = (Me.Impurities.Item(idHCO3).Equiv_Conc.Value)
        End If

        ' a1, a2 and a3 are the HCO3, CO3 and H2CO3 fractions at the stored pH; their ratios give
        ' one form from another without needing total carbon.
        K1 = priCalcDissociateConst(1, Temp)
        K2 = priCalcDissociateConst(2, Temp)
        a1 = priAlphaValue(TypeCarbonate.HCO3, pH, Temp, K1, K2)
        a2 = priAlphaValue(TypeCarbonate.CO3, pH, Temp, K1, K2)
        a3 = priAlphaValue(TypeCarbonate.H3CO3, pH, Temp, K1, K2)
        Select Case uOpt
            Case CalEquilibrium.calCO3
                'use total carbon as base
                CalcGasEquilibrium = (a2 / a1) * HCO3

                ' a2/a1 reduces to K2 ÷ H, so CO3 = HCO3 × K2 ÷ 10^(−pH); the result is written to
                ' all three forms of the CO3 solute.
                Me.Impurities.Item(idCO3).Concentration.Value = CalcGasEquilibrium * Me.Impurities.Item(idCO3).Component.WM.Value
                'adjust concentration to all conc types
                Me.Impurities.Item(idCO3).Balance_Conc.Value = Me.Impurities.Item(idCO3).Concentration.Value
                Me.Impurities.Item(idCO3).Equiv_Conc.Value = Me.Impurities.Item(idCO3).Concentration.Value / Me.Impurities.Item(idCO3).Component.WM.Value * Math.Abs(Me.Impurities.Item(idCO3).Component.Charge)
            Case CalEquilibrium.calHCO3
                'use total carbon as base
                CalcGasEquilibrium = (a1 / a2) * CO3
                ' Inverse of the calCO3 case, HCO3 = CO3 × H ÷ K2, written to all three forms of
                ' the HCO3 solute.
                Me.Impurities.Item(idHCO3).Concentration.Value = CalcGasEquilibrium * Me.Impurities.Item(idHCO3).Component.WM.Value
                'adjust concentration to all conc types
                Me.Impurities.Item(idHCO3).Balance_Conc.Value = Me.Impurities.Item(idHCO3).Concentration.Value
                Me.Impurities.Item(idHCO3).Equiv_Conc.Value = Me.Impurities.Item(idHCO3).Concentration.Value / Me.Impurities.Item(idHCO3).Component.WM.Value * Math.Abs(Me.Impurities.Item(idHCO3).Component.Charge)
            Case CalEquilibrium.calCOO
                'find H2CO3 conc
                idH2CO3 = fdSoluteIndex("H2CO3")
                ' Sets H2CO3 to HCO3 × H ÷ K1 in each of the three forms, with the WM ratio
                ' turning HCO3 mass into H2CO3 mass. Temp is reused here for that ratio, and an
                ' H2CO3 solute must exist.
                If K1 > 0 Then
                    'convert mole/L to mg/L
                    Temp = Me.Impurities.Item(idH2CO3).Component.WM.Value / Impurities.Item(idHCO3).Component.WM.Value
                    Me.Impurities.Item(idH2CO3).Concentration.Value = (Temp) * (Me.Impurities.Item(idHCO3).Concentration.Value * (10 ^ (-pH)) / K1)
                    Me.Impurities.Item(idH2CO3).Balance_Conc.Value = Temp * Me.Impurities.Item(idHCO3).Balance_Conc.Value * (10 ^ (-pH)) / K1
                    Me.Impurities.Item(idH2CO3).Equiv_Conc.Value = Temp * Me.Impurities.Item(idHCO3).Equiv_Conc.Value * (10 ^ (-pH)) / K1
                End If
                If a1 <> 0 Then
                    ' a3/a1 equals H ÷ K1, so the result is the H2CO3 amount that matches HCO3.
                    ' When a1 is 0 the result stays 0, and Equi_CO2 becomes 0.
                    CalcGasEquilibrium = (a3 / a1) * HCO3
                End If
                mvarEqui_CO2 = CalcGasEquilibrium
            Case CalEquilibrium.calPH
                'use HCO3 and CO3 as base, calculate pH value
                If CO3 > dblTraceCO3 Then
                    ' Both CO3 and HCO3 must exceed their trace limits, 1e-8 by default. Otherwise
                    ' error 101 (low HCO3) or 102 (low CO3) is raised into the handler and logged,
                    ' and pH is left unchanged.
                    If HCO3 <= dblTraceHCO3 Then
                        lngErrNum = 101
                        strErrDesc = "Bicarbonate concentration extremely low."
                        Err.Raise(lngErrNum, "Calculate pH value", strErrDesc)
                    End If
                    ' pH = −log10(K2 × HCO3 ÷ CO3), so equal HCO3 and CO3 give the pK of the
                    ' second constant; OH is then refreshed from the new pH.
                    CalcGasEquilibrium = -Math.Log((K2 * (HCO3 / CO3))) / Math.Log(10)
                    'adjust pH value
                    pH = CalcGasEquilibrium
                    'adjust OH- conc due to the change
                    CalOHonPH()
                Else
                    lngErrNum = 102
                    strErrDesc = "Carbonate concentration extremely low."
                    Err.Raise(lngErrNum, "Calculate pH value", strErrDesc)
                End If
        End Select
        Exit Function
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:CalcGasEquilibrium")
    End Function

    ' ------------------------------------------------------------------------------- pH '

    Public Function TotalCarbon() As Double
        ' Adds CO3 and HCO3 as Concentration ÷ WM to Equi_CO2; 60 mg/L CO3 (WM 60.00935) and 61
        ' mg/L HCO3 (WM 61.0049) give about 2 plus Equi_CO2. Returns 0 when Impurities is Nothing.
        On Error GoTo Err_Handler
        Dim dblCO3, dblHCO3 As Double
        Dim id As Short
        If Not mvarImpurities Is Nothing Then
            id = fdSoluteIndex("CO3")
            dblCO3 = mvarImpurities.Item(id).Concentration.Value / mvarImpurities.Item(id).Component.WM.Value
            id = fdSoluteIndex("HCO3")
            dblHCO3 = mvarImpurities.Item(id).Concentration.Value / mvarImpurities.Item(id).Component.WM.Value
            TotalCarbon = dblCO3 + dblHCO3 + mvarEqui_CO2
        End If
        Exit Function
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:TotalCarbon")
    End Function

    ''' <summary>
    ''' Charged solutes get Concentration = Equiv_Conc × WM ÷ |z|. Neutral solutes get
    ''' Concentration = Equiv_Conc × WM.
    ''' </summary>
    Public Sub CalConcFromEquivConc()
        ' Writes a trace line to LogFile, then maps Equiv_Conc back to Concentration rather than
        ' to Balance_Conc; Equiv_Conc 2 for Ca (WM 40.08, z 2) gives 40.08.
        PrintLine(LogFile, "cWater:CalConcFromEquivConc")
        'Convert Equiv. Conc to Ionic conc. for all ions
        Dim i As Short

        On Error GoTo Err_Handler

        If Not mvarImpurities Is Nothing Then
            For i = 1 To mvarImpurities.Count
                If Math.Abs(mvarImpurities.Item(i).Component.Charge) <> 0 Then
                    mvarImpurities.Item(i).Concentration.Value = mvarImpurities.Item(i).Equiv_Conc.Value * mvarImpurities.Item(i).Component.WM.Value / Math.Abs(mvarImpurities.Item(i).Component.Charge)
                Else
                    mvarImpurities.Item(i).Concentration.Value = mvarImpurities.Item(i).Equiv_Conc.Value * mvarImpurities.Item(i).Component.WM.Value
                End If
            Next
        End If
        Exit Sub
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:CalConcFromEquivConc")
    End Sub

    ''' <summary>
    ''' Derives Equiv_Conc from Balance_Conc as Balance_Conc ÷ WM × |z|; SO4 at 96 with WM 96 and z
    ''' -2 gives 2. Neutral solutes count as charge 1, and Balance_Conc is copied as is when WM is
    ''' 0. Run it after Balance_Conc has been filled.
    ''' </summary>
    Public Sub CalEquivConc()
        On Error GoTo Err_Handler
        Dim i, cnt As Short
        If Not mvarImpurities Is Nothing Then
            For i = 1 To mvarImpurities.Count
                If mvarImpurities.Item(i).Component.WM.Value <> 0 Then
                    cnt = Math.Abs(mvarImpurities.Item(i).Component.Charge)
                    If cnt = 0 Then cnt = 1
                    mvarImpurities.Item(i).Equiv_Conc.Value = mvarImpurities.Item(i).Balance_Conc.Value / mvarImpurities.Item(i).Component.WM.Value * cnt
                Else
                    mvarImpurities.Item(i).Equiv_Conc.Value = mvarImpurities.Item(i).Balance_Conc.Value
                End If
            Next
        End If
        Exit Sub
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:CalEquivConc")
    End Sub

    ''' <summary>
    ''' Matches Short_Name case-insensitively after trimming and returns the first 1-based index, or
    ''' -1 when there are no solutes or no match. CalOHonPH and CalcGasEquilibrium check for a
    ''' positive index before using it.
    ''' </summary>
    Public Function fdSoluteIndex(ByVal s As String) As Short
        On Error GoTo Err_Handler
        Dim i As Short
        fdSoluteIndex = -1
        If Me.Impurities.Count > 0 Then
            For i = 1 To Impurities.Count
                If UCase(Trim(Impurities.Item(i).Component.Short_Name)) = UCase(Trim(s)) Then
                    fdSoluteIndex = i
                    Exit Function
                End If
            Next
        End If
        Exit Function
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:fdSoluteIndex")
    End Function

    ''' <summary>
    ''' Needs all six species (H3BO3, H2BO3, H2CO3, HCO3, CO3, OH), matched by exact, case-sensitive
    ''' Short_Name. The starting pH comes from the OH concentration unless OH is below the floor
    ''' checked further down.
    ''' </summary>
    Public Sub Rebalance()
        'solve the charge balance for the pH by Newton iteration, then
        'redistribute boron and carbonate species at the resulting pH
        '    Total Boron = H3BO3 + H2BO3
        '    Total Carbon = H2CO3 + HCO3 + CO3
        Dim idH2BO3, idCO3, idH2CO3, idH3BO3, idHCO3, idOH As Integer
        On Error GoTo Err_Handler
        Dim i As Integer
        Dim Tc, K2, K5, K6, K2w, K5w, K6w As Double
        Dim cboron, cboronD, cco2H, chco3, cco3, coh, dblPH As Double
        Dim a00, b00, dblH, dblOHnet, dblCOH, dblHnet, dblCH As Double
        Dim hTry, dblNet, x3, x5, x3D, x5D, dblX0, dblX, dblXD, hNew As Double
        Dim ohTry, ohNew, pHNew, pHOld As Double
        Dim hFin, ohFin, x1, x2, xH2CO3, xHCO3, xCO3 As Double

        'temp factors
        Tc = mvarTemperature.Value
        If mvarTemperature.Unit_Index = 2 Then
            'convert to C
            Tc = (Tc - 32) * 5 / 9
        End If
        'K2 = dissociation constant for boric acid
        K2 = 10 ^ (-pKaB())
        ' Each K·w constant is 1e-14 divided by an acid constant; these are the forms used when
        ' the loop iterates on OH.
        K2w = 1.0E-14 / K2
        'K5 = dissociation constant for HCO3- <> H+ + CO3=
        K5 = 10 ^ (-pKaHCO3(Tc))
        K5w = 1.0E-14 / K5
        'K6 = dissociation constant for H2CO3 <> H+ + HCO3-
        K6 = 10 ^ (-pKaH2CO3(Tc))
        K6w = 1.0E-14 / K6

        ' Any id whose species is not found stays 0.
        For i = 1 To mvarImpurities.Count
            If mvarImpurities.Item(i).Component.Short_Name = "H3BO3" Then idH3BO3 = i
            If mvarImpurities.Item(i).Component.Short_Name = "H2BO3" Then idH2BO3 = i
            If mvarImpurities.Item(i).Component.Short_Name = "H2CO3" Then idH2CO3 = i
            If mvarImpurities.Item(i).Component.Short_Name = "HCO3" Then idHCO3 = i
            If mvarImpurities.Item(i).Component.Short_Name = "CO3" Then idCO3 = i
            If mvarImpurities.Item(i).Component.Short_Name = "OH" Then idOH = i
        Next

        'adjust to mole/L
        cboron = mvarImpurities.Item(idH3BO3).Concentration.Value / (mvarImpurities.Item(idH3BO3).Component.WM.Value * 1000)
        ' Each species goes from mg/L to mol/L by dividing by WM × 1000; 61.0049 mg/L of HCO3
        ' gives 0.001.
        cboronD = mvarImpurities.Item(idH2BO3).Concentration.Value / (mvarImpurities.Item(idH2BO3).Component.WM.Value * 1000)
        'H2CO3 MOLAR CONC
        cco2H = mvarImpurities.Item(idH2CO3).Concentration.Value / (mvarImpurities.Item(idH2CO3).Component.WM.Value * 1000)
        'HCO3 MOLAR CONC
        chco3 = mvarImpurities.Item(idHCO3).Concentration.Value / (mvarImpurities.Item(idHCO3).Component.WM.Value * 1000)
        'CO3 MOLAR CONC
        cco3 = mvarImpurities.Item(idCO3).Concentration.Value / (mvarImpurities.Item(idCO3).Component.WM.Value * 1000)
        'OH MOLAR CONC
        coh = mvarImpurities.Item(idOH).Concentration.Value / (mvarImpurities.Item(idOH).Component.WM.Value * 1000)

        ' Below this floor, the stored pH is used instead and OH is rebuilt from it; pH 7.6 gives
        ' coh = 10^(−6.4).
        If coh < 1.995262314968883E-06 Then
            'OH- too low to be reliable, use the current pH
            dblPH = mvarPH
            coh = 10 ^ (dblPH - 14)
        Else
            ' Otherwise pH = 14 + log10(OH), so OH of 1e-4 mol/L gives pH 10.
            dblPH = 14 + Math.Log(coh) / Math.Log(10)
        End If

        'units here are in mole/L
        a00 = cboronD + cboron 'total boron
        ' a00 and b00 are total boron and total carbon, which the speciation at the new pH keeps
        ' unchanged.
        b00 = cco3 + chco3 + cco2H 'total carbon
        dblH = 10 ^ (-dblPH)
        ' These four values are the fixed parts of the OH-based and H-based charge-balance
        ' equations, built from the starting species.
        dblOHnet = coh - 1.0E-14 / coh
        dblCOH = dblOHnet + cboronD + cco3 - cco2H
        dblHnet = dblH - 1.0E-14 / dblH
        dblCH = dblHnet + cboron + cco2H - cco3

        'charge balance at neutral pH decides whether to iterate on H+ or OH-
        hTry = 0.0000001
        ' Evaluates the H-based balance once at neutral H = 1e-7; the sign of dblX0 decides, for
        ' the whole loop, whether Newton steps are taken on H or on OH.
        dblNet = hTry - 1.0E-14 / hTry
        x3 = b00 * hTry * hTry / (hTry * hTry + hTry * K6 + K6 * K5)
        x5 = b00 * K6 * K5 / (hTry * hTry + hTry * K6 + K6 * K5)
        x3D = b00 * (2 * hTry / (hTry * hTry + hTry * K6 + K6 * K5) - hTry * hTry * (hTry * hTry + hTry * K6 + K6 * K5) ^ -2 * (2 * hTry + K6))
        x5D = b00 * (-K6 * K5 * (hTry * hTry + hTry * K6 + K6 * K5) ^ -2 * (2 * hTry + K6))
        dblX0 = dblCH - hTry * a00 / (hTry + K2) - x3 + x5 - dblNet

        pHNew = dblPH
        i = 0
        ' The loop stops when |dblX| drops to 1e-15 or below, when pH moves by 0.0001 or less, or
        ' after 200 passes, whichever comes first.
        Do
            pHOld = pHNew
            i = i + 1
            If dblX0 > 0 Then
                'iterate on H+
                hTry = 10 ^ (-pHNew)
                dblNet = hTry - 1.0E-14 / hTry
                x3 = b00 * hTry * hTry / (hTry * hTry + hTry * K6 + K6 * K5)
                x5 = b00 * K6 * K5 / (hTry * hTry + hTry * K6 + K6 * K5)
                x3D = b00 * (2 * hTry / (hTry * hTry + hTry * K6 + K6 * K5) - hTry * hTry * (hTry * hTry + hTry * K6 + K6 * K5) ^ -2 * (2 * hTry + K6))
                x5D = b00 * (-K6 * K5 * (hTry * hTry + hTry * K6 + K6 * K5) ^ -2 * (2 * hTry + K6))
                ' dblX is the balance residual at hTry; x3 and x5 are the H2CO3 and CO3 amounts,
                ' and x3D, x5D and dblXD are their derivatives in H.
                dblX = dblCH - hTry * a00 / (hTry + K2) - x3 + x5 - dblNet
                dblXD = -a00 * K2 / (hTry + K2) ^ 2 - x3D + x5D - 1.0E-14 * hTry ^ -2 - 1
                ' Newton step: new H = H − residual ÷ derivative.
                hNew = hTry - dblX / dblXD
                If hNew > 0 Then
                    pHNew = -Math.Log(hNew) / Math.Log(10)
                Else
                    ' A non-positive step is rejected and pH moves a third of the way toward 7
                    ' instead; from pH 4 the next pH is (8 + 7)/3 = 5.
                    pHNew = (2 * (-Math.Log(hTry) / Math.Log(10)) + 7) / 3
                End If
            Else
                'iterate on OH-
                ohTry = 10 ^ (pHNew - 14)
                dblNet = ohTry - 1.0E-14 / ohTry
                ' Mirror of the H branch written in OH with the K·w constants; x3 and x5 are again
                ' the H2CO3 and CO3 amounts, expressed through OH.
                x3 = b00 / (1 + ohTry / K6w + ohTry * ohTry / K6w / K5w)
                x5 = b00 / (K6w * K5w / ohTry / ohTry + K5w / ohTry + 1)
                x3D = -b00 * (1 + ohTry / K6w + ohTry * ohTry / K6w / K5w) ^ -2 * (1 / K6w + 2 * ohTry / K6w / K5w)
                x5D = b00 * (K6w * K5w / ohTry / ohTry + K5w / ohTry + 1) ^ -2 * (K6w * K5w * (2 * ohTry ^ -3) + K5w * ohTry ^ -2)
                dblX = dblCOH - ohTry * a00 / (ohTry + K2w) - x5 + x3 - dblNet
                dblXD = -a00 * K2w / (ohTry + K2w) ^ 2 - x5D + x3D - 1 - 1.0E-14 / ohTry / ohTry
                ohNew = ohTry - dblX / dblXD
                If ohNew > 0 Then
                    pHNew = 14 + Math.Log(ohNew) / Math.Log(10)
                Else
                    ' Same fallback as the H branch, pulling pH a third of the way toward 7.
                    pHNew = (2 * (14 + Math.Log(ohTry) / Math.Log(10)) + 7) / 3
                End If
            End If
        Loop While Math.Abs(dblX) > 0.000000000000001 And Math.Abs(pHOld - pHNew) > 0.0001 And i < 200

        ' Only pH and the six species' Concentration values change; Balance_Conc and Equiv_Conc
        ' are left for the caller to refresh.
        mvarPH = pHNew
        hFin = 10 ^ (-pHNew)
        ohFin = 1.0E-14 / hFin
        ' Boron splits by H ÷ (H + K2) into H3BO3, with the rest going to H2BO3; when H equals K2
        ' each gets half.
        x1 = a00 * hFin / (hFin + K2)
        x2 = a00 - x1
        ' Carbon splits over the same denominator as priAlphaValue, so xH2CO3 + xHCO3 + xCO3 =
        ' b00.
        xH2CO3 = b00 * hFin * hFin / (hFin * hFin + hFin * K6 + K6 * K5)
        xHCO3 = b00 * hFin * K6 / (hFin * hFin + hFin * K6 + K6 * K5)
        xCO3 = b00 * K6 * K5 / (hFin * hFin + hFin * K6 + K6 * K5)

        'convert to mg/L
        mvarImpurities.Item(idH3BO3).Concentration.Value = x1 * mvarImpurities.Item(idH3BO3).Component.WM.Value * 1000
        mvarImpurities.Item(idH2BO3).Concentration.Value = x2 * mvarImpurities.Item(idH2BO3).Component.WM.Value * 1000
        mvarImpurities.Item(idH2CO3).Concentration.Value = xH2CO3 * mvarImpurities.Item(idH2CO3).Component.WM.Value * 1000
        mvarImpurities.Item(idHCO3).Concentration.Value = xHCO3 * mvarImpurities.Item(idHCO3).Component.WM.Value * 1000
        mvarImpurities.Item(idCO3).Concentration.Value = xCO3 * mvarImpurities.Item(idCO3).Component.WM.Value * 1000
        ' Multiplying by WM × 1000 reverses the earlier mol/L conversion.
        mvarImpurities.Item(idOH).Concentration.Value = ohFin * mvarImpurities.Item(idOH).Component.WM.Value * 1000
        Exit Sub
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:Rebalance")
    End Sub

    ''' <summary>
    ''' Holds HCO3 fixed and sets H2CO3 = H × HCO3 ÷ K1 and CO3 = K2 × HCO3 ÷ H at the stored pH, so
    ''' the carbon total follows pH instead of being held as in Rebalance.
    ''' </summary>
    Public Sub BalanceCarbonates(ByVal sFrom As String)
        'use pH to balance CO3 and HCO3
        Dim id1, id2, id3 As Short
        On Error GoTo Err_Handler
        Dim H, dblhco3, dblco3, dblh2co3 As Double
        Dim i As Short
        Dim K1, K2 As Double
        Dim Tc As Double

        Tc = mvarTemperature.Value
        If mvarTemperature.Unit_Index = 2 Then
            'convert to C
            Tc = (Tc - 32) * 5 / 9
        End If

        K2 = 10 ^ (-pKaHCO3(Tc))
        K1 = 10 ^ (-pKaH2CO3(Tc))

        ' Exact, case-sensitive Short_Name matches; all three species must exist.
        For i = 1 To mvarImpurities.Count
            If mvarImpurities.Item(i).Component.Short_Name = "H2CO3" Then id1 = i
            If mvarImpurities.Item(i).Component.Short_Name = "HCO3" Then id2 = i
            If mvarImpurities.Item(i).Component.Short_Name = "CO3" Then id3 = i
        Next
        H = (10 ^ -mvarPH)

        'get molar concentration
        dblhco3 = mvarImpurities.Item(id2).Concentration.Value / (mvarImpurities.Item(id2).Component.WM.Value * 1000)

        ' When H equals K1, H2CO3 and HCO3 come out equal in mol/L; only Concentration is written.
        dblh2co3 = H * dblhco3 / K1
        dblco3 = K2 * dblhco3 / H

        'convert concentration back to mg/L
        mvarImpurities.Item(id1).Concentration.Value = dblh2co3 * mvarImpurities.Item(id1).Component.WM.Value * 1000
        mvarImpurities.Item(id3).Concentration.Value = dblco3 * mvarImpurities.Item(id3).Component.WM.Value * 1000
        Exit Sub
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:BalanceCarbonates")
    End Sub

    ''' <summary>
    ''' Builds dtImpurities with an integer id column and text columns, then adds 18 fixed solute
    ''' rows; charge, mass and factor values are stored as strings, so readers must convert them.
    ''' </summary>
    Private Sub TableInit()
        Dim col As DataColumn
        Dim Row As DataRow
        dtImpurities = New DataTable("Impurities")
        'build the columns
        'First an integer column ID
        col = New DataColumn()
        col.DataType = System.Type.GetType("System.Int32")
        col.ColumnName = "id"
        'ReadOnly and unique
        col.ReadOnly = True
        col.Unique = True
        dtImpurities.Columns.Add(col)

        col = New DataColumn()
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "LongName"
        dtImpurities.Columns.Add(col)

        col = New DataColumn()
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "ShortName"
        dtImpurities.Columns.Add(col)

        col = New DataColumn()
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Charge"
        dtImpurities.Columns.Add(col)

        col = New DataColumn()
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "DiffusionCnst"
        dtImpurities.Columns.Add(col)

        col = New DataColumn()
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "CACO3_Factor"
        dtImpurities.Columns.Add(col)

        col = New DataColumn()
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "MassWt"
        dtImpurities.Columns.Add(col)

        col = New DataColumn()
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "MassUnitIndex"
        dtImpurities.Columns.Add(col)

        col = New DataColumn()
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Unit"
        dtImpurities.Columns.Add(col)

        col = New DataColumn()
        col.DataType = System.Type.GetType("System.String")
        col.ColumnName = "Entered"
        dtImpurities.Columns.Add(col)

        ' With id as primary key, rows can be found by id through Rows.Find, and adding a row with
        ' an existing id raises an exception.
        Dim pk(0) As DataColumn
        pk(0) = dtImpurities.Columns("id")
        dtImpurities.PrimaryKey = pk

        ' Each row is built with NewRow, filled by column name, and becomes part of the table only
        ' at Rows.Add.
        Row = dtImpurities.NewRow()
        Row.Item("id") = 1
        Row.Item("LongName") = "Ammonium (NH4)"
        Row.Item("ShortName") = "NH4"
        Row.Item("Charge") = "1"
        Row.Item("DiffusionCnst") = "1.957"
        Row.Item("CACO3_Factor") = "2.77999997138977"
        Row.Item("MassWt") = "18.0386"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 2
        Row.Item("LongName") = "Potassium (K)"
        Row.Item("ShortName") = "K"
        Row.Item("Charge") = "1"
        Row.Item("DiffusionCnst") = "1.957"
        Row.Item("CACO3_Factor") = "1.27999997138977"
        Row.Item("MassWt") = "39.102"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 3
        Row.Item("LongName") = "Sodium (Na)"
        Row.Item("ShortName") = "NA"
        Row.Item("Charge") = "1"
        Row.Item("DiffusionCnst") = "1.334"
        Row.Item("CACO3_Factor") = "2.1800000667572"
        Row.Item("MassWt") = "22.99"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 4
        Row.Item("LongName") = "Magnesium (Mg)"
        Row.Item("ShortName") = "MG"
        Row.Item("Charge") = "2"
        Row.Item("DiffusionCnst") = "0.706"
        Row.Item("CACO3_Factor") = "4.11999988555908"
        Row.Item("MassWt") = "24.312"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 5
        Row.Item("LongName") = "Calcium (Ca)"
        Row.Item("ShortName") = "CA"
        Row.Item("Charge") = "2"
        Row.Item("DiffusionCnst") = "0.792"
        Row.Item("CACO3_Factor") = "2.5"
        Row.Item("MassWt") = "40.08"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 6
        Row.Item("LongName") = "Strontium (Sr)"
        Row.Item("ShortName") = "SR"
        Row.Item("Charge") = "2"
        Row.Item("DiffusionCnst") = "0.791"
        Row.Item("CACO3_Factor") = "1.13999998569489"
        Row.Item("MassWt") = "87.62"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 7
        Row.Item("LongName") = "Barium (Ba)"
        Row.Item("ShortName") = "BA"
        Row.Item("Charge") = "2"
        Row.Item("DiffusionCnst") = "0.847"
        Row.Item("CACO3_Factor") = "0.730000019073486"
        Row.Item("MassWt") = "137.34"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 8
        Row.Item("LongName") = "Carbonate (CO3)"
        Row.Item("ShortName") = "CO3"
        Row.Item("Charge") = "-2"
        Row.Item("DiffusionCnst") = "0.923"
        Row.Item("CACO3_Factor") = "1.66999995708466"
        Row.Item("MassWt") = "60.00935"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 9
        Row.Item("LongName") = "Bicarbonate (HCO3)"
        Row.Item("ShortName") = "HCO3"
        Row.Item("Charge") = "-1"
        Row.Item("DiffusionCnst") = "1.185"
        Row.Item("CACO3_Factor") = "0.819999992847443"
        Row.Item("MassWt") = "61.0049"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 10
        Row.Item("LongName") = "Nitrate (NO3)"
        Row.Item("ShortName") = "NO3"
        Row.Item("Charge") = "-1"
        Row.Item("DiffusionCnst") = "1.903"
        Row.Item("CACO3_Factor") = "0.810000002384186"
        Row.Item("MassWt") = "62.0049"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 11
        Row.Item("LongName") = "Chloride (Cl)"
        Row.Item("ShortName") = "CL"
        Row.Item("Charge") = "-1"
        Row.Item("DiffusionCnst") = "2.033"
        Row.Item("CACO3_Factor") = "1.4099999666214"
        Row.Item("MassWt") = "35.453"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 12
        Row.Item("LongName") = "Fluoride (F)"
        Row.Item("ShortName") = "F"
        Row.Item("Charge") = "-1"
        Row.Item("DiffusionCnst") = "1.475"
        Row.Item("CACO3_Factor") = "2.66000008583069"
        Row.Item("MassWt") = "18.9984"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 13
        Row.Item("LongName") = "Sulfate (SO4)"
        Row.Item("ShortName") = "SO4"
        Row.Item("Charge") = "-2"
        Row.Item("DiffusionCnst") = "1.065"
        Row.Item("CACO3_Factor") = "1.03999996185303"
        Row.Item("MassWt") = "96"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 14
        Row.Item("LongName") = "Silica (SiO2)"
        Row.Item("ShortName") = "SIO2"
        Row.Item("Charge") = "0"
        Row.Item("DiffusionCnst") = "1.7"
        Row.Item("CACO3_Factor") = "0"
        Row.Item("MassWt") = "60.0848"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 15
        Row.Item("LongName") = "Boron (H3BO3)"
        Row.Item("ShortName") = "H3BO3"
        Row.Item("Charge") = "0"
        Row.Item("DiffusionCnst") = "1.4"
        Row.Item("CACO3_Factor") = "0"
        Row.Item("MassWt") = "61.83"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 16
        Row.Item("LongName") = "Borate (H2BO3)"
        Row.Item("ShortName") = "H2BO3"
        Row.Item("Charge") = "-1"
        Row.Item("DiffusionCnst") = "1.47"
        Row.Item("CACO3_Factor") = "4.625"
        Row.Item("MassWt") = "60.83"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 17
        Row.Item("LongName") = "Hydroxide (OH)"
        Row.Item("ShortName") = "OH"
        Row.Item("Charge") = "0"
        Row.Item("DiffusionCnst") = "5.5"
        Row.Item("CACO3_Factor") = "0"
        Row.Item("MassWt") = "17"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)

        Row = dtImpurities.NewRow()
        Row.Item("id") = 18
        Row.Item("LongName") = "Carbonic Acid (H2CO3)"
        Row.Item("ShortName") = "H2CO3"
        Row.Item("Charge") = "0"
        Row.Item("DiffusionCnst") = "1.185"
        Row.Item("CACO3_Factor") = "0"
        Row.Item("MassWt") = "62.0049"
        Row.Item("MassUnitIndex") = "1"
        Row.Item("Unit") = "gram"
        Row.Item("Entered") = "1"
        dtImpurities.Rows.Add(Row)
    End Sub

    ''' <summary>
    ''' Finds the dose of NaOH, HCl or H2SO4 that takes the water to the target pH with total boron
    ''' and carbon held fixed. It then rewrites the species, the added ion and the stored pH, and
    ''' returns the dose, or 0, in DosingAmount.
    ''' </summary>
    Public Sub AdjustpH(ByVal pH As Double, ByVal DosingChem As String, ByRef DosingAmount As Double)
        'find the amount of dosing chemical that brings the water to the target pH
        Dim IonMW As Double
        Dim id1, id2, id3, id4, id5, id6, idx, intSign As Integer
        Dim IonName As String
        On Error GoTo Err_Handler
        Dim dblTotB, dblTotC, dblMol, dblDelta As Double
        Dim cBoronD, cco3, H, cco2H, boron, hco3, COH As Double
        Dim dBoronD, dCO3, dH, dCO2H, dBoron, dHCO3, dOH As Double
        Dim i As Integer
        Dim K2, K2w, K5, K5w, K6, K6w As Double

        'equilibrium constants
        K2 = 10 ^ (-pKaB())
        ' Uses the parameterless pKa overloads, which read the temperature field; the HCO3 one
        ' leaves OH out of its ionic sum.
        K2w = 1.0E-14 / K2
        K5 = 10 ^ (-pKaHCO3())
        K5w = 1.0E-14 / K5
        K6 = 10 ^ (-pKaH2CO3())
        K6w = 1.0E-14 / K6

        'ion added by the dosing chemical and the sign of its charge contribution
        Select Case DosingChem
            ' intSign divides dblDelta to give moles of added ion: −1 for NaOH (adds NA), 1 for
            ' HCl (adds CL) and 2 for H2SO4 (adds SO4).
            Case "NaOH"
                intSign = -1
                IonName = "NA"
            Case "HCl"
                intSign = 1
                IonName = "CL"
            Case "H2SO4"
                intSign = 2
                IonName = "SO4"
        End Select

        ' Exact, case-sensitive matches; the added ion must be in the list for idx to point at it.
        For i = 1 To mvarImpurities.Count
            If mvarImpurities.Item(i).Component.Short_Name = IonName Then idx = i
            If mvarImpurities.Item(i).Component.Short_Name = "H3BO3" Then id1 = i
            If mvarImpurities.Item(i).Component.Short_Name = "H2BO3" Then id6 = i
            If mvarImpurities.Item(i).Component.Short_Name = "H2CO3" Then id3 = i
            If mvarImpurities.Item(i).Component.Short_Name = "HCO3" Then id2 = i
            If mvarImpurities.Item(i).Component.Short_Name = "CO3" Then id5 = i
            If mvarImpurities.Item(i).Component.Short_Name = "OH" Then id4 = i
        Next

        'molar concentrations
        boron = mvarImpurities.Item(id1).Concentration.Value / (mvarImpurities.Item(id1).Component.WM.Value * 1000)
        cBoronD = mvarImpurities.Item(id6).Concentration.Value / (mvarImpurities.Item(id6).Component.WM.Value * 1000)
        cco2H = mvarImpurities.Item(id3).Concentration.Value / (mvarImpurities.Item(id3).Component.WM.Value * 1000)
        hco3 = mvarImpurities.Item(id2).Concentration.Value / (mvarImpurities.Item(id2).Component.WM.Value * 1000)
        cco3 = mvarImpurities.Item(id5).Concentration.Value / (mvarImpurities.Item(id5).Component.WM.Value * 1000)
        COH = mvarImpurities.Item(id4).Concentration.Value / (mvarImpurities.Item(id4).Component.WM.Value * 1000)

        'current H+
        H = 10 ^ (-mvarPH)
        ' Totals from the current state, which the target-pH split below keeps unchanged.
        dblTotB = cBoronD + boron
        dblTotC = cco3 + hco3 + cco2H

        'species distribution at the target pH
        dH = 10 ^ (-pH)
        dOH = 1.0E-14 / dH
        ' Same species split as the end of Rebalance, evaluated at the target pH instead of an
        ' iterated one.
        dBoron = dblTotB * dH / (dH + K2)
        dBoronD = dblTotB - dBoron
        dCO2H = dblTotC * dH * dH / (dH * dH + dH * K6 + K6 * K5)
        dHCO3 = dblTotC * dH * K6 / (dH * dH + dH * K6 + K6 * K5)
        dCO3 = dblTotC * K6 * K5 / (dH * dH + dH * K6 + K6 * K5)

        'change of charge to be supplied by the dosing chemical
        dblDelta = dH - H - (dOH - COH) + (dBoron - boron) + (2 * cco3 + hco3 - (2 * dCO3 + dHCO3))
        ' dblDelta 0.002 with H2SO4 gives 0.001 mol/L of SO4; with NaOH, dblDelta must be negative
        ' for the dose to be positive.
        dblMol = dblDelta / intSign

        ' Only a positive molar dose changes the water; otherwise pH and concentrations keep their
        ' values and DosingAmount is 0.
        If dblMol > 0 Then
            mvarPH = pH
            'convert to mg/L
            mvarImpurities.Item(idx).Concentration.Value = mvarImpurities.Item(idx).Concentration.Value + dblMol * mvarImpurities.Item(idx).Component.WM.Value * 1000
            mvarImpurities.Item(id1).Concentration.Value = dBoron * mvarImpurities.Item(id1).Component.WM.Value * 1000
            mvarImpurities.Item(id6).Concentration.Value = dBoronD * mvarImpurities.Item(id6).Component.WM.Value * 1000
            mvarImpurities.Item(id3).Concentration.Value = dCO2H * mvarImpurities.Item(id3).Component.WM.Value * 1000
            mvarImpurities.Item(id2).Concentration.Value = dHCO3 * mvarImpurities.Item(id2).Component.WM.Value * 1000
            mvarImpurities.Item(id5).Concentration.Value = dCO3 * mvarImpurities.Item(id5).Component.WM.Value * 1000
            mvarImpurities.Item(id4).Concentration.Value = dOH * mvarImpurities.Item(id4).Component.WM.Value * 1000

            Select Case DosingChem
                Case "NaOH"
                    ' IonMW is the mass per mole of the whole chemical: the added ion plus OH for
                    ' NaOH, plus 1 for HCl and plus 2 for H2SO4.
                    IonMW = mvarImpurities.Item(idx).Component.WM.Value + mvarImpurities.Item(id4).Component.WM.Value
                Case "HCl"
                    IonMW = mvarImpurities.Item(idx).Component.WM.Value + 1
                Case "H2SO4"
                    IonMW = mvarImpurities.Item(idx).Component.WM.Value + 2
            End Select
            ' For example, 0.001 mol/L of NaOH with NA at 22.99 and OH at 17 gives 0.001 × 39.99 ×
            ' 1000 = 39.99.
            DosingAmount = dblMol * IonMW * 1000
            Exit Sub
        End If
        DosingAmount = 0
        Exit Sub
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:AdjustpH")
    End Sub

    ''' <summary>
    ''' Converts Temperature.Value to degrees C when Unit_Index is 2, and uses 273.15 where the
    ''' Tc overload uses 273.16.
    ''' </summary>
    Private Function pKaH2CO3() As Double
        '(H2CO3S><H)+(HCO3) Ka1
        On Error GoTo Err_Handler
        ' Same fit as pKaH2CO3(Tc), with OH counted in the ionic sum; AdjustpH uses this overload.
        Dim Tc As Double
        Dim i As Integer
        Dim Im As Double = 0
        For i = 1 To mvarImpurities.Count
            Dim s As cSolute
            s = mvarImpurities.Item(i)
            Im = Im + CShort(s.Component.Charge * s.Component.Charge) * s.Concentration.Value / s.Component.WM.Value
            s = Nothing
        Next

        'convert g/L to dimensionless unit for HCO3- Im.
        Dim b As Double
        b = Im * 29.22 'convert from mole/L to dimensionless unit

        'ri5.7.10 1105
        Dim K0, Lamda, Tk, ln_A As Double

        Tc = mvarTemperature.Value
        If mvarTemperature.Unit_Index = 2 Then Tc = (Tc - 32) * 5 / 9
        Tk = Tc + 273.15
        ln_A = 1.00005143702176 + -7.37300817291169E-06 * Tc + -2.8158767373654E-06 * Tc ^ 2 + _
            (7.92342954016285E-07 + -2.84895225565125E-09 * Tc + 2.84159531718951E-11 * Tc ^ 2) * b + _
            (-4.47519211620818E-13 + 3.87353879770305E-15 * Tc + -3.57340640226748E-17 * Tc ^ 2) * _
            b ^ 2
        Lamda = 0.001 * b / ln_A
        K0 = 3404.71 / Tk + 0.032786 * Tk - 14.809 + -0.15747 * Lamda ^ (1 / 3)

        If Lamda > 34.99 Then
            'beyond the range of computation, extrapolation is done as suggested by the author
            K0 = K0 + (-0.000095) * (Tc - 25) ^ 2 + (-0.00355) * (Tc - 25) - 0.014 + (0.0000914286) * (Lamda - 35) ^ 2 + (0.0013143) * (Lamda - 35)
        End If

        pKaH2CO3 = K0
        Exit Function
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:pKaH2CO3")
    End Function

    ''' <summary>
    ''' Differs from pKaHCO3(Tc) by reading the temperature field, converting it when Unit_Index is
    ''' 2, using 273.15, and leaving OH out of the ionic sum.
    ''' </summary>
    Private Function pKaHCO3() As Double
        '(HCO3><H)+(CO3) Ka2
        On Error GoTo Err_Handler
        Dim Tc As Double
        Dim i As Integer
        Dim Im As Double = 0
        For i = 1 To mvarImpurities.Count
            Dim s As cSolute
            s = mvarImpurities.Item(i)
            ' OH is excluded only under this exact Short_Name; any other spelling is counted.
            If s.Component.Short_Name <> "OH" Then 'exclude OH-
                Im = Im + CShort(s.Component.Charge * s.Component.Charge) * s.Concentration.Value / s.Component.WM.Value
            End If
            s = Nothing
        Next

        'convert g/L to dimensionless unit for HCO3- Im.
        Dim b As Double
        b = Im * 29.22

        'ri5.7.10 1105
        Dim K0, Lamda, Tk, ln_A As Double

        Tc = mvarTemperature.Value
        If mvarTemperature.Unit_Index = 2 Then Tc = (Tc - 32) * 5 / 9
        Tk = Tc + 273.15
        ln_A = 1.00005143702176 + -7.37300817291169E-06 * Tc + -2.8158767373654E-06 * Tc ^ 2 + _
            (7.92342954016285E-07 + -2.84895225565125E-09 * Tc + 2.84159531718951E-11 * Tc ^ 2) * b + _
            (-4.47519211620818E-13 + 3.87353879770305E-15 * Tc + -3.57340640226748E-17 * Tc ^ 2) * _
            b ^ 2
        Lamda = 0.001 * b / ln_A
        K0 = 2902.39 / Tk + 0.02379 * Tk - 6.416 + -0.38533 * Lamda ^ (1 / 3) + -0.000193433 * Lamda * Tk + 0.05121 * Lamda

        If Lamda > 34.99 Then
            'beyond the range of computation, extrapolation is done as suggested by the author
            K0 = K0 + (-0.00006) * (Tc - 25) ^ 2 + (-0.0012) * (Tc - 25) + (0.00018381 * (Tc - 25) + 0.0085829) * (Lamda - 35) + (0.00000004 * (Tc - 25) + 0.000102283) * (Lamda - 35) ^ 2
        End If

        pKaHCO3 = K0
        Exit Function
Err_Handler:
        RosaMain.EH.LogError(Err, "cWater:pKaHCO3")
    End Function


End Class
