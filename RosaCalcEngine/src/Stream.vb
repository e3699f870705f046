''' <summary>
''' Holds one process stream's flow, pH, temperature, pressure and per-solute concentrations, and
''' runs the water-chemistry calculations that change them in place. New seeds one solute entry for
''' each component in SysSoluteList at zero concentration. copy_from fills the stream from another
''' stream, and merge_streams fills it from two others. merge_streams then calls Rebalance, which
''' re-solves pH and splits total boron and carbonate into species using the constants from pKaB,
''' pKaHCO3 and pKaH2CO3. AdjustpH and Degasify use the same constants, and Degasify ends with
''' correct_charge_imbalance followed by Rebalance. Each error handler adds a message to EH.colMsg
''' and returns without raising.
''' </summary>
Public Class Stream
    Private mvarFlow As Double 'm3/hr
    Private mvarpH As Double
    Private mvarTemperature As Double 'degC
    ''' <summary>
    ''' Solute table that every calculation reads and writes. Entries are looked up by component ID
    ''' in some places and by 1-based position in others, so the position order matters.
    ''' </summary>
    Private mvarSolutes As colSolutes
    Private mvarID As String
    ''' <summary>
    ''' Stored as Object. Both this link and LoopsTo are only kept by this class and never followed
    ''' here.
    ''' </summary>
    Private mvarFlowsTo As Object 'Stream
    Private mvarLoopsTo As Object 'Stream
    Private mvarPressure As Double
    ''' <summary>
    ''' Set to 0 in New. No method in this class reads it.
    ''' </summary>
    Private mvarCalcFlag As Integer
    Private mvarEndLoop As Boolean
    ''' <summary>
    ''' Class-level variable that serves only as the enumeration variable in New.
    ''' </summary>
    Dim comp As Component
    Public strOwner As String 'Unit ID to which this stream belongs to
    '
    Sub New(ByVal sOwner As String)
        ' Any failure while seeding solutes is logged, and the stream is left partly filled.
        On Error GoTo ErrHandler
        strOwner = sOwner
        mvarSolutes = New colSolutes
        ' Every component starts at zero, so a newly built stream already has Count > 0 unless
        ' SysSoluteList is empty. That decides which branch copy_from and merge_streams take
        ' later.
        For Each comp In SysSoluteList
            mvarSolutes.Add(comp.ID, comp, 0)
        Next
        mvarCalcFlag = 0
        mvarEndLoop = False
        Exit Sub
ErrHandler:
        EH.colMsg.Add("*Exception in Stream:New " & Err.Description)
    End Sub

    Public Property Pressure() As Double
        Get
            Pressure = mvarPressure
        End Get
        Set(ByVal Value As Double)
            mvarPressure = Value
        End Set
    End Property

    Public Property LoopsTo() As Object
        'stream immediately after the loop start
        Get
            LoopsTo = mvarLoopsTo
        End Get
        Set(ByVal value As Object)
            mvarLoopsTo = value
        End Set
    End Property

    '
    Public Property FlowsTo() As Object 'Stream
        'the next stream 
        Get
            FlowsTo = mvarFlowsTo
        End Get
        Set(ByVal value As Object)
            mvarFlowsTo = value
        End Set
    End Property
    '
    Public Property ID() As String
        Get
            ID = mvarID
        End Get
        Set(ByVal value As String)
            mvarID = value
        End Set
    End Property
    '
    Public ReadOnly Property Solute() As colSolutes
        Get
            Solute = mvarSolutes
        End Get
    End Property


    ' 
    '-----------------------------------------------------------------------

    Public Property temperature() As Double
        Get
            temperature = mvarTemperature
        End Get
        Set(ByVal value As Double)
            mvarTemperature = value
        End Set
    End Property

    Public Property pH() As Double
        Get
            pH = mvarpH
        End Get
        Set(ByVal value As Double)
            mvarpH = value
        End Set
    End Property

    Public Property flow() As Double
        Get
            flow = mvarFlow
        End Get
        Set(ByVal value As Double)
            mvarFlow = value
        End Set
    End Property

    Public Property CalcFlag() As Integer
        Get
            CalcFlag = mvarCalcFlag
        End Get
        Set(ByVal Value As Integer)
            mvarCalcFlag = Value
        End Set
    End Property

    Public Property EndLoop() As Boolean
        Get
            EndLoop = mvarEndLoop
        End Get
        Set(ByVal value As Boolean)
            mvarEndLoop = value
        End Set
    End Property


    ''' <summary>
    ''' Starts from a salinity-dependent base value and then applies an exponential temperature
    ''' correction. Total dissolved concentration is the plain sum of all solute concentrations, so
    ''' neutral and charged solutes count equally.
    ''' </summary>
    Public Function kinematic_viscosity() As Double
        Dim i As Short
        Dim kv As Double
        Dim tconc As Double

        On Error GoTo ErrHandler

        tconc = 0
        ' The sum includes every solute, including any with negative concentration, because no
        ' clamping is done here.
        For i = 1 To mvarSolutes.Count
            tconc = tconc + mvarSolutes.Item(i).Concentration
        Next
        ' total concentration is capped at 250000
        If tconc > 250000 Then tconc = 250000
        ' With tconc/1e6 as the variable, zero solutes give 1.004e-6. At the 250000 cap, x = 0.25
        ' gives (1.004 + 0.25446 + 0.16682) * 1e-6 = 1.42528e-6.
        kv = (1.004 + 1.01784 * (tconc / 1000000) + 2.66906 * ((tconc / 1000000) ^ 2)) * 0.000001
        ' The exponent is zero when 1/(273.15 + T) equals the fixed constant. Warmer streams make
        ' the exponent negative and lower the result, and colder streams raise it.
        kinematic_viscosity = kv * Math.Exp(-2187 * (0.00335401643468053 - (1 / (273.15 + mvarTemperature))))
        Exit Function
ErrHandler:
        EH.colMsg.Add("*Exception in Stream:kinematic_viscosity " & Err.Description)
        Exit Function
    End Function

    ''' <summary>
    ''' Forces electroneutrality by scaling all cations down and all anions up, or the reverse, by
    ''' one shared factor. Neutral solutes are left unchanged. Charge is counted as Ionic_Charge *
    ''' Concentration / Molecular_Weight.
    ''' </summary>
    Sub correct_charge_imbalance()

        'simple method

        Dim redundant_charge As Double
        Dim charge_group As Double
        Dim i As Short
        Dim atom_charge As Double
        Dim neutral_Factor As Double

        On Error GoTo ErrHandler

        ' redundant_charge = net charge of the stream
        ' charge_group = absolute charge of the stream
        redundant_charge = 0
        charge_group = 0

        For i = 1 To mvarSolutes.Count
            With mvarSolutes.Item(i)
                ' Negative concentrations are clamped to zero before they count, and the clamped
                ' value stays in the stream.
                If .Concentration < 0 Then .Concentration = 0
                atom_charge = (.Ionic_Charge * .Concentration / .Molecular_Weight)
                redundant_charge = redundant_charge + atom_charge
                charge_group = charge_group + Math.Abs(atom_charge)
            End With
        Next

        ' if there is no charge in ion list then...
        If charge_group = 0 Then Exit Sub

        ' ... otherwise correct to make neutral
        neutral_Factor = redundant_charge / charge_group

        ' neutral_Factor = net/absolute lies between -1 and 1. Example: cation charge 3 and anion
        ' charge -1 give net 2, absolute 4 and factor 0.5. Cations are divided by 1.5 to give 2,
        ' and anions by 0.5 to give -2, so the net is zero.
        For i = 1 To mvarSolutes.Count
            With mvarSolutes.Item(i)
                If .Ionic_Charge < 0 Then
                    'new anion conc
                    .Concentration = .Concentration / (1 - neutral_Factor)

                ElseIf .Ionic_Charge > 0 Then
                    'new cation conc
                    .Concentration = .Concentration / (1 + neutral_Factor)

                End If
            End With
        Next

        Exit Sub
