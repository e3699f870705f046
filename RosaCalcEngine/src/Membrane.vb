''' <summary>
''' Computes how much of each solute passes from a feed stream through a membrane into a permeate
''' stream, given per-solute B values and a water flux. The constructor builds three zeroed
''' reference B-value collections, sorts the system solutes into cation and anion index lists and
''' records the positions of Mg, Ca, Sr, Ba, Na, boric acid and silica. CalculateDms has to run
''' after the feed stream is set and before perform_calculations. It blends the three reference
''' collections by feed composition, applies pH and temperature corrections into B_value, and sorts
''' the cation and anion lists by B value. perform_calculations then pairs ions in that sorted order
''' and writes every permeate concentration.
''' </summary>
Public Class Membrane

    ''' <summary>
    ''' Solutes here are read by the positions recorded from SysSoluteList, so both lists must hold
    ''' the same solutes in the same order.
    ''' </summary>
    Dim mvarFeed_Stream As Stream
    ''' <summary>
    ''' perform_calculations writes to this stream's Solute list by the feed's positions, so it
    ''' needs at least as many solutes as the feed.
    ''' </summary>
    Dim mvarPermeate_Stream As Stream
    Dim mvarInitial_Performance_Factor As Double    'Initial Performance Factor
    Dim mvarA_value As Double    'membrane water permeability coeff
    ''' <summary>
    ''' Reference B values per solute, looked up by solute position in CalculateDms; the Na set is
    ''' weighted by 2 times the molar Na concentration and the Mg and Ca sets by KforMg and KforCa.
    ''' </summary>
    Dim mvarB_value_Na_stream As colBvalues
    Dim mvarB_value_Mg_stream As colBvalues
    Dim mvarB_value_Ca_stream As colBvalues
    Dim mvarPressure_Limit As Double
    Dim mvarID As String
    Dim mvarFouling_Factor As Double
    Dim mvarLeakage_Factor As Double
    ' below membrane polymer related vars
    Dim mvarPercentPolysulfoneSolids As Double
    Dim mvarATCFlo As Double    'A temp correction factor, low temp side
    Dim mvarATCFhi As Double    'A temp correction factor, high temp side
    ''' <summary>
    ''' temperature_correction_factor uses the Lo value as its exponent coefficient when the feed is
    ''' at or below 25 and the Hi value above 25.
    ''' </summary>
    Dim mvarBTCFlo As Double    'B temp correction factor, low temp side
    Dim mvarBTCFhi As Double    'B temp correction factor, high temp side
    ''' <summary>
    ''' Calc type 1 reads A to D as a cubic in pH and E as a per-unit pH slope; calc type 2 uses all
    ''' seven in the clamped pH and osmotic pressure terms.
    ''' </summary>
    Dim mvarpH_A As Double    'coefficients for pH B value calc
    Dim mvarpH_B As Double
    Dim mvarpH_C As Double
    Dim mvarpH_D As Double
    Dim mvarpH_E As Double
    Dim mvarpH_F As Double
    Dim mvarpH_G As Double
    ''' <summary>
    ''' CalculateDms handles 0, 1 and 2; any other value skips the pH step the same way 0 does.
    ''' </summary>
    Dim mvarpH_CalcType As Integer    '0 for no pH effects on B values etc.
    ' below locally declared vars
    Dim number_of_positive_ions As Short
    Dim number_of_negative_ions As Short
    Dim number_of_neutral_species As Short
    ''' <summary>
    ''' Both arrays are 1-based lists of solute positions, with slot 0 unused, and CalculateDms
    ''' reorders them by ascending B value.
    ''' </summary>
    Dim pos() As Short
    Dim neg() As Short
    ''' <summary>
    ''' Molar weights used to blend the Na, Mg and Ca reference sets; the main blend uses a literal
    ''' 2 for Na, equal to KforNa.
    ''' </summary>
    Const KforNa As Short = 2
    Const KforMg As Double = 6.6
    Const KforCa As Double = 10.4
    ''' <summary>
    ''' Sized Count+1 so 1-based solute positions fit; every entry is zero until CalculateDms fills
    ''' it.
    ''' </summary>
    Dim B_value() As Double
    '
    Dim MgIndex, CaIndex, NaIndex, SrIndex, BaIndex, BoronIndex, SiIndex As Short
    '
    Sub New()

        ' On failure the message is queued in EH.colMsg and the object is left partly built.
        On Error GoTo ErrorHandler

        Dim sol As New Component
        Dim i As Short

        ' B value stream holds the B value data for sodium
        mvarB_value_Na_stream = New colBvalues
        ' Every entry starts at zero, so unless a caller replaces the collection, the Na set adds
        ' nothing to the blended B value.
        For Each sol In SysSoluteList
            mvarB_value_Na_stream.Add(sol.ID, 0, sol)
        Next sol

        ' B value stream holds the B value data for magnesium
        mvarB_value_Mg_stream = New colBvalues
        For Each sol In SysSoluteList
            mvarB_value_Mg_stream.Add(sol.ID, 0, sol)
        Next sol

        ' B value stream holds the B value data for calcium
        mvarB_value_Ca_stream = New colBvalues
        For Each sol In SysSoluteList
            mvarB_value_Ca_stream.Add(sol.ID, 0, sol)
        Next sol

        ' B_value is redimensioned here, so any values from a previous object state are cleared.
        ReDim B_value(SysSoluteList.Count)
        number_of_positive_ions = 0 : number_of_negative_ions = 0 : number_of_neutral_species = 0
        MgIndex = 0 : CaIndex = 0 : NaIndex = 0
        SrIndex = 0 : BaIndex = 0 : BoronIndex = 0
        SiIndex = 0

        ' Classification goes by sign of charge. For example, charges +1, -1, 0, +2 on solutes 1
        ' to 4 give pos = {1, 4}, neg = {2} and one neutral.
        For i = 1 To SysSoluteList.Count
            If SysSoluteList.Item(i).Ionic_Charge > 0 Then
                number_of_positive_ions = number_of_positive_ions + 1
                ' Each cation grows the array by one slot while keeping earlier entries.
                ReDim Preserve pos(number_of_positive_ions)
                pos(number_of_positive_ions) = i
            ElseIf SysSoluteList.Item(i).Ionic_Charge < 0 Then
                number_of_negative_ions = number_of_negative_ions + 1
                ReDim Preserve neg(number_of_negative_ions)
                neg(number_of_negative_ions) = i
            Else
                number_of_neutral_species = number_of_neutral_species + 1
            End If

            ' IDs match regardless of case; an index of 0 means the species is absent, and a later
            ' duplicate ID overwrites an earlier match.
            If UCase(SysSoluteList.Item(i).ID) = "MG" Then MgIndex = i
            If UCase(SysSoluteList.Item(i).ID) = "CA" Then CaIndex = i
            If UCase(SysSoluteList.Item(i).ID) = "SR" Then SrIndex = i
            If UCase(SysSoluteList.Item(i).ID) = "BA" Then BaIndex = i
            If UCase(SysSoluteList.Item(i).ID) = "NA" Then NaIndex = i
            If UCase(SysSoluteList.Item(i).ID) = "H3BO3" Then BoronIndex = i
            If UCase(SysSoluteList.Item(i).ID) = "SIO2" Then SiIndex = i

        Next i

        ' Default named streams; the write-only properties below can replace them.
        mvarFeed_Stream = New Stream("Membrane.Feed")
        mvarPermeate_Stream = New Stream("Membrane.Permeate")

        Exit Sub

ErrorHandler:
        EH.colMsg.Add("*Exception in Membrane:New: " & Err.Description, , , )

    End Sub

    ' properties

    Public WriteOnly Property Feed_Stream() As Stream
        Set(ByVal Value As Stream)
            ' Feed composition, pH and temperature all feed into B_value, so CalculateDms must run
            ' again after the feed changes.
            mvarFeed_Stream = Value
        End Set
    End Property

    Public WriteOnly Property Permeate_Stream() As Stream
        Set(ByVal Value As Stream)
            mvarPermeate_Stream = Value
        End Set
    End Property

    Public Property ID() As String
        Get
            ID = mvarID
        End Get
        Set(ByVal Value As String)
            mvarID = Value
        End Set
    End Property

    Public Property Pressure_Limit() As Double
        Get
            Pressure_Limit = mvarPressure_Limit
        End Get
        Set(ByVal Value As Double)
            mvarPressure_Limit = Value
        End Set
    End Property

    ''' <summary>
    ''' CalculateDms reads this collection by solute position, so a replacement must list entries in
    ''' system solute order.
    ''' </summary>
    Public Property B_value_Ca_stream() As colBvalues
        Get
            B_value_Ca_stream = mvarB_value_Ca_stream
        End Get
        Set(ByVal Value As colBvalues)
            mvarB_value_Ca_stream = Value
        End Set
    End Property

    Public Property B_value_Mg_stream() As colBvalues
        Get
            B_value_Mg_stream = mvarB_value_Mg_stream
        End Get
        Set(ByVal Value As colBvalues)
            mvarB_value_Mg_stream = Value
        End Set
    End Property

    Public Property B_value_Na_stream() As colBvalues
        Get
            B_value_Na_stream = mvarB_value_Na_stream
        End Get
        Set(ByVal Value As colBvalues)
            mvarB_value_Na_stream = Value
        End Set
    End Property

    Public Property A_value() As Double
        Get
            A_value = mvarA_value
        End Get
        Set(ByVal Value As Double)
            mvarA_value = Value
        End Set
    End Property

    Public Property Initial_Performance_Factor() As Double
        Get
            Initial_Performance_Factor = mvarInitial_Performance_Factor
        End Get
        Set(ByVal Value As Double)
            mvarInitial_Performance_Factor = Value
        End Set
    End Property

    Public Property leakage_factor() As Double
        Get
            leakage_factor = mvarLeakage_Factor
        End Get
        Set(ByVal Value As Double)
            mvarLeakage_Factor = Value
        End Set
    End Property

    Public Property Fouling_Factor() As Double
        Get
            Fouling_Factor = mvarFouling_Factor
        End Get
        Set(ByVal Value As Double)
            mvarFouling_Factor = Value
        End Set
    End Property

    Public Property PercentPolysulfoneSolids() As Double
        Get
            PercentPolysulfoneSolids = mvarPercentPolysulfoneSolids
        End Get
        Set(ByVal Value As Double)
            mvarPercentPolysulfoneSolids = Value
        End Set
    End Property

    Public Property A_TCF_Factor_Lo() As Double
        Get
            A_TCF_Factor_Lo = mvarATCFlo
        End Get
        Set(ByVal Value As Double)
            mvarATCFlo = Value
        End Set
    End Property

    Public Property A_TCF_Factor_Hi() As Double
        Get
            A_TCF_Factor_Hi = mvarATCFhi
        End Get
        Set(ByVal Value As Double)
            mvarATCFhi = Value
        End Set
    End Property

    Public Property B_TCF_Factor_Lo() As Double
        Get
            B_TCF_Factor_Lo = mvarBTCFlo
        End Get
        Set(ByVal Value As Double)
            mvarBTCFlo = Value
        End Set
    End Property

    Public Property B_TCF_Factor_Hi() As Double
        Get
            B_TCF_Factor_Hi = mvarBTCFhi
        End Get
        Set(ByVal Value As Double)
            mvarBTCFhi = Value
        End Set
    End Property

    Public Property pH_A() As Double
        Get
            pH_A = mvarpH_A
        End Get
        Set(ByVal Value As Double)
            mvarpH_A = Value
        End Set
    End Property

    Public Property pH_B() As Double
        Get
            pH_B = mvarpH_B
        End Get
        Set(ByVal Value As Double)
            mvarpH_B = Value
        End Set
    End Property

    Public Property pH_C() As Double
        Get
            pH_C = mvarpH_C
        End Get
        Set(ByVal Value As Double)
            mvarpH_C = Value
        End Set
    End Property

    Public Property pH_D() As Double
        Get
            pH_D = mvarpH_D
        End Get
        Set(ByVal Value As Double)
            mvarpH_D = Value
        End Set
    End Property

    Public Property pH_E() As Double
        Get
            pH_E = mvarpH_E
        End Get
        Set(ByVal Value As Double)
            mvarpH_E = Value
        End Set
    End Property

    Public Property pH_F() As Double
        Get
            pH_F = mvarpH_F
        End Get
        Set(ByVal Value As Double)
            mvarpH_F = Value
        End Set
    End Property

    Public Property pH_G() As Double
        Get
            pH_G = mvarpH_G
        End Get
        Set(ByVal Value As Double)
            mvarpH_G = Value
        End Set
    End Property

    Public Property pH_CalcType() As Integer
        Get
            pH_CalcType = mvarpH_CalcType
        End Get
        Set(ByVal Value As Integer)
            mvarpH_CalcType = Value
        End Set
    End Property

    ' methods

    Public Sub perform_calculations(ByRef Flux As Double)

        ' this routine calculates species ion flux across the semi-permeable membrane and the
        ' permeate concentration via species inputs: feed concentrations, B-values and water flux.
        ' cations and anions are paired in sequence of their B-values

        On Error GoTo ErrorHandler

        ' Global counter of how many times this routine has been called.
        lMembraneCnt = lMembraneCnt + 1

        ' local defs for concentrations, fluxes
        Dim zbeela As Double
        ' Molar concentrations: feed concentration divided by molecular weight. Element 0 is
        ' unused.
        Dim FeedConc(mvarFeed_Stream.Solute.Count) As Double
        Dim index As Short
        Dim pindex, nindex As Short
        Dim pconc, nconc As Double
        Dim pcharge, ncharge As Integer
        ' Accumulates the molar permeate concentration of each ion as pairs are consumed.
        Dim wafeedconc(mvarFeed_Stream.Solute.Count) As Double
        Dim pcount, ncount As Integer

        ' The pairing runs only when at least one cation exists; otherwise charged solutes get a
        ' permeate concentration of zero unless touched by the divalent step.
        If number_of_positive_ions > 0 Then
            For index = 1 To mvarFeed_Stream.Solute.Count
                With mvarFeed_Stream.Solute.Item(index)
                    FeedConc(index) = .Concentration / .Molecular_Weight
                    wafeedconc(index) = 0
                End With
            Next index

            ' Pairing starts with the lowest-B cation and anion, because CalculateDms sorted pos
            ' and neg.
            pcount = 1 : ncount = 1
            pindex = pos(pcount)
            nindex = neg(ncount)
            pconc = FeedConc(pindex)
            nconc = FeedConc(nindex)
            pcharge = mvarFeed_Stream.Solute.Item(pindex).Ionic_Charge
            ncharge = mvarFeed_Stream.Solute.Item(nindex).Ionic_Charge
            ' Each pass uses up the charge equivalents of one ion. The loop ends when either list
            ' runs out, and whatever remains of the other ion's concentration adds no passage.
            Do
                ' The pair's combined B value is (zp - zn) / (zp / Bn - zn / Bp); a zero in either
                ' B value makes the pair pass nothing.
                If B_value(pindex) = 0 Or B_value(nindex) = 0 Then
                    zbeela = 0
                Else
                    ' Example: a +1 cation with B 2 and a -1 anion with B 4 gives 2 / (0.25 + 0.5)
                    ' = 2.667; with Flux 10 the passed fraction is 2.667 / 12.667, about 0.21.
                    zbeela = (pcharge - ncharge) / ((pcharge / B_value(nindex)) - (ncharge / B_value(pindex)))
                End If
                ' The ion with fewer charge equivalents is consumed first. For example, 0.01 mol/L
                ' of +1 against 0.015 of -1 consumes the cation and leaves 0.005 of the anion.
                If -ncharge * nconc > pcharge * pconc Then

                    wafeedconc(pindex) = wafeedconc(pindex) + pconc * (zbeela / (zbeela + Flux))
                    ' pcharge / ncharge is negative, so this adds the anion amount that balances
                    ' the cation's charge: pconc times zp / |zn|.
                    wafeedconc(nindex) = wafeedconc(nindex) - pconc * (pcharge / ncharge) * (zbeela / (zbeela + Flux))
                    ' This reduces nconc, because the charge ratio is negative.
                    nconc = nconc + (pcharge / ncharge) * pconc
                    pconc = 0
                    pcount = pcount + 1
                    ' If no cation is left, pindex keeps its old value and the loop ends on its
                    ' pcount test.
                    If pcount <= number_of_positive_ions Then
                        pindex = pos(pcount)
                        pconc = FeedConc(pindex)
                        pcharge = mvarFeed_Stream.Solute.Item(pindex).Ionic_Charge
                    End If
                Else

                    ' Mirror of the cation branch: the cation gains the amount that balances the
                    ' anion's charge.
                    wafeedconc(pindex) = wafeedconc(pindex) - nconc * (ncharge / pcharge) * (zbeela / (zbeela + Flux))
                    wafeedconc(nindex) = wafeedconc(nindex) + nconc * (zbeela / (zbeela + Flux))
                    pconc = pconc + (ncharge / pcharge) * nconc
                    nconc = 0
                    ncount = ncount + 1
                    If ncount <= number_of_negative_ions Then
                        nindex = neg(ncount)
                        nconc = FeedConc(nindex)
                        ncharge = mvarFeed_Stream.Solute.Item(nindex).Ionic_Charge
                    End If
                End If

            Loop Until ncount > number_of_negative_ions Or pcount > number_of_positive_ions

        End If

        ' The passage of Mg, Ca, Sr and Ba is pooled and shared back in proportion to B times
        ' molar feed concentration, which keeps the total. For example, a pool of 0.004 with
        ' weights 3 and 1 gives 0.003 and 0.001.
        Dim bsum, mfsum As Double
        mfsum = 0
        bsum = 0
        If MgIndex > 0 Then
            mfsum = mfsum + wafeedconc(MgIndex)
            bsum = bsum + B_value(MgIndex) * FeedConc(MgIndex)
        End If
        If CaIndex > 0 Then
            mfsum = mfsum + wafeedconc(CaIndex)
            bsum = bsum + B_value(CaIndex) * FeedConc(CaIndex)
        End If
        If SrIndex > 0 Then
            mfsum = mfsum + wafeedconc(SrIndex)
            bsum = bsum + B_value(SrIndex) * FeedConc(SrIndex)
        End If
        If BaIndex > 0 Then
            mfsum = mfsum + wafeedconc(BaIndex)
            bsum = bsum + B_value(BaIndex) * FeedConc(BaIndex)
        End If
        ' A zero weight sum leaves each divalent ion with its pairing result.
        If bsum > 0 Then
            If MgIndex > 0 Then wafeedconc(MgIndex) = mfsum / bsum * B_value(MgIndex) * FeedConc(MgIndex)
            If CaIndex > 0 Then wafeedconc(CaIndex) = mfsum / bsum * B_value(CaIndex) * FeedConc(CaIndex)
            If SrIndex > 0 Then wafeedconc(SrIndex) = mfsum / bsum * B_value(SrIndex) * FeedConc(SrIndex)
            If BaIndex > 0 Then wafeedconc(BaIndex) = mfsum / bsum * B_value(BaIndex) * FeedConc(BaIndex)
        End If

        ' calculate x flux for neutrals
        For index = 1 To mvarFeed_Stream.Solute.Count
            If mvarFeed_Stream.Solute.Item(index).Ionic_Charge = 0 Then
                ' Neutrals use C_feed * B / (B + Flux) on the feed concentration directly, so no
                ' molecular weight conversion is needed.
                mvarPermeate_Stream.Solute.Item(index).Concentration = mvarFeed_Stream.Solute.Item(index).Concentration * B_value(index) / (B_value(index) + Flux)
            Else
                ' unit match: output stream concentration expected to be mg/L; calc is in moles/liter
                mvarPermeate_Stream.Solute.Item(index).Concentration = wafeedconc(index) * mvarFeed_Stream.Solute.Item(index).Molecular_Weight
            End If
        Next index

        Exit Sub

ErrorHandler:
        ' The error is logged, not rethrown; permeate solutes after the failing one keep their
        ' earlier values.
        EH.colMsg.Add("*Error in Membrane:perform_calculations: " & Err.Description, , , )

    End Sub

    ''' <summary>
    ''' Copies B_value(1..Count) into the caller's late-bound array, which must accept indexes up to
    ''' the feed solute count.
    ''' </summary>
    Public Sub RetrieveIonicDms(ByRef CalculatedBvalues As Object)

        Dim index As Short

        For index = 1 To mvarFeed_Stream.Solute.Count
            CalculatedBvalues(index) = B_value(index)
        Next index

    End Sub

    ''' <summary>
    ''' Overwrites B_value for every feed solute and reorders pos and neg; perform_calculations
    ''' depends on both results.
    ''' </summary>
    Public Sub CalculateDms()

        Dim totalmg, totalca As Double

        On Error GoTo ErrorHandler

        ' B values are weighted over the Mg, Ca and Na reference data by feed composition,
        ' then corrected for pH effects, fnc = function for population of charged protonated species as a
        ' function of pH & osmotic pressure
        ' also implemented osmotic pressure effect on the B value for silica

        ' local dimensions
        Dim index As Object
        Dim pHcorrectionmonovalent, pHcorrectionmultivalent As Double
        Dim halfmg, halfca As Double
        Dim fnc As Double
        Dim characteristic_x As Double
        Dim density_correction As Double
        Dim osmotic_pres As Double
        Dim ph_x As Double
        Dim temp_correction, bTemp_correction As Double
        Dim index2 As Short

        ' Both temperature factors are computed once from the feed temperature and applied to
        ' every solute below.
        temp_correction = temperature_correction_factor(mvarFeed_Stream.temperature)
        bTemp_correction = Me.BoronTemperature_correction_factor(mvarFeed_Stream.temperature)

        ' find pH correction to be matched with pH dependent above
        Select Case mvarpH_CalcType
            Case 0
                pHcorrectionmultivalent = 1
            Case 1
                ' Below pH 7 the multivalent factor is a cubic in pH and the monovalent factor
                ' rises by E per pH unit; for example, pH 6 with E 0.1 gives 1.1. At pH 7 and
                ' above, both factors are 1.
                If mvarFeed_Stream.pH < 7 Then
                    pHcorrectionmultivalent = mvarpH_A * mvarFeed_Stream.pH ^ 3 + mvarpH_B * mvarFeed_Stream.pH ^ 2 + mvarpH_C * mvarFeed_Stream.pH + mvarpH_D
                    pHcorrectionmonovalent = 1 + (7 - mvarFeed_Stream.pH) * mvarpH_E
                Else
                    pHcorrectionmultivalent = 1
                    pHcorrectionmonovalent = 1
                End If
            Case 2
                osmotic_pres = mvarFeed_Stream.osmotic_pressure()
                ph_x = mvarFeed_Stream.pH
                ' pH is clamped to 5.5 to 8 and osmotic pressure is capped at 200 before the
                ' correction terms are built.
                If mvarFeed_Stream.pH < 5.5 Then ph_x = 5.5
                If mvarFeed_Stream.pH > 8 Then ph_x = 8
                If osmotic_pres > 200 Then osmotic_pres = 200
                ' This term is 1 at zero osmotic pressure, because the two exponentials then
                ' cancel, and it changes as the pressure moves away from zero.
                density_correction = 1 / (1 - Math.Exp(-mvarpH_A / mvarpH_B) + Math.Exp((osmotic_pres - mvarpH_A) / mvarpH_B))
                characteristic_x = mvarpH_C * (1 - 1 / (1 - Math.Exp(-mvarpH_D / mvarpH_E) + Math.Exp((ph_x - mvarpH_D) / mvarpH_E)))
                fnc = mvarpH_F + mvarpH_G * ph_x
                ' The multivalent factor is a linear pH term minus the pH-shaped term scaled by
                ' the osmotic term.
                pHcorrectionmultivalent = fnc - characteristic_x * density_correction
        End Select

        ' Molar feed concentrations used as blend weights; element 0 is unused.
        Dim zvavl(mvarFeed_Stream.Solute.Count) As Double

        For index = 1 To mvarFeed_Stream.Solute.Count
            zvavl(index) = mvarFeed_Stream.Solute.Item(index).Concentration / mvarFeed_Stream.Solute.Item(index).Molecular_Weight
        Next index

        ' calculate a dms value for each of the ions of interest
        For index = 1 To mvarFeed_Stream.Solute.Count
            ' B is the weighted average of the reference values. For example, Mg 0.001, Ca 0.002
            ' and Na 0.01 mol/L with references 1, 2 and 3 give weights 0.0066, 0.0208 and 0.02,
            ' and B = 0.1082 / 0.0474 = 2.28.
            totalmg = 0 : totalca = 0
            If MgIndex > 0 Then
                totalmg = totalmg + mvarB_value_Mg_stream.Item(index).Value * KforMg * zvavl(MgIndex)
                totalca = totalca + KforMg * zvavl(MgIndex)
            End If
            If CaIndex > 0 Then
                totalmg = totalmg + mvarB_value_Ca_stream.Item(index).Value * KforCa * zvavl(CaIndex)
                totalca = totalca + KforCa * zvavl(CaIndex)
            End If
            If NaIndex > 0 Then
                totalmg = totalmg + mvarB_value_Na_stream.Item(index).Value * 2 * zvavl(NaIndex)
                totalca = totalca + 2 * zvavl(NaIndex)
            End If
            ' conditional logic to account for missing data
            If totalca = 0 Then
                halfmg = 0 : halfca = 0
                For index2 = 1 To mvarFeed_Stream.Solute.Count
                    If mvarFeed_Stream.Solute.Item(index2).Ionic_Charge = 1 Then halfmg = halfmg + zvavl(index2)
                    If mvarFeed_Stream.Solute.Item(index2).Ionic_Charge = 2 Then halfca = halfca + zvavl(index2)
                Next index2
                If halfmg <> 0 Or halfca <> 0 Then
                    B_value(index) = (halfca * (mvarB_value_Mg_stream.Item(index).Value * KforMg) + halfca * (mvarB_value_Ca_stream.Item(index).Value * KforCa) + halfmg * (mvarB_value_Na_stream.Item(index).Value * KforNa)) / (halfca * KforMg + halfca * KforCa + halfmg * KforNa)
                End If

            Else
                B_value(index) = totalmg / totalca
            End If

            Select Case mvarpH_CalcType
                Case 0 'all OK
                Case 1
                    ' Every solute takes the multivalent factor. Cations are then divided by the
                    ' monovalent factor raised to their charge, so Ca2+ with factor 1.1 is divided
                    ' by 1.21, while anions are multiplied by it once.
                    B_value(index) = B_value(index) * pHcorrectionmultivalent
                    If mvarFeed_Stream.Solute.Item(index).Ionic_Charge <> 0 Then
                        If mvarFeed_Stream.Solute.Item(index).Ionic_Charge > 0 Then
                            B_value(index) = B_value(index) * pHcorrectionmonovalent ^ (-mvarFeed_Stream.Solute.Item(index).Ionic_Charge)
                        Else
                            B_value(index) = B_value(index) * pHcorrectionmonovalent
                        End If
                    End If
                Case 2
                    If mvarFeed_Stream.Solute.Item(index).Ionic_Charge <> 0 Then
                        'adjust Dm values for pH effects--protonated species only
                        B_value(index) = B_value(index) * pHcorrectionmultivalent
                    ElseIf index = SiIndex Then
                        ' The silica factor falls linearly with osmotic pressure until 35, where
                        ' it meets the constant 0.85037, so the two branches join without a jump.
                        If osmotic_pres > 35 Then
                            B_value(index) = B_value(index) * 0.85037
                        Else : B_value(index) = B_value(index) * (1.30183 - 0.012899 * osmotic_pres)
                        End If
                    End If
            End Select

            ' Boron uses its own fixed-coefficient temperature factor; every other solute uses the
            ' B TCF fields.
            If index = BoronIndex Then
                B_value(BoronIndex) = B_value(BoronIndex) * bTemp_correction
            Else
                B_value(index) = B_value(index) * temp_correction
            End If

        Next index

        ' Sorting changes the stored pos and neg arrays, which sets the pairing order for later
        ' perform_calculations calls.
        sort_ion_array_by_Dm(pos, number_of_positive_ions)
        sort_ion_array_by_Dm(neg, number_of_negative_ions)

        Exit Sub

ErrorHandler:
        EH.colMsg.Add("Membrane:CalculateDms: " & Err.Description, , , )

    End Sub

    ''' <summary>
    ''' Exchange sort of the position list by ascending B value; only positions move, and B_value is
    ''' untouched.
    ''' </summary>
    Sub sort_ion_array_by_Dm(ByRef array_name() As Short, ByRef array_size As Short)

        'ion species are sorted in increasing order of DM
        'array holds pointers to identities of ion species arrayed by order of DM.

        Dim temporary As Short
        Dim i, j As Short

        On Error GoTo ErrorHandler


        ' Zero or one entry is already in order.
        If array_size <= 1 Then
            Exit Sub
        Else
            For i = 1 To array_size - 1
                For j = i + 1 To array_size
                    If B_value(array_name(i)) > B_value(array_name(j)) Then
                        temporary = array_name(i) 'swap i,j pointers if Dm_i > Dm_j.
                        array_name(i) = array_name(j)
                        array_name(j) = temporary
                    End If
                Next j
            Next i
        End If

        Exit Sub

ErrorHandler:
        EH.colMsg.Add("Membrane:sort_ion_array_by_Dm: " & Err.Description, , , )


    End Sub

    ''' <summary>
    ''' exp(E * (1/298.15 - 1/T_K)) equals 1 at 25 °C. For example, E 3000 at 35 °C gives exp(3000 *
    ''' 0.00010885), about 1.386.
    ''' </summary>
    Private Function temperature_correction_factor(ByRef temperature As Double) As Double

        On Error GoTo ErrorHandler

        If temperature > 25 Then
            temperature_correction_factor = Math.Exp(mvarBTCFhi * (1 / 298.15 - 1 / (temperature + 273.15)))
        Else
            temperature_correction_factor = Math.Exp(mvarBTCFlo * (1 / 298.15 - 1 / (temperature + 273.15)))
        End If

        Exit Function

ErrorHandler:

        ' On error the function returns 0, which zeroes every B value it multiplies.
        EH.colMsg.Add("Membrane:temperature_correction_factor: " & Err.Description, , , )

    End Function

    Private Function BoronTemperature_correction_factor(ByRef temperature As Double) As Double

        ' fixed value of temperature correction factor coefficient for boron

        On Error GoTo ErrorHandler

        ' At 35 °C this gives exp(5800 * 0.00010885), about 1.880.
        BoronTemperature_correction_factor = Math.Exp(5800 * (1 / 298.15 - 1 / (temperature + 273.15)))

        Exit Function

ErrorHandler:
        ' On error the result is 0, which zeroes the boron B value.
        EH.colMsg.Add("Membrane:BoronTemperature_correction_factor: " & Err.Description, , , )

    End Function

End Class