ErrHandler:
        EH.colMsg.Add("*Exception in Stream:correct_charge_imbalance " & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Builds molar amounts of the charged solutes, converts them with a mass-based factor Mf, and
    ''' then applies a correction factor Zf to an ideal term proportional to absolute temperature
    ''' times knot. Only solutes with non-zero Ionic_Charge enter the sums.
    ''' </summary>
    Function osmotic_pressure() As Double

        Dim i As Short, j As Short
        ' The array is sized Count + 1 so indexes 1..Count match the 1-based solute positions.
        ' Index 0 is unused.
        Dim Cn(mvarSolutes.Count) As Double 'concentration in mol/m3
        Dim Cp As Double, Cpn As Double
        Dim Co As Double, knot As Double, Ci As Double
        Dim Mf As Double
        Dim A_T As Double
        Dim I_I As Double
        Dim Zf As Double
        Dim charged As Boolean

        On Error GoTo ErrHandler

        charged = False
        For i = 1 To mvarSolutes.Count

            Cn(i) = mvarSolutes(i).Concentration / mvarSolutes(i).Molecular_Weight
            ' A non-zero charge converts to True, so one charged solute is enough to go on.
            If mvarSolutes(i).Ionic_Charge Then charged = True

        Next
        ' With no charged solute the result is 0 and none of the later terms are evaluated.
        If Not charged Then osmotic_pressure = 0#: Exit Function
        ' The temperature coefficients are zero, so A_T is always 0.47.
        A_T = 0 * mvarTemperature * mvarTemperature + 0 * mvarTemperature + 0.47
        Cp = 0
        knot = 0
        Co = 0
        ' Cp collects z² times moles, knot collects total moles, and Co collects total mass, all
        ' over charged solutes only.
        For i = 1 To mvarSolutes.Count
            Dim solact As Solute = mvarSolutes.Item(i)
            If solact.Ionic_Charge Then
                Cp = Cp + Cn(i) * solact.Ionic_Charge * solact.Ionic_Charge
                knot = knot + Cn(i)
                Co = Co + Cn(i) * solact.Molecular_Weight
            End If
            solact = Nothing
        Next
        ' Mf grows as the charged-solute mass Co approaches 1,000,000. For example, Co = 35000
        ' gives Mf = 1e6/965000 ≈ 1.036.
        Mf = 1000000 / (1000000 - Co)
        ' Cp becomes half the z²-weighted sum, scaled from per-1000 to per-unit by /2000 and
        ' adjusted by Mf.
        Cp = Cp / 2000 * Mf
        knot = knot / 1000 * Mf
        ' Cp is 0 only when every charged solute has zero concentration. Zf is then 1, knot is
        ' also 0, and the result comes out 0.
        If Cp > 0 Then
            Ci = Math.Pow(Cp, 0.5)
            ' I_I is a function of Ci = sqrt(Cp) alone. It is evaluated only for Cp > 0 because Ci
            ' appears cubed in the denominator.
            I_I = 3 / (Ci ^ 3) * (1 + Ci - 1 / (1 + Ci) - 2 * Math.Log(1 + Ci))
            Cpn = 0
            ' Cpn sums Cn(cation) * Cn(anion) over every cation-anion pair.
            For i = 1 To mvarSolutes.Count
                If mvarSolutes.Item(i).Ionic_Charge > 0 Then
                    For j = 1 To mvarSolutes.Count
                        If mvarSolutes.Item(j).Ionic_Charge < 0 Then Cpn = Cpn + Cn(i) * Cn(j)
                    Next
                End If
            Next
            Cpn = Cpn / 1000000 * (Mf ^ 2)
            ' knot is a divisor here. It is positive whenever Cp > 0 because both sums come from
            ' the same charged solutes.
            Zf = 1 - 1.535333333 * A_T * ((Cp ^ 1.5 * I_I - (0.054623 + 0.001676 * mvarTemperature) * Cpn) / knot)
        Else
            Zf = 1
        End If
        ' (1 + Co * 7.2e-7) / Mf adjusts the ideal 1.206 * Kelvin * knot term for the dissolved
        ' charged mass.
        osmotic_pressure = (1 + Co * 0.00000072) / Mf * 1.206 * Zf * (mvarTemperature + 273.15) * knot
        Exit Function
ErrHandler:
        EH.colMsg.Add("*Exception in Stream:osmotic_pressure " & Err.Description)
        Exit Function
    End Function


    ''' <summary>
    ''' Copies pressure, flow, temperature, pH and solute concentrations. ID, strOwner, FlowsTo,
    ''' LoopsTo, CalcFlag and EndLoop are not copied. sLoc is not used by the code.
    ''' </summary>
    Public Sub copy_from(ByRef source_stream As Stream, ByVal sLoc As String)
        'sLoc for debugging purposes to see where it was called from

        Dim i As Short
        Dim first_time As Boolean

        On Error GoTo ErrHandler

        'copies entire stream

        mvarPressure = source_stream.Pressure
        mvarFlow = source_stream.flow
        mvarTemperature = source_stream.temperature
        mvarpH = source_stream.pH
        ' The add branch runs only when this stream has no solutes, which after New means
        ' SysSoluteList was empty.
        first_time = (Me.Solute.Count = 0)
        For i = 1 To source_stream.Solute.Count
            If first_time Then
                Me.Solute.Add(source_stream.Solute(i).ID, source_stream.Solute(i).Component, source_stream.Solute(i).Concentration)
            Else
                ' Otherwise each source solute is found here by ID. An ID missing from this stream
                ' raises an error, and the handler stops the copy partway.
                Me.Solute(source_stream.Solute(i).ID).Concentration = source_stream.Solute(i).Concentration
            End If
        Next i
        Exit Sub

ErrHandler:
        EH.colMsg.Add("*Exception in Stream:copy_from " & Err.Description)
        Exit Sub
    End Sub


    ''' <summary>
    ''' Mixes two feeds into this stream with flow-weighted averages. The combined flow is the sum,
    ''' the pressure is the lower of the two, and the mixed solutes are then re-speciated through
    ''' Rebalance.
    ''' </summary>
    Public Sub merge_streams(ByRef feed1_stream As Stream, ByRef feed2_stream As Stream)

        Dim F1_factor As Double
        Dim F2_factor As Double
        Dim i As Short

        On Error GoTo ErrHandler

        'Combine feed1 and feed2 streams here
        If (feed1_stream.flow + feed2_stream.flow) = 0 Then
            ' Zero total flow would divide by zero, so both feeds are weighted equally instead.
            F1_factor = 0.5
            F2_factor = 0.5
        Else
            F1_factor = feed1_stream.flow / (feed1_stream.flow + feed2_stream.flow)
            F2_factor = feed2_stream.flow / (feed1_stream.flow + feed2_stream.flow)
        End If

        mvarFlow = feed1_stream.flow + feed2_stream.flow
        ' pH is mixed as an average of 10^-pH, and the natural log is divided by ln 10 to get
        ' log10. Example: equal flows at pH 7 and pH 9 give 0.5e-7 + 0.5e-9 = 5.05e-8, which is pH
        ' ≈ 7.30, not 8.
        mvarpH = -CDbl(Math.Log(Math.Pow(10, -feed1_stream.pH) * F1_factor + _
          Math.Pow(10, -feed2_stream.pH) * F2_factor)) / 2.302585093
        mvarTemperature = feed1_stream.temperature * F1_factor + feed2_stream.temperature * F2_factor
        mvarPressure = feed1_stream.Pressure

        ' The lower feed pressure wins.
        If feed2_stream.Pressure < mvarPressure Then mvarPressure = feed2_stream.Pressure

        'if this is the first time this stream is being used, we need to create an entry for all solutes
        If mvarSolutes.Count = 0 Then
            ' Entries are added from feed1 only when this stream starts empty.
            For i = 1 To feed1_stream.Solute.Count
                mvarSolutes.Add(feed1_stream.Solute(i).ID, feed1_stream.Solute(i).Component, 0)
            Next
        End If

        ' Solutes are paired by position, not ID. Both feeds and this stream must list the same
        ' components in the same order, and feed2 must have at least as many entries as feed1.
        For i = 1 To feed1_stream.Solute.Count
            mvarSolutes(i).Concentration = feed1_stream.Solute(i).Concentration * F1_factor + feed2_stream.Solute(i).Concentration * F2_factor
        Next i

        ' The blended concentrations are re-speciated at a re-solved pH, so the stored pH can
        ' differ from the value mixed above.
        Rebalance("Merge")

        Exit Sub
ErrHandler:
        EH.colMsg.Add("*Exception in Stream:merge_streams " & Err.Description)

        Exit Sub
    End Sub


    ''' <summary>
    ''' Returns 1000 regardless of temperature or composition.
    ''' </summary>
    Function Density() As Double
        Density = 1000
        Exit Function
    End Function

    ''' <summary>
    ''' Depends only on temperature, through two empirical fits joined at 20 °C. At 20 °C both fits
    ''' give about 0.001002, so the switch is continuous.
    ''' </summary>
    Function viscosity() As Double

        On Error GoTo ErrHandler

        ' The first fit covers temperatures strictly below 20, and the second covers 20 and above.
        If mvarTemperature < 20 Then
            'fit below 20 degC
            viscosity = 10 ^ (1301 / (998.333 + 8.1855 * (mvarTemperature - 20) + 0.00585 * (mvarTemperature - 20) ^ 2) - 3.30233) / 10
        Else
            'fit for 20 degC and above
            viscosity = 0.001002 * 10 ^ ((1.3272 * (20 - mvarTemperature) - 0.001053 * (mvarTemperature - 20) ^ 2) / (mvarTemperature + 105))
        End If

        Exit Function
ErrHandler:
        EH.colMsg.Add("*Exception in Stream:viscosity " & Err.Description)
        Exit Function
    End Function

    Function diffusivity() As Double
        ' Diffusivity = 1.5E-9 (m2/s) * (T+273.15)/298 * 0.0008904/viscosity

        On Error GoTo ErrHandler

        ' Calls viscosity(), so the result depends only on temperature. Near 24.85 °C, where Tk =
        ' 298, viscosity is about 0.0008935, which gives about 1.49e-9.
        diffusivity = 1.5 * 1.0E-9 * (mvarTemperature + 273.15) / 298# * 0.0008904 / viscosity()
        Exit Function
ErrHandler:
        EH.colMsg.Add("*Exception in Stream:diffusivity " & Err.Description)
        Exit Function
    End Function

    ''' <summary>
    ''' Holds total boron and total carbonate fixed, solves the charge balance for pH by Newton
    ''' iteration, and then rewrites the boron, carbonate and OH concentrations for that pH. Kw is
    ''' fixed at 1e-14. sFrom is not used by the code. All six IDs must be present in the solute
    ''' table.
    ''' </summary>
    Public Sub Rebalance(ByVal sFrom As String)

        'Newton iteration on the charge balance of the boron and carbonate systems
        Const epsilon_b = 1.0E-15
        Const epsilon_a = 0.0001
        Dim i As Integer, count As Integer
        Dim h3bo3_i As Integer
        Dim h2bo3_i As Integer
        Dim h2co3_i As Integer
        Dim hco3_i As Integer
        Dim co3_i As Integer
        Dim oh_i As Integer
        Dim H3BO3_T As Double
        Dim H2BO3_T As Double
        Dim H2CO3_T As Double
        Dim HCO3_T As Double
        Dim CO3_T As Double
        Dim OH_T As Double
        Dim H_T As Double
        Dim OHpH As Double
        Dim HpH As Double
        Dim CB_OH As Double
        Dim CB_H As Double
        Dim B_U As Double
        Dim D_U As Double
        Dim pH_U As Double
        Dim H_U As Double
        Dim H3BO3_U As Double
        Dim H2BO3_U As Double
        Dim H2CO3_U As Double
        Dim HCO3_U As Double
        Dim CO3_U As Double
        Dim OH_U As Double
        Dim WaterNet As Double
        Dim H2CO3_f As Double
        Dim CO3_f As Double
        Dim dH2CO3_f As Double
        Dim dCO3_f As Double
        Dim f0 As Double
        Dim f As Double
        Dim jacobian As Double
        Dim H_tmp As Double
        Dim OH_tmp As Double
        Dim H_new As Double
        Dim OH_new As Double
        Dim pH_new As Double
        Dim pHold As Double
        Dim KB As Double
        Dim K1 As Double
        Dim K2 As Double
        Dim KwfrKB As Double
        Dim KwfrK2 As Double     ' Kw/K2
        Dim Kwfr2K1 As Double     ' Kw/K1

        On Error GoTo ErrHandler

        ' Equilibrium constants come from the current temperature and composition, so they must be
        ' computed before any concentration below is rewritten.
        KB = 10 ^ (-pKaB())
        KwfrKB = 1.0E-14 / KB
        K2 = 10 ^ (-pKaHCO3())
        KwfrK2 = 1.0E-14 / K2
        K1 = 10 ^ (-pKaH2CO3())
        Kwfr2K1 = 1.0E-14 / K1

        'find salts sitting there inside stream

        For i = 1 To mvarSolutes.Count
            ' Each index keeps the last position whose ID matches.
            If mvarSolutes.Item(i).ID = "H3BO3" Then h3bo3_i = i
            If mvarSolutes.Item(i).ID = "H2BO3" Then h2bo3_i = i
            If mvarSolutes.Item(i).ID = "H2CO3" Then h2co3_i = i
            If mvarSolutes.Item(i).ID = "HCO3" Then hco3_i = i
            If mvarSolutes.Item(i).ID = "CO3" Then co3_i = i
            If mvarSolutes.Item(i).ID = "OH" Then oh_i = i
        Next

        ' molar concentrations

        H3BO3_T = mvarSolutes.Item(h3bo3_i).Concentration / (mvarSolutes.Item(h3bo3_i).Molecular_Weight * 1000)
        ' Dividing by Molecular_Weight * 1000 turns each stored concentration into mol per litre.
        H2BO3_T = mvarSolutes.Item(h2bo3_i).Concentration / (mvarSolutes.Item(h2bo3_i).Molecular_Weight * 1000)
        H2CO3_T = mvarSolutes.Item(h2co3_i).Concentration / (mvarSolutes.Item(h2co3_i).Molecular_Weight * 1000)
        HCO3_T = mvarSolutes.Item(hco3_i).Concentration / (mvarSolutes.Item(hco3_i).Molecular_Weight * 1000)
        CO3_T = mvarSolutes.Item(co3_i).Concentration / (mvarSolutes.Item(co3_i).Molecular_Weight * 1000)
        OH_T = mvarSolutes.Item(oh_i).Concentration / (mvarSolutes.Item(oh_i).Molecular_Weight * 1000)

        'set initial value for pH an OH-

        If OH_T < 10 ^ (-5.7) Then

            ' Below 10^-5.7 mol/L the stored OH value is too small to trust, so the stored pH
            ' seeds the search and OH is derived from it. Otherwise pH is taken from OH as 14 +
            ' log10(OH).
            pH_new = mvarpH

            OH_T = 10 ^ (pH_new - 14)
        Else
            pH_new = 14# + Math.Log(OH_T) / Math.Log(10)
        End If

        ' total boron and total carbonate
        B_U = H2BO3_T + H3BO3_T
        ' B_U and D_U stay fixed through the solve. Only their split between species changes.
        D_U = CO3_T + HCO3_T + H2CO3_T

        H_T = 10 ^ (-pH_new)
        ' CB_OH and CB_H are the same charge-balance constant written for the OH- and H+ forms of
        ' the equation.
        OHpH = OH_T - 1.0E-14 / OH_T
        CB_OH = OHpH + H2BO3_T + CO3_T - H2CO3_T
        HpH = H_T - 1.0E-14 / H_T
        CB_H = HpH + H3BO3_T + H2CO3_T - CO3_T

        ' charge balance at neutral pH decides the direction of the search
        H_tmp = 0.0000001
        ' The sign of the balance function at H = 1e-7 decides once, before the loop, whether
        ' Newton runs on H+ (f0 > 0) or on OH- (f0 ≤ 0). The choice does not change between
        ' iterations.
        WaterNet = H_tmp - 1.0E-14 / H_tmp
        H2CO3_f = D_U * H_tmp * H_tmp / (H_tmp * H_tmp + H_tmp * K1 + K1 * K2)
        CO3_f = D_U * K1 * K2 / (H_tmp * H_tmp + H_tmp * K1 + K1 * K2)
        dH2CO3_f = D_U * (2 * H_tmp / (H_tmp * H_tmp + H_tmp * K1 + K1 * K2) - H_tmp * H_tmp * (H_tmp * H_tmp + H_tmp * K1 + K1 * K2) ^ (-2) * (2 * H_tmp + K1))
        dCO3_f = D_U * (-K1 * K2 * (H_tmp * H_tmp + H_tmp * K1 + K1 * K2) ^ (-2) * (2 * H_tmp + K1))
        ' f0 is the H+-form balance evaluated at neutral pH.
        f0 = CB_H - H_tmp * B_U / (H_tmp + KB) - H2CO3_f + CO3_f - WaterNet

        pH_U = pH_new
        count = 0

        ' The loop repeats only while all three hold: |f| > 1e-15, the pH step > 1e-4, and fewer
        ' than 200 passes. Meeting any one of these ends it.
        Do
            pHold = pH_U
            count = count + 1

            ' f is the H+-form residual, and jacobian is its derivative with respect to H,
            ' including the -1 from the H term and -1e-14/H² from OH.
            If f0 > 0 Then
                ' Newton-Raphson step on H+
                H_tmp = 10 ^ (-pH_U)
                WaterNet = H_tmp - 1.0E-14 / H_tmp
                H2CO3_f = D_U * H_tmp * H_tmp / (H_tmp * H_tmp + H_tmp * K1 + K1 * K2)
                CO3_f = D_U * K1 * K2 / (H_tmp * H_tmp + H_tmp * K1 + K1 * K2)
                dH2CO3_f = D_U * (2 * H_tmp / (H_tmp * H_tmp + H_tmp * K1 + K1 * K2) - H_tmp * H_tmp * (H_tmp * H_tmp + H_tmp * K1 + K1 * K2) ^ (-2) * (2 * H_tmp + K1))
                dCO3_f = D_U * (-K1 * K2 * (H_tmp * H_tmp + H_tmp * K1 + K1 * K2) ^ (-2) * (2 * H_tmp + K1))
                f = CB_H - H_tmp * B_U / (H_tmp + KB) - H2CO3_f + CO3_f - WaterNet
                jacobian = -B_U * KB / (H_tmp + KB) ^ 2 - dH2CO3_f + dCO3_f - 1.0E-14 * H_tmp ^ (-2) - 1
                ' When the Newton step gives non-positive H, pH moves one third of the way toward
                ' 7 instead. For example, pH 10 becomes (20 + 7)/3 = 9.
                H_new = H_tmp - f / jacobian
                If H_new > 0 Then
                    pH_U = -Math.Log(H_new) / Math.Log(10)
                Else
                    pH_U = (2 * (-Math.Log(H_tmp) / Math.Log(10)) + 7) / 3
                End If
            Else
                ' Newton-Raphson step on OH-
                OH_tmp = 10 ^ (pH_U - 14)
                WaterNet = OH_tmp - 1.0E-14 / OH_tmp
                H2CO3_f = D_U / (1 + OH_tmp / Kwfr2K1 + OH_tmp * OH_tmp / Kwfr2K1 / KwfrK2)
                CO3_f = D_U / (Kwfr2K1 * KwfrK2 / OH_tmp / OH_tmp + KwfrK2 / OH_tmp + 1)
                dH2CO3_f = -D_U * (1 + OH_tmp / Kwfr2K1 + OH_tmp * OH_tmp / Kwfr2K1 / KwfrK2) ^ (-2) * (1 / Kwfr2K1 + 2 * OH_tmp / Kwfr2K1 / KwfrK2)
                dCO3_f = D_U * (Kwfr2K1 * KwfrK2 / OH_tmp / OH_tmp + KwfrK2 / OH_tmp + 1) ^ (-2) * (Kwfr2K1 * KwfrK2 * (2 * OH_tmp ^ (-3)) + KwfrK2 * OH_tmp ^ (-2))
                f = CB_OH - OH_tmp * B_U / (OH_tmp + KwfrKB) - CO3_f + H2CO3_f - WaterNet
                jacobian = -B_U * KwfrKB / (OH_tmp + KwfrKB) ^ 2 - dCO3_f + dH2CO3_f - 1 - 1.0E-14 / OH_tmp / OH_tmp
                ' This is the mirror step on OH-, using Kw/K ratios in place of K. A non-positive
                ' OH also falls back to moving one third of the way toward 7.
                OH_new = OH_tmp - f / jacobian
                If OH_new > 0 Then
                    pH_U = 14 + Math.Log(OH_new) / Math.Log(10)
                Else
                    pH_U = (2 * (14 + Math.Log(OH_tmp) / Math.Log(10)) + 7) / 3
                End If
            End If

        Loop While Math.Abs(f) > epsilon_b And Math.Abs(pHold - pH_U) > epsilon_a And count < 200

        ' The converged or last-iterated pH becomes the stream's pH.
        mvarpH = pH_U

        ' species distribution at the new pH

        H_U = 10 ^ (-pH_U)
        OH_U = 1.0E-14 / H_U

        ' The acid fraction of boron is H/(H + KB), and the rest is H2BO3, so B_U is preserved
        ' exactly.
        H3BO3_U = B_U * H_U / (H_U + KB)

        H2BO3_U = B_U - H3BO3_U

        ' The carbonate species share the denominator H² + H·K1 + K1·K2, so the three parts always
        ' add back to D_U.
        H2CO3_U = D_U * H_U * H_U / (H_U * H_U + H_U * K1 + K1 * K2)
        HCO3_U = D_U * H_U * K1 / (H_U * H_U + H_U * K1 + K1 * K2)
        CO3_U = D_U * K1 * K2 / (H_U * H_U + H_U * K1 + K1 * K2)


        ' Multiplying by Molecular_Weight * 1000 converts back to the units read at the start.
        mvarSolutes.Item(h3bo3_i).Concentration = H3BO3_U * mvarSolutes.Item(h3bo3_i).Molecular_Weight * 1000
        mvarSolutes.Item(h2bo3_i).Concentration = H2BO3_U * mvarSolutes.Item(h2bo3_i).Molecular_Weight * 1000
        mvarSolutes.Item(h2co3_i).Concentration = H2CO3_U * mvarSolutes.Item(h2co3_i).Molecular_Weight * 1000
        mvarSolutes.Item(hco3_i).Concentration = HCO3_U * mvarSolutes.Item(hco3_i).Molecular_Weight * 1000
        mvarSolutes.Item(co3_i).Concentration = CO3_U * mvarSolutes.Item(co3_i).Molecular_Weight * 1000
        mvarSolutes.Item(oh_i).Concentration = OH_U * mvarSolutes.Item(oh_i).Molecular_Weight * 1000

        Exit Sub
ErrHandler:
        EH.colMsg.Add("*Exception in Stream:Rebalance " & Err.Description)
        Exit Sub
    End Sub


    ''' <summary>
    ''' Combines a salinity-dependent lpKao, a temperature-only lpKa, and an ionic-strength
    ''' correction corr, and returns lpKa + corr - lpKao. ltemp is in °C and Tk is in K.
    ''' </summary>
    Private Function pKaB() As Double
        'Ka(B)
        Dim denom As Double, corr As Double
        Dim k As Short
        Dim Cl As Double
        Dim lpKao As Double, lpKa As Double
        Dim ltemp As Double, Tk As Double
        Dim j As Double

        On Error GoTo ErrHandler

        'get Temp in Kelvin and Centigrade
        ltemp = mvarTemperature
        Tk = ltemp + 273.15

        'ionic strength
        Cl = 0#
        ' OH is left out of the ionic-strength sum.
        For k = 1 To mvarSolutes.Count
            With mvarSolutes.Item(k)
                If .ID <> "OH" Then Cl = Cl + (.Ionic_Charge * .Ionic_Charge) * .Concentration / .Molecular_Weight
            End With
        Next
        ' Dividing by 2000 halves the z²-weighted sum and rescales Concentration/Molecular_Weight
        ' from per-1000 to per-unit.
        Cl = Cl / 2000

        ' Math.Log(Tk)/Math.Log(10) is log10(Tk).
        lpKao = 1573.21 / Tk + 28.6059 + 0.012078 * Tk + _
                        -13.2258 * Math.Log(Tk) / Math.Log(10) + (0.325 + -0.00033 * Tk) * Cl + _
                        -0.0912 * Cl ^ 1.5

        ' Depends only on temperature.
        lpKa = 4217.08490359625 / Tk + (-4.38394037567627#) + 0.0142187353625138 * Tk

        j = -3628000.0 * Math.Sqrt(Cl) / ((0.0008424 * ltemp * ltemp + (-0.3983) * ltemp + 87.73) * Tk) ^ 1.5
        denom = 1 + 181.08 * Math.Sqrt(Cl) / ((0.0008424 * ltemp * ltemp + (-0.3983) * ltemp + 87.73) * Tk) ^ 0.5
        corr = j / denom + (0.266 + 0.00052 * ltemp) * Cl + _
                (-0.035 + -0.000488 * ltemp) * Cl ^ 1.5

        ' At zero salinity Cl = 0, j = 0 and corr = 0, so the result is lpKa - lpKao at that
        ' temperature.
        pKaB = lpKa + corr - lpKao

        Exit Function
ErrHandler:
        EH.colMsg.Add("*Exception in Stream:pKabB " & Err.Description)
        Exit Function
    End Function

    ''' <summary>
    ''' Builds a salinity figure asl from z²-weighted molar amounts, normalises it by the polynomial
    ''' Kh to get Trel, and evaluates a temperature-and-Trel fit. An extra correction applies only
    ''' above Trel 34.99.
    ''' </summary>
    Private Function pKaHCO3() As Double
        ' second dissociation constant of carbonic acid, corrected for salinity

        Dim j As Integer, i As Double
        Dim T As Double, Kh As Double
        Dim Trel As Double, lpKa As Double
        Dim asl As Double, Tk As Double

        On Error GoTo ErrHandler

        ' OH is left out of this sum, unlike in pKaH2CO3, and i is not halved as it is in pKaB.
        For j = 1 To mvarSolutes.Count
            With mvarSolutes.Item(j)
                If .ID <> "OH" Then i = i + (.Ionic_Charge * .Ionic_Charge) * .Concentration / .Molecular_Weight
            End With
        Next

        ' Example: i = 1000 at 25 °C gives asl = 29220, Kh ≈ 1.019 and Trel ≈ 28.7. That is below
        ' the threshold, so lpKa is returned unchanged.
        asl = i * 29.22
        T = mvarTemperature
        Tk = T + 273.15

        Kh = 1.00005143702176 + (-7.37300817291169E-06) * T + (-2.8158767373654E-06) * T ^ 2 + _
                (7.92342954016285E-07 + (-2.84895225565125E-09) * T + _
                2.84159531718951E-11 * T ^ 2) * asl + _
                (-4.47519211620818E-13 + 3.87353879770305E-15 * T + _
                (-3.57340640226748E-17) * T ^ 2) * asl ^ 2

        ' Trel is a scaled salinity that feeds both the lpKa fit and the threshold test.
        Trel = 0.001 * asl / Kh

        lpKa = 2902.39 / Tk + 0.02379 * Tk - 6.416 + (-0.38533) * Trel ^ (1 / 3) + _
                 (-0.000193433) * Trel * Tk + 0.05121 * Trel

        ' Above the threshold, terms in (T - 25) and (Trel - 35) are added. Both vanish at T = 25
        ' and Trel = 35, so the two branches nearly match at the switch.
        If Trel > 34.99 Then

            pKaHCO3 = lpKa + (-0.00006) * (T - 25) ^ 2 + (-0.0012) * (T - 25) + _
                     ((0.00018381 * (T - 25)) + 0.0085829) * (Trel - 35) + _
                     ((0.00000004 * (T - 25)) + 0.000102283) * (Trel - 35) ^ 2

        Else

            pKaHCO3 = lpKa

        End If

        Exit Function
ErrHandler:
        EH.colMsg.Add("*Exception in Stream:pKaHCO3 " & Err.Description)
        Exit Function
    End Function


    ''' <summary>
    ''' Same salinity steps as pKaHCO3, but with a different lpKa fit and a different correction
    ''' above Trel 34.99.
    ''' </summary>
    Private Function pKaH2CO3() As Double
        ' first dissociation constant of carbonic acid, corrected for salinity

        Dim j As Integer, i As Double
        Dim T As Double, Kh As Double
        Dim Trel As Double, lpKa As Double
        Dim asl As Double, Tk As Double

        On Error GoTo ErrHandler

        ' OH is included in this sum, so the salinity here can differ from the figure in pKaHCO3.
        For j = 1 To mvarSolutes.Count
            With mvarSolutes.Item(j)
                i = i + (.Ionic_Charge * .Ionic_Charge) * .Concentration / .Molecular_Weight
            End With
        Next

        asl = i * 29.22
        T = mvarTemperature
        Tk = T + 273.15

        Kh = 1.00005143702176 + (-7.37300817291169E-06) * T + (-2.8158767373654E-06) * T ^ 2 + _
                (7.92342954016285E-07 + (-2.84895225565125E-09) * T + _
                2.84159531718951E-11 * T ^ 2) * asl + _
                (-4.47519211620818E-13 + 3.87353879770305E-15 * T + _
                (-3.57340640226748E-17) * T ^ 2) * asl ^ 2

        Trel = 0.001 * asl / Kh

        lpKa = 3404.71 / Tk + 0.032786 * Tk - 14.809 + (-0.15747) * Trel ^ (1 / 3)

        ' At T = 25 and Trel = 35 the correction reduces to -0.014, so this branch is offset from
        ' lpKa at the switch.
        If Trel > 34.99 Then

            pKaH2CO3 = lpKa + _
                      (-0.000095) * (T - 25) ^ 2 + (-0.00355) * (T - 25) - 0.014 + _
                     0.0000914286 * (Trel - 35) ^ 2 + 0.0013143 * (Trel - 35)

        Else

            pKaH2CO3 = lpKa

        End If

        Exit Function
ErrHandler:
        EH.colMsg.Add("*Exception in Stream:pKaH2CO3 " & Err.Description)
        Exit Function
    End Function


    ''' <summary>
    ''' Finds how much NaOH, HCl or H2SO4 moves the stream to the target pH with totals of boron and
    ''' carbonate held fixed. It then re-speciates at that pH, adds the counter-ion, and returns the
    ''' dose through DosingAmount. pH and DosingChem are only read.
    ''' </summary>
    Public Sub AdjustpH(ByRef pH As Double, ByRef DosingChem As String, ByRef DosingAmount As Double)

        Dim B_T As Double
        Dim D_T As Double
        Dim f0 As Double
        Dim oh_Neq As Double
        Dim massH As Double
        Dim H2BO3_T As Double
        Dim CO3_T As Double
        Dim H_T As Double
        Dim H2CO3_T As Double
        Dim H3BO3_T As Double
        Dim HCO3_T As Double
        Dim OH_T As Double
        Dim H2BO3_U As Double
        Dim CO3_U As Double
        Dim H_U As Double
        Dim H2CO3_U As Double
        Dim H3BO3_U As Double
        Dim HCO3_U As Double
        Dim OH_U As Double

        Dim i As Integer
        Dim KB As Double
        Dim K1 As Double
        Dim K2 As Double
        Dim KwfrKB As Double
        Dim KwfrK2 As Double     ' Kw/K2
        Dim Kwfr2K1 As Double       ' Kw/K1

        Dim h3bo3_i As Integer
        Dim h2bo3_i As Integer
        Dim h2co3_i As Integer
        Dim hco3_i As Integer
        Dim co3_i As Integer
        Dim oh_i As Integer
        Dim too_i As Integer
        Dim aniondesc_i As Integer
        Dim aniondesc As String

        On Error GoTo ErrHandler

        ' Writes the request to the file numbered LogFile before any calculation.
        PrintLine(LogFile, "Stream:AdjustpH")
        PrintLine(LogFile, " pH=" & pH & " DosingAmount=" & DosingAmount & " DosingChem=" & DosingChem)


        KB = 10 ^ (-pKaB())
        KwfrKB = 1.0E-14 / KB

        K2 = 10 ^ (-pKaHCO3())
        KwfrK2 = 1.0E-14 / K2

        K1 = 10 ^ (-pKaH2CO3())
        Kwfr2K1 = 1.0E-14 / K1


        ' too_i converts the proton-balance change into moles of chemical: -1 for the base and +1
        ' or 2 for the acids. aniondesc is the ID of the ion whose concentration receives the
        ' dose.
        Select Case DosingChem
            Case "NaOH"
                too_i = -1
                aniondesc = "NA"
            Case "HCl"
                too_i = 1
                aniondesc = "CL"
            Case "H2SO4"
                too_i = 2
                aniondesc = "SO4"
        End Select

        ' get solute pointer here for adjusting anion like Na, Cl or SO4

        For i = 1 To mvarSolutes.Count
            ' aniondesc_i must resolve to an existing solute, or the later update fails into the
            ' handler.
            If mvarSolutes.Item(i).ID = aniondesc Then aniondesc_i = i
            If mvarSolutes.Item(i).ID = "H3BO3" Then h3bo3_i = i
            If mvarSolutes.Item(i).ID = "H2BO3" Then h2bo3_i = i
            If mvarSolutes.Item(i).ID = "H2CO3" Then h2co3_i = i
            If mvarSolutes.Item(i).ID = "HCO3" Then hco3_i = i
            If mvarSolutes.Item(i).ID = "CO3" Then co3_i = i
            If mvarSolutes.Item(i).ID = "OH" Then oh_i = i
        Next

        ' molar concentrations

        H3BO3_T = mvarSolutes.Item(h3bo3_i).Concentration / (mvarSolutes.Item(h3bo3_i).Molecular_Weight * 1000)
        H2BO3_T = mvarSolutes.Item(h2bo3_i).Concentration / (mvarSolutes.Item(h2bo3_i).Molecular_Weight * 1000)
        H2CO3_T = mvarSolutes.Item(h2co3_i).Concentration / (mvarSolutes.Item(h2co3_i).Molecular_Weight * 1000)
        HCO3_T = mvarSolutes.Item(hco3_i).Concentration / (mvarSolutes.Item(hco3_i).Molecular_Weight * 1000)
        CO3_T = mvarSolutes.Item(co3_i).Concentration / (mvarSolutes.Item(co3_i).Molecular_Weight * 1000)
        OH_T = mvarSolutes.Item(oh_i).Concentration / (mvarSolutes.Item(oh_i).Molecular_Weight * 1000)

        ' The starting H+ comes from the stored pH, while the starting OH is the stored OH
        ' concentration.
        H_T = 10 ^ (-mvarpH)

        ' total boron and total carbonate
        B_T = H2BO3_T + H3BO3_T
        D_T = CO3_T + HCO3_T + H2CO3_T

        ' species distribution at the target pH
        H_U = 10 ^ (-pH)
        OH_U = 1.0E-14 / H_U
        ' Species at the target pH use the same fraction formulas as Rebalance.
        H3BO3_U = B_T * H_U / (H_U + KB)
        H2BO3_U = B_T - H3BO3_U
        H2CO3_U = D_T * H_U * H_U / (H_U * H_U + H_U * K1 + K1 * K2)
        HCO3_U = D_T * H_U * K1 / (H_U * H_U + H_U * K1 + K1 * K2)
        CO3_U = D_T * K1 * K2 / (H_U * H_U + H_U * K1 + K1 * K2)

        ' change in proton balance
        f0 = H_U - H_T - (OH_U - OH_T) + (H3BO3_U - H3BO3_T) + (2 * CO3_T + HCO3_T - (2 * CO3_U + HCO3_U))
        ' Raising pH makes every term of f0 negative, so the base's -1 gives a positive dose.
        ' Lowering pH gives a positive f0 and a positive dose for either acid.
        oh_Neq = f0 / too_i

        ' A chemical that cannot move pH in the requested direction gives oh_Neq ≤ 0. Nothing is
        ' changed and the dose is reported as 0.
        If oh_Neq > 0 Then
            mvarpH = pH
            ' The counter-ion rises by oh_Neq mol/L, converted back to concentration units.
            mvarSolutes.Item(aniondesc_i).Concentration = mvarSolutes.Item(aniondesc_i).Concentration + oh_Neq * mvarSolutes.Item(aniondesc_i).Molecular_Weight * 1000

            mvarSolutes.Item(h3bo3_i).Concentration = H3BO3_U * mvarSolutes.Item(h3bo3_i).Molecular_Weight * 1000
            mvarSolutes.Item(h2bo3_i).Concentration = H2BO3_U * mvarSolutes.Item(h2bo3_i).Molecular_Weight * 1000
            mvarSolutes.Item(h2co3_i).Concentration = H2CO3_U * mvarSolutes.Item(h2co3_i).Molecular_Weight * 1000
            mvarSolutes.Item(hco3_i).Concentration = HCO3_U * mvarSolutes.Item(hco3_i).Molecular_Weight * 1000
            mvarSolutes.Item(co3_i).Concentration = CO3_U * mvarSolutes.Item(co3_i).Molecular_Weight * 1000
            mvarSolutes.Item(oh_i).Concentration = OH_U * mvarSolutes.Item(oh_i).Molecular_Weight * 1000

            ' massH is the chemical's formula mass: counter-ion plus OH, plus 1 for HCl, or plus 2
            ' for H2SO4.
            Select Case DosingChem
                Case "NaOH"
                    massH = mvarSolutes.Item(aniondesc_i).Molecular_Weight + mvarSolutes.Item(oh_i).Molecular_Weight
                Case "HCl"
                    massH = mvarSolutes.Item(aniondesc_i).Molecular_Weight + 1
                Case "H2SO4"
                    massH = mvarSolutes.Item(aniondesc_i).Molecular_Weight + 2
            End Select
            ' Example: oh_Neq = 0.001 for HCl with a CL molecular weight of 35.45 gives massH
            ' 36.45 and DosingAmount 36.45, while CL rises by 35.45.
            DosingAmount = oh_Neq * massH * 1000
            Exit Sub
        End If
        ' Reached only when no dose applies.
        DosingAmount = 0
        Exit Sub

ErrHandler:
        EH.colMsg.Add("*Exception in Stream:AdjustpH " & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Removes carbonate from solution, either down to a Henry's-law equilibrium or by a given
    ''' fraction, and sets a new pH from the alkalinity it leaves behind. It then rebalances charge
    ''' and re-speciates. sFrom is not used by the code.
    ''' </summary>
    Public Sub Degasify(ByRef DegasToEquilib As Boolean, ByRef DegasParam As Double, ByVal sFrom As String)
        Dim i As Integer
        Dim h2co3_i As Integer
        Dim hco3_i As Integer
        Dim co3_i As Integer
        Dim oh_i As Integer
        Dim KH As Double
        Dim CT As Double
        Dim Alk As Double
        Dim dco3 As Double
        Dim Dkw As Double
        Dim CO3_T As Double
        Dim H_U As Double
        Dim H2CO3_T As Double
        Dim HCO3_T As Double
        Dim OH_T As Double
        Dim CO3_U As Double
        Dim H_L As Double
        Dim H2CO3_U As Double
        Dim HCO3_U As Double
        Dim OH_L As Double
        Dim pH_L As Double
        Dim dh2co3 As Double
        Dim h2co3e As Double
        Dim pH_U As Double
        Dim Temp_K As Double
        Dim total_conc As Double

        On Error GoTo ErrHandler

        For i = 1 To mvarSolutes.Count
            If mvarSolutes.Item(i).ID = "H2CO3" Then h2co3_i = i
            If mvarSolutes.Item(i).ID = "HCO3" Then hco3_i = i
            If mvarSolutes.Item(i).ID = "CO3" Then co3_i = i
            If mvarSolutes.Item(i).ID = "OH" Then oh_i = i
        Next

        H2CO3_T = mvarSolutes.Item(h2co3_i).Concentration / (mvarSolutes.Item(h2co3_i).Molecular_Weight * 1000)
        HCO3_T = mvarSolutes.Item(hco3_i).Concentration / (mvarSolutes.Item(hco3_i).Molecular_Weight * 1000)
        CO3_T = mvarSolutes.Item(co3_i).Concentration / (mvarSolutes.Item(co3_i).Molecular_Weight * 1000)
        OH_T = mvarSolutes.Item(oh_i).Concentration / (mvarSolutes.Item(oh_i).Molecular_Weight * 1000)

        ' Seeds the pH the same way Rebalance does: from stored pH when OH is below 10^-5.7,
        ' otherwise from OH.
        If OH_T < 10 ^ (-5.7) Then
            pH_U = mvarpH
            OH_T = 10 ^ (pH_U - 14)
        Else
            pH_U = 14# + Math.Log(OH_T) / Math.Log(10)
        End If

        H_U = 10 ^ (-pH_U)
        CT = CO3_T + HCO3_T + H2CO3_T
        Alk = 2 * CO3_T + HCO3_T

        ' In equilibrium mode the remaining H2CO3 is KH * DegasParam, but never more than the
        ' carbon present. Otherwise DegasParam is the fraction removed, so 0.8 leaves 20% of CT.
        If DegasToEquilib Then
            total_conc = 0
            For i = 1 To mvarSolutes.Count
                total_conc = total_conc + mvarSolutes.Item(i).Concentration
            Next
            Temp_K = temperature + 273.15
            ' KH depends on Kelvin temperature and on the sum of all solute concentrations.
            KH = Math.Exp(-574.70126# + 21541.52 / Temp_K + -0.0001478 * Temp_K * Temp_K + 89.892 * Math.Log(Temp_K) + total_conc / 1000 * (0.029941 + -0.0002746 * Temp_K + 0.0000005 * Temp_K * Temp_K))
            h2co3e = KH * DegasParam
            If (h2co3e < CT) Then
                dh2co3 = h2co3e
            Else
                dh2co3 = CT
            End If
        Else
            'DegasParam = fraction of carbon removed
            dh2co3 = CT * (1 - DegasParam)
        End If

        ' Dkw is the old carbonate alkalinity plus the old excess of OH over H.
        dco3 = 1.0E-14 / H_U - H_U
        Dkw = Alk + dco3
        ' Takes the positive root of H² + Dkw·H - 1e-14 = 0, so that OH - H after degassing equals
        ' Dkw. For example, Dkw = 0 gives H = 1e-7 and pH 7.
        pH_L = -Math.Log(((-Dkw + Math.Sqrt(Math.Pow(Dkw, 2) + 4.0E-14)) / 2)) / Math.Log(10)
        H_L = 10 ^ (-pH_L)

        OH_L = 1.0E-14 / H_L


        ' All remaining carbon is placed in H2CO3 for now, and Rebalance redistributes it by pH
        ' afterwards.
        H2CO3_U = dh2co3
        HCO3_U = 0  'because is a gas now
        CO3_U = 0   'because is a gas now

        mvarpH = pH_L

        mvarSolutes.Item(h2co3_i).Concentration = H2CO3_U * mvarSolutes.Item(h2co3_i).Molecular_Weight * 1000
        mvarSolutes.Item(hco3_i).Concentration = HCO3_U * mvarSolutes.Item(hco3_i).Molecular_Weight * 1000
        mvarSolutes.Item(co3_i).Concentration = CO3_U * mvarSolutes.Item(co3_i).Molecular_Weight * 1000
        mvarSolutes.Item(oh_i).Concentration = OH_L * mvarSolutes.Item(oh_i).Molecular_Weight * 1000
        ' Charges are rescaled to neutrality before Rebalance. Rebalance then re-seeds pH from the
        ' new OH if it is above its threshold, or from pH_L otherwise.
        correct_charge_imbalance()
        Rebalance("Degas")
        Exit Sub
ErrHandler:
        EH.colMsg.Add("*Exception in Stream:Degasify " & Err.Description)
        Exit Sub
    End Sub
End Class
