''' <summary>
''' One membrane element. It splits Feed into Permeate and Concentrate and passes a bypass fraction
''' straight through to the concentrate.
''' </summary>
Public Class Element

    Private Feed As New Stream("Element.Feed")

    Private Permeate As New Stream("Element.Permeate")

    Private Concentrate As New Stream("Element.Concentrate")

    Private Construction As New ElementType

    Private eMembrane As New Membrane

    Private CurFeed As New Stream("Element.CurFeed")

    Private mvarDPFlow As Double

    Private mvarDPConnector As Double

    Public Property Membrane() As Membrane
        Get
            Membrane = eMembrane
        End Get
        Set(ByVal Value As Membrane)
            eMembrane = Value
        End Set
    End Property

    Public Property ElementType() As ElementType
        Get
            ElementType = Construction
        End Get
        Set(ByVal Value As ElementType)
            Construction = Value
        End Set
    End Property


    Public Property Concentrate_Stream() As Stream
        Get
            Concentrate_Stream = Concentrate
        End Get
        Set(ByVal Value As Stream)
            Concentrate = Value
        End Set
    End Property

    Public Property Permeate_Stream() As Stream
        Get
            Permeate_Stream = Permeate
        End Get
        Set(ByVal Value As Stream)
            Permeate = Value
        End Set
    End Property

    Public Property Feed_Stream() As Stream
        Get
            Feed_Stream = Feed
        End Get
        Set(ByVal Value As Stream)
            Feed = Value
        End Set
    End Property

    Public Property DPFlow() As Double
        Get
            DPFlow = mvarDPFlow
        End Get
        Set(ByVal Value As Double)
            mvarDPFlow = Value
        End Set
    End Property

    Public Property DPconnector() As Double
        Get
            DPconnector = mvarDPConnector
        End Get
        Set(ByVal Value As Double)
            mvarDPConnector = Value
        End Set
    End Property

    ''' <summary>
    ''' Return codes: 3 when the feed pressure is below the permeate pressure or the TDS exceeds
    ''' 1000000, with no permeate and the concentrate equal to the feed; 4 when no flow reaches the
    ''' element or the permeate would take nearly all of it; -1 after an exception; 0 otherwise.
    ''' Problems are reported through EH.colMsg.
    ''' </summary>
    Public Function perform_calculations(ByRef ComplexCalc As Boolean, ByVal sFrom As String) As Short
        'Purpose: To take feed characteristics and produce product and
        '       concentrate characteristics.
        'Assumptions: Flux does not vary much along length of element.
        'Input: Feed data, Membrane data


        Dim nMaxInnerIterations As Integer
        Dim nMaxCalcAttempt As Integer
        Dim Effective_A As Double
        Dim bypass_stream As New Stream("Element.bypass_stream")
        Dim iComplexPass As Integer
        Dim bDoComplex As Boolean
        Dim nM_counter As Short
        Dim PressureDrop As Double
        Dim Guess_Cp_TDS As Double
        Dim Guess_dPdX, new_Guess_dPdX, Upper_Guess_dPdX As Double
        Dim dPout As Double
        Dim Lower_Guess_dPdX As Double
        Dim dPmid As Double
        Dim i As Short
        Dim MidFeed As New Stream("Element.midfeed")
        Dim MidMembrane As New Stream("Element.MidMembrane")
        Dim nCalculationCount, nA_Count As Integer
        Dim bUseComplex As Boolean
        Dim avg_pi_brine, pi_perm, pi_per_TDS As Double
        ' Sized for solute indices up to 40.
        Dim ConcChange(40, 2) As Double
        Dim LoopC, LoopB As Boolean
        Dim OldConcFF(), PolarTempExp() As Double
        Dim Prev_Guess_dPdX, OldConcAV As Double
        Dim prevperm As New Stream("Element.prevPerm")

        On Error GoTo errorhandler
        'Global counter for all membrane calculations
        lElementCnt = lElementCnt + 1

        ' Both limits are fresh locals, always 0 here, so they start at 3 and 20.
        If nMaxCalcAttempt = 0 Then
            nMaxCalcAttempt = 3
        End If

        If nMaxInnerIterations = 0 Then
            nMaxInnerIterations = 20
        End If


        ' Solutes are indexed 1 to Count, and slot 0 is not used.
        ReDim OldConcFF(Feed.Solute.Count), PolarTempExp(Feed.Solute.Count)

        nM_counter = 0

        OldConcAV = 0

        'Initialize local variables
        bypass_stream.copy_from(Feed, "Element.perform_calcs")
        bypass_stream.flow = Feed.flow * Construction.Bypass_Flow_Factor

        'Set feed flows
        'Take out bypass flow and membrane permeate that may have
        '   come from element(s) upstream in series. (pressure
        '   drop and concentration caused be upstream permeation
        '   will be added later).
        CurFeed = New Stream("Element.CurFeed")
        CurFeed.copy_from(Feed, "Element.perform_calcs")
        ' The bypass fraction skips the membrane and rejoins the concentrate at the end.
        CurFeed.flow = CurFeed.flow - bypass_stream.flow

        ' Pressures from here on are net of permeate back pressure. They are restored after the
        ' concentrate balance.
        CurFeed.Pressure = CurFeed.Pressure - Permeate.Pressure

        If CurFeed.Pressure < 0 Then
            'Pressure of feed flow is less than pressure of permeate
            '    flow (there is actually back permeation). This is
            '    impossible in this simulation; no trains peformance
            '    data exists to correct this. The problem is either that there
            '    is a baffle missing on a tube, an O-ring is missing or misplaced,
            '    the membrane has surface defects, or something has gone
            '    wrong manufacturing the element. Set permeate flow = 0
            '    for this element and do not concentrate the feed.
            Permeate.flow = 0
            Concentrate.copy_from(Feed, "Element.perform_calcs")
            perform_calculations = 3
            Exit Function
        End If

        If CurFeed.flow <= 0 Then
            'there is no flow reaching the element, set permeate flow
            '    to zero for the element and no output from
            '    the element. Return
            Permeate.flow = 0
            Concentrate.flow = 0
            perform_calculations = 4
            Exit Function
        End If

        'Total TDS of the feed
        Guess_Cp_TDS = 0
        For i = 1 To CurFeed.Solute.Count()
            Guess_Cp_TDS = Guess_Cp_TDS + CurFeed.Solute(i).Concentration
        Next

        If Guess_Cp_TDS > 1000000 Then
            'Total TDS must be less than 1000000, inform user,
            '   must be a mistake.
            EH.colMsg.Add("FeedTDS > 1000000")
            Permeate.flow = 0
            Concentrate.copy_from(Feed, "Element.perform_calcs")
            perform_calculations = 3
            Exit Function
        End If


        For i = 1 To CurFeed.Solute.Count()
            OldConcFF(i) = 1.12
        Next

        ' Fouling, compaction/polarization and temperature corrections multiply into one
        ' permeability. Flux is always net pressure times this value.
        Effective_A = Membrane.Fouling_Factor * effective_A_value3(CurFeed.osmotic_pressure(), CurFeed.Pressure) * temperature_correction_factor(Feed.temperature)

        ' CalculateDms runs once here against CurFeed, before the loops that call
        ' DoComplexIonicCalc.
        eMembrane.Feed_Stream = CurFeed
        eMembrane.CalculateDms()

        dPmid = 0
        dPout = CurFeed.Pressure * Effective_A
        'Permeate flow can not exceed the feed flow
        Dim flow_limited_flux As Double
        ' Caps the flux so that the permeate takes at most 99% of the feed flow. With flow 10 and
        ' area term 398.3, the cap is 9.9 / 398.3 = 0.0249.
        flow_limited_flux = CurFeed.flow * 0.99 / (Construction.Effective_Surface_Area * 10.764)
        If flow_limited_flux < dPout Then
            dPout = flow_limited_flux
        End If
        ' The starting upper bound on flux never exceeds 0.0694.
        If 0.0694 < dPout Then
            dPout = 0.0694
        End If
        Permeate.temperature = CurFeed.temperature

        Lower_Guess_dPdX = dPmid
        Upper_Guess_dPdX = dPout

        avg_pi_brine = CurFeed.osmotic_pressure()
        ' Osmotic pressure is treated as linear in total TDS, so the permeate osmotic pressure is
        ' Sum_Cp_TDS * pi_per_TDS.
        pi_per_TDS = avg_pi_brine / Guess_Cp_TDS

        Dim prev_pi_perm As Double
        Dim Sum_Cp_TDS As Double
        Dim bCapped As Boolean
        Dim small_delta_dPdX As Double

        Sum_Cp_TDS = 0
        For i = 1 To CurFeed.Solute.Count()
            Sum_Cp_TDS = Sum_Cp_TDS + Permeate.Solute(i).Concentration
        Next
        pi_perm = Sum_Cp_TDS * pi_per_TDS
        ' Flux = net driving pressure * Effective_A. Half the element pressure drop is used to
        ' represent the element's midpoint.
        Guess_dPdX = (CurFeed.Pressure - Element_Pressure_Drop(CurFeed) / 2 - avg_pi_brine + pi_perm) * Effective_A
        If Guess_dPdX > Upper_Guess_dPdX Then
            Guess_dPdX = Upper_Guess_dPdX
        End If
        If Guess_dPdX < Lower_Guess_dPdX Then
            Guess_dPdX = (Lower_Guess_dPdX + Upper_Guess_dPdX) / 2
        End If

        'Loop A: first estimate of the permeate concentration
        nCalculationCount = 0
        Do
            nCalculationCount = nCalculationCount + 1
            Prev_Guess_dPdX = Guess_dPdX
            prev_pi_perm = pi_perm
            For i = 1 To CurFeed.Solute.Count()
                ' Solution-diffusion estimate Cp = Cf * B / (Jv + B). With Cf = 1000, B = 0.001
                ' and Jv = 0.019 it gives 1000 * 0.001 / 0.02 = 50.
                Permeate.Solute(i).Concentration = CurFeed.Solute(i).Concentration * eMembrane.B_value_Na_stream(i).Value / (Guess_dPdX + eMembrane.B_value_Na_stream(i).Value)
            Next
            ' H2CO3 is given no rejection, so the permeate carries the feed's H2CO3 concentration.
            ' The solute collection must hold an "H2CO3" key.
            Permeate.Solute("H2CO3").Concentration = CurFeed.Solute("H2CO3").Concentration
            Permeate.correct_charge_imbalance()
            Sum_Cp_TDS = 0
            For i = 1 To CurFeed.Solute.Count()
                Sum_Cp_TDS = Sum_Cp_TDS + Permeate.Solute(i).Concentration
            Next
            pi_perm = Sum_Cp_TDS * pi_per_TDS
            Guess_dPdX = (CurFeed.Pressure - Element_Pressure_Drop(CurFeed) / 2 - avg_pi_brine + pi_perm) * Effective_A
            ' A guess that moves down from the previous one makes the previous one an upper bound,
            ' and one that moves up makes it a lower bound. A guess outside the bounds is replaced
            ' by their midpoint.
            If Guess_dPdX < Prev_Guess_dPdX And Prev_Guess_dPdX < Upper_Guess_dPdX Then
                Upper_Guess_dPdX = Prev_Guess_dPdX
            End If
            If Guess_dPdX > Prev_Guess_dPdX And Prev_Guess_dPdX > Lower_Guess_dPdX Then
                Lower_Guess_dPdX = Prev_Guess_dPdX
            End If
            If Guess_dPdX <= Lower_Guess_dPdX Or Guess_dPdX >= Upper_Guess_dPdX Then
                Guess_dPdX = (Upper_Guess_dPdX + Lower_Guess_dPdX) / 2
            End If
            If nCalculationCount > 1000 Then
                EH.colMsg.Add("Loop A exceeded 1000 in cElement:perform_calculations.")
                Exit Function
            End If
        Loop Until Math.Abs(prev_pi_perm - pi_perm) < 0.005 * pi_perm

        Lower_Guess_dPdX = dPmid
        Upper_Guess_dPdX = dPout
        pi_perm = Permeate.osmotic_pressure()
        iComplexPass = 1
        ' The complex ionic model is used only when the caller asks for it and the membrane ID
        ' starts with "NF 2".
        bUseComplex = ComplexCalc And Left(eMembrane.ID, 4) = "NF 2"
        bDoComplex = bUseComplex

        'Loop C: flux iteration
        nCalculationCount = 0
        Do
            MidFeed.copy_from(CurFeed, "Element.perform_calcs")
            ' The same area term as the flux cap turns flux into permeate flow. The concentrate is
            ' floored at 0.
            Permeate.flow = Guess_dPdX * Construction.Effective_Surface_Area * 10.764
            Concentrate.flow = CurFeed.flow - Permeate.flow
            If Concentrate.flow < 0 Then
                Concentrate.flow = 0
            End If
            ' The midpoint flow is the mean of entry and exit flows, which fits the stated
            ' assumption that flux is steady along the element.
            MidFeed.flow = (CurFeed.flow + Concentrate.flow) / 2
            GetPolarTempExp(PolarTempExp, Guess_dPdX, MidFeed.flow, Feed)
            If bDoComplex Then
                Select Case iComplexPass
                    Case 1
                        DoComplexIonicCalc(Guess_dPdX, PolarTempExp)
                    Case 2
                        DoComplexIonicCalc(Guess_dPdX, PolarTempExp)
                End Select
                LoopC = True
                For i = 1 To CurFeed.Solute.Count()
                    ' Mid-element concentration from a mass balance on the first half of the
                    ' element. With feed flow 10, concentrate flow 6 (so MidFeed.flow 8), Cf =
                    ' 1000 and Cp = 20, it is (10000 - 2 * 20) / 8 = 1245. A negative result falls
                    ' back to half the feed concentration.
                    MidFeed.Solute(i).Concentration = (CurFeed.flow * CurFeed.Solute(i).Concentration - (CurFeed.flow - MidFeed.flow) * Permeate.Solute(i).Concentration) / MidFeed.flow
                    If MidFeed.Solute(i).Concentration < 0 Then
                        MidFeed.Solute(i).Concentration = CurFeed.Solute(i).Concentration / 2
                    End If
                Next
                MidMembrane.copy_from(MidFeed, "Element.perform_calcs")
                For i = 1 To MidMembrane.Solute.Count()
                    If MidMembrane.Solute(i).Concentration > 0 Then
                        ' Wall-to-bulk polarization factor, floored at 1 so the wall is never more
                        ' dilute than the bulk. With Cp = 20, Cm = 1245 and PolarTempExp = 1.2 it
                        ' is 0.016 + 1.2 * 0.984 = 1.197.
                        OldConcFF(i) = Permeate.Solute(i).Concentration / MidMembrane.Solute(i).Concentration + PolarTempExp(i) * (MidMembrane.Solute(i).Concentration - Permeate.Solute(i).Concentration) / MidMembrane.Solute(i).Concentration
                        If OldConcFF(i) < 1 Then
                            OldConcFF(i) = 1
                        End If
                        MidMembrane.Solute(i).Concentration = MidFeed.Solute(i).Concentration * OldConcFF(i)
                    End If
                Next
            Else
                'Loop B: permeate concentration iteration
                nA_Count = 0
                Do
                    nA_Count = nA_Count + 1
                    prev_pi_perm = pi_perm
                    prevperm.copy_from(Permeate, "Element.perform_calcs")
                    For i = 1 To CurFeed.Solute.Count()
                        ' Same mid-element mass balance as in the complex branch. It must be
                        ' recomputed on every pass, because Permeate changes inside this loop.
                        MidFeed.Solute(i).Concentration = (CurFeed.flow * CurFeed.Solute(i).Concentration - (CurFeed.flow - MidFeed.flow) * Permeate.Solute(i).Concentration) / MidFeed.flow
                        If MidFeed.Solute(i).Concentration < 0 Then
                            MidFeed.Solute(i).Concentration = CurFeed.Solute(i).Concentration / 2
                        End If
                    Next
                    MidMembrane.copy_from(MidFeed, "Element.perform_calcs")
                    For i = 1 To MidMembrane.Solute.Count()
                        If MidMembrane.Solute(i).Concentration > 0 Then
                            OldConcFF(i) = Permeate.Solute(i).Concentration / MidMembrane.Solute(i).Concentration + PolarTempExp(i) * (MidMembrane.Solute(i).Concentration - Permeate.Solute(i).Concentration) / MidMembrane.Solute(i).Concentration
                            If OldConcFF(i) < 1 Then
                                OldConcFF(i) = 1
                            End If
                            MidMembrane.Solute(i).Concentration = MidFeed.Solute(i).Concentration * OldConcFF(i)
                        End If
                    Next
                    MidMembrane.correct_charge_imbalance()
                    Membrane.Feed_Stream = MidMembrane
                    Membrane.Permeate_Stream = Permeate
                    Membrane.perform_calculations(Guess_dPdX)
                    Permeate.Solute("H2CO3").Concentration = CurFeed.Solute("H2CO3").Concentration
                    bCapped = False
                    For i = 1 To CurFeed.Solute.Count()
                        ' Permeate concentration is never allowed above feed concentration.
                        If Permeate.Solute(i).Concentration > CurFeed.Solute(i).Concentration Then
                            bCapped = True
                            Permeate.Solute(i).Concentration = CurFeed.Solute(i).Concentration
                        End If
                    Next
                    Permeate.correct_charge_imbalance()
                    LoopB = True
                    LoopC = True
                    For i = 1 To Permeate.Solute.Count()
                        ConcChange(i, 2) = ConcChange(i, 1)
                        ConcChange(i, 1) = Permeate.Solute(i).Concentration - prevperm.Solute(i).Concentration
                        ' A solute is unconverged when its change exceeds 0.5% of the sum of old
                        ' and new values, roughly 1% relative. Solutes at or below 0.00001 are
                        ' ignored so trace ions cannot hold the loop open.
                        If Math.Abs(Permeate.Solute(i).Concentration - prevperm.Solute(i).Concentration) > 0.005 * (Permeate.Solute(i).Concentration + prevperm.Solute(i).Concentration) AndAlso Permeate.Solute(i).Concentration > 0.00001 Then
                            LoopC = False
                            ' Loop B repeats without a new flux only when a solute jumped by more
                            ' than 1 or the flux bracket is already under 5% wide. Otherwise
                            ' control returns to Loop C to update the flux.
                            If Permeate.Solute(i).Concentration - prevperm.Solute(i).Concentration > 1 Then
                                LoopB = False
                            ElseIf Upper_Guess_dPdX - Lower_Guess_dPdX < 0.05 * Upper_Guess_dPdX Then
                                LoopB = False
                            End If
                            If Upper_Guess_dPdX - Lower_Guess_dPdX < 0.005 * Upper_Guess_dPdX Then
                                Permeate.Solute(i).Concentration = 0.5 * Permeate.Solute(i).Concentration + 0.5 * prevperm.Solute(i).Concentration
                            Else
                                ' Damped update, 75% new and 25% old, to stop the permeate
                                ' oscillating. It becomes a 50/50 blend once the bracket is under
                                ' 0.5% wide, and also on every tenth combined iteration.
                                Permeate.Solute(i).Concentration = 0.75 * Permeate.Solute(i).Concentration + 0.25 * prevperm.Solute(i).Concentration
                            End If
                            If (nCalculationCount + nA_Count) Mod 10 = 9 Then
                                Permeate.Solute(i).Concentration = 0.5 * Permeate.Solute(i).Concentration + 0.5 * prevperm.Solute(i).Concentration
                            End If
                        End If
                    Next
                    Permeate.Solute("H2CO3").Concentration = CurFeed.Solute("H2CO3").Concentration
                    If Not LoopC Then
                        Permeate.correct_charge_imbalance()
                    End If
                    ' Combined guard for Loops B and C. Past 1000 iterations both flags are forced
                    ' true, so Loop C ends only if the flux bracket is also narrow.
                    If nCalculationCount + nA_Count > 1000 Then
                        LoopB = True
                        LoopC = True
                    End If
                Loop Until LoopB
                If nA_Count > nMaxCalcAttempt Then
                    nMaxCalcAttempt = nA_Count
                End If
            End If

            avg_pi_brine = MidMembrane.osmotic_pressure()
            pi_perm = Permeate.osmotic_pressure()
            PressureDrop = Element_Pressure_Drop(MidMembrane)
            If PressureDrop > CurFeed.Pressure Then
                PressureDrop = 0
            End If
            ' Same flux equation, now using the polarized wall stream MidMembrane for the brine
            ' osmotic pressure and pressure drop. A pressure drop above the feed pressure is
            ' treated as zero.
            new_Guess_dPdX = (CurFeed.Pressure - PressureDrop / 2 - avg_pi_brine + pi_perm) * Effective_A
            nCalculationCount = nCalculationCount + 1
            Prev_Guess_dPdX = new_Guess_dPdX
            ' The bracket collapses onto the guess when it reproduces itself exactly, which
            ' satisfies the width test at the loop's exit.
            If new_Guess_dPdX = Guess_dPdX Then
                Upper_Guess_dPdX = Guess_dPdX
                Lower_Guess_dPdX = Guess_dPdX
            ElseIf new_Guess_dPdX < Guess_dPdX Then
                Upper_Guess_dPdX = Guess_dPdX
                If Upper_Guess_dPdX < 0.0000001 Then
                    Upper_Guess_dPdX = Lower_Guess_dPdX
                End If
            Else
                Lower_Guess_dPdX = Guess_dPdX
            End If
            small_delta_dPdX = (Upper_Guess_dPdX - Lower_Guess_dPdX) / 10
            ' A new guess within 10% of either bracket end is replaced by bisection. This keeps
            ' the bracket shrinking instead of creeping along one edge.
            If new_Guess_dPdX <= Lower_Guess_dPdX + small_delta_dPdX Or new_Guess_dPdX >= Upper_Guess_dPdX - small_delta_dPdX Then
                Guess_dPdX = (Upper_Guess_dPdX + Lower_Guess_dPdX) / 2
            Else
                Guess_dPdX = new_Guess_dPdX
            End If
            If bDoComplex And Upper_Guess_dPdX - Lower_Guess_dPdX <= 0.0005 * Upper_Guess_dPdX Then
                iComplexPass = iComplexPass + 1
                If iComplexPass < 2 Then
                    Upper_Guess_dPdX = Upper_Guess_dPdX * 2
                    If Upper_Guess_dPdX > dPout Then
                        Upper_Guess_dPdX = dPout
                    End If
                    Lower_Guess_dPdX = Lower_Guess_dPdX / 2
                    If Lower_Guess_dPdX < dPmid Then
                        Lower_Guess_dPdX = dPmid
                    End If
                End If
            End If
            If bUseComplex And Not bDoComplex And Upper_Guess_dPdX - Lower_Guess_dPdX <= 0.0005 * Upper_Guess_dPdX Then
                Upper_Guess_dPdX = Upper_Guess_dPdX * 2
                If Upper_Guess_dPdX > dPout Then
                    Upper_Guess_dPdX = dPout
                End If
                Lower_Guess_dPdX = Lower_Guess_dPdX / 2
                If Lower_Guess_dPdX < dPmid Then
                    Lower_Guess_dPdX = dPmid
                End If
                bDoComplex = True
            End If
            If nCalculationCount > 1000 Then
                EH.colMsg.Add("Loop C exceeded 1000 in cElement:perform_calculations.")
                Exit Function
            End If
        Loop Until LoopC And Upper_Guess_dPdX - Lower_Guess_dPdX <= 0.0005 * Upper_Guess_dPdX

        If nCalculationCount > nMaxInnerIterations Then
            nMaxInnerIterations = nCalculationCount
        End If

        Guess_dPdX = (Lower_Guess_dPdX + Upper_Guess_dPdX) / 2

        If PressureDrop < CurFeed.Pressure Then
            Concentrate.Pressure = CurFeed.Pressure - PressureDrop
        Else
            Concentrate.Pressure = 0
        End If

        perform_calculations = 0

        ' If the permeate would be more than about 95.2% of the feed (feed < 1.05 * permeate), the
        ' whole treated feed is reported as permeate. The concentrate is then only the bypass,
        ' with code 4.
        If CurFeed.flow < Permeate.flow * 1.05 Then
            Permeate.copy_from(CurFeed, "Element.perform_calcs")
            Concentrate.copy_from(bypass_stream, "Element.perform_calcs")
            perform_calculations = 4
            Exit Function
        End If

        If PressureDrop > CurFeed.Pressure Then
            perform_calculations = 99
        End If

        Permeate.temperature = CurFeed.temperature
        Permeate.pH = CurFeed.pH
        Concentrate.flow = CurFeed.flow - Permeate.flow
        Concentrate.temperature = CurFeed.temperature
        Concentrate.pH = CurFeed.pH

        If Concentrate.flow > 0 Then
            For i = 1 To CurFeed.Solute.Count()
                ' Solute mass balance: Cc = (Cf * Qf - Cp * Qp) / Qc. With 10 * 1000 - 4 * 20 =
                ' 9920 and Qc = 6, Cc is 1653.3.
                Concentrate.Solute(i).Concentration = (CurFeed.Solute(i).Concentration * CurFeed.flow - Permeate.Solute(i).Concentration * Permeate.flow) / Concentrate.flow
            Next
        End If

        Permeate.Rebalance("E")

        'Add the permeate pressure back
        CurFeed.Pressure = CurFeed.Pressure + Permeate.Pressure
        Concentrate.Pressure = Concentrate.Pressure + Permeate.Pressure

        'Return the bypass flow to the concentrate
        Concentrate.merge_streams(Concentrate, bypass_stream)

        perform_calculations = 0
        Exit Function

errorhandler:
        EH.colMsg.Add("*Exception in Element:perform_calculations: " & Err.Description)
        perform_calculations = -1

    End Function

    Private Sub DoComplexIonicCalc(ByRef Flux As Double, ByRef PolarTempExp2() As Double)

        Dim Analytes() As Integer
        Dim Count As Integer
        Dim i As Integer
        Dim Dms() As Double

        ReDim Analytes(15), Dms(30)

        On Error GoTo errorhandler
        Membrane.RetrieveIonicDms(Dms)
        Count = 0
        For i = 1 To CurFeed.Solute.Count()
            ' Only charged solutes with concentration above 1 go to the ionic solver. Analytes
            ' maps its compact index back to the solute index, with room for 16 entries.
            If CurFeed.Solute(i).Ionic_Charge <> 0 And CurFeed.Solute(i).Concentration > 1 Then
                Count = Count + 1
                'Save solute array position for returning to original array
                Analytes(Count - 1) = i

                'Set ComplexIonicCalc Variables
                ComplexIonicCalc.Charge(Count - 1) = CurFeed.Solute(i).Ionic_Charge
                ComplexIonicCalc.DiffConst(Count - 1) = CurFeed.Solute(i).Diffusion_Constant
                'Convert to m/day
                ComplexIonicCalc.Dm(Count - 1) = Dms(i) * 60 * 24
                ' The solver works in molar units, so concentrations are divided by molecular
                ' weight here and multiplied back when copied out.
                ComplexIonicCalc.CfEnter(Count - 1) = CurFeed.Solute(i).Concentration / Feed.Solute(i).Molecular_Weight
                ComplexIonicCalc.PolarTempExp3(Count - 1) = PolarTempExp2(i)
                ComplexIonicCalc.CpTemp(Count - 1) = Permeate.Solute(i).Concentration / Permeate.Solute(i).Molecular_Weight

            End If
        Next i

        If Count > 0 Then
            ComplexIonicCalc.Area = Construction.Effective_Surface_Area * 10.764


            ' 60 * 24 = 1440 minutes per day, the same scaling applied to Dm.
            ComplexIonicCalc.MembCalc2Flux(Count, CurFeed.flow * 60 * 24, Flux * 60 * 24)

            For i = 0 To Count - 1
                'set membrane matrices for this element with returned values
                Permeate.Solute(Analytes(i)).Concentration = ComplexIonicCalc.CpTemp(i) * (Permeate.Solute(Analytes(i)).Molecular_Weight)
            Next
        End If

        Exit Sub

errorhandler:
        EH.colMsg.Add("*Exception in Element:DoComplexIonicCalc: " & Err.Description)
        Exit Sub


    End Sub

    Private Sub GetPolarTempExp(ByRef polartempexp() As Double, ByRef Flux As Double, ByRef MidFlow As Double, ByRef Feed As Stream)
        'Purpose: To calculate concentration polarization temperary quality. This represents
        'the ratio of concentration change at the membrane wall to the concentration
        'change outside the polarization layer, at any position along the length of the
        'membrane element.
        'Assumptions: Polarization layer behaves as a porous media


        Dim ionic_diff_const(), Ionic_strength, Fixed_Charge As Double
        Dim element_aperture_m As Double
        Dim flow_velocity As Double
        Dim Reynolds_number As Double
        Dim Saved_diff_cst As Double
        Dim x As Short
        Dim TempSoluteConc() As Double

        ReDim ionic_diff_const(Feed.Solute.Count())
        ReDim TempSoluteConc(Feed.Solute.Count())

        On Error GoTo errorhandler

        Fixed_Charge = 0

        For x = 1 To Feed.Solute.Count()
            With Feed.Solute.Item(x)
                TempSoluteConc(x) = .Concentration / .Molecular_Weight
                ' Fixed_Charge sums z^2 * c and Ionic_strength sums c * z / D, both in molar
                ' terms. VB initialises both to 0.
                Fixed_Charge = Fixed_Charge + .Ionic_Charge * .Ionic_Charge * TempSoluteConc(x)
                Ionic_strength = Ionic_strength + TempSoluteConc(x) * .Ionic_Charge / .Diffusion_Constant
            End With
        Next


        For x = 1 To Feed.Solute.Count()
            With Feed.Solute.Item(x)
                If TempSoluteConc(x) * Fixed_Charge <> 0 Then
                    ' Diffusivity corrected for coupling to the other ions. Plain D is kept when
                    ' the solute or the whole charge sum is zero, which avoids dividing by zero.
                    ionic_diff_const(x) = 1 / (1 / .Diffusion_Constant - Ionic_strength * .Ionic_Charge / Fixed_Charge)
                Else
                    ionic_diff_const(x) = .Diffusion_Constant
                End If
            End With
        Next

        element_aperture_m = 2 * Construction.Brine_Thickness
        '    flow_velocity   'feet per sec, Note 0.0001261666=inches2 to  ft3/sec,
        flow_velocity = MidFlow / (Construction.Brine_Thickness * Construction.Effective_Surface_Area / (Construction.Path_Length)) * 0.0001261666
        '
        Reynolds_number = flow_velocity * element_aperture_m / Feed.kinematic_viscosity()
        ' Mass-transfer coefficient from a Reynolds-number correlation: 1e-6 * coefficient *
        ' Re^exponent * nu^(1/3) / aperture.
        Saved_diff_cst = 0.000001 * Construction.Polarization_Coefficient _
        / 1 * Reynolds_number ^ Construction.Polarization_Exponent * Feed.kinematic_viscosity() ^ (1 / 3) / element_aperture_m
        ' diff const must be in cm2/sec


        For x = 1 To Feed.Solute.Count()
            If Feed.Solute(x).Ionic_Charge <> 0 Then
                Const PolarizationExp3 As Double = 0.6666666666666666
                'Ionic solutes use the ionic diffusion constant
                polartempexp(x) = System.Math.Exp(Flux * 1440 * 0.000000471596 / (Saved_diff_cst * ionic_diff_const(x) ^ PolarizationExp3))
            Else
                polartempexp(x) = System.Math.Exp(Flux * 1440 * 0.000000471596 / (Saved_diff_cst * Feed.Solute(x).Diffusion_Constant ^ 0.6666666666666666))
            End If

        Next x

        Exit Sub

errorhandler:
        EH.colMsg.Add("*Exception in Element:GetPolarTempExp: " & Err.Description)
        Exit Sub

    End Sub

    Private Sub IonicPolarization(ByRef polarization_factor() As Double, ByRef polartempexp() As Double, ByRef Feed As Stream, ByRef perm As Stream)
        'Purpose: To calculate the polarization factor due to electrical charge
        'Assumptions: flow, TDS vary linearly over length
        'Calls: none
        'Input: Feed, perm, ionic Flux
        'Output: "a" array


        Dim Cf_TDS As Double
        Dim Cp_TDS As Double
        Dim x As Integer

        On Error GoTo errorhandler

        For x = 1 To Feed.Solute.Count()
            Cf_TDS = Feed.Solute(x).Concentration / Feed.Solute(x).Molecular_Weight
            Cp_TDS = perm.Solute(x).Concentration / perm.Solute(x).Molecular_Weight
            If Cf_TDS <> 0 Then
                ' The same polarization formula in molar terms. A zero feed concentration gives 1,
                ' and results below 1 are raised to 1.
                polarization_factor(x) = Cp_TDS / Cf_TDS + polartempexp(x) * (Cf_TDS - Cp_TDS) / Cf_TDS
            Else
                polarization_factor(x) = 1
            End If
            If polarization_factor(x) < 1 Then polarization_factor(x) = 1
        Next

        Exit Sub

errorhandler:
        EH.colMsg.Add("*Exception in Element:IonicPolarization: " & Err.Description)
    End Sub

    Private Function pressure_drop_within_element() As Double

        'Purpose: To calculate pressure_drop_within_element in bar
        'Assumptions: linear pressure_drop_within_element in feed along length of the element, ignore concentrate flow changes
        'Input: ElementGeometry Class, feed, perm

        Dim flow_velocity As Double
        Dim fluid_flow As Double
        Dim element_aperture_m As Object
        Dim Reynolds_number As Double

        On Error GoTo errorhandler
        'Calculate pressure_drop_within_element due to pipe friction
        With Construction
            'Average Feed and Concentrate Flow for pressure_drop_within_element calculation
            'Modify such that flow is the arithmetic mean flow
            'New Version, perm modifies fluid flow
            fluid_flow = CurFeed.flow - Permeate.flow / 2
            element_aperture_m = 2 * .Brine_Thickness

            'Laminar flow is ignored, assuming flow is
            '   always symmetrical (split flow).
            flow_velocity = fluid_flow / (.Brine_Thickness * .Effective_Surface_Area / .Path_Length) * 0.0001261666

            If flow_velocity > 0 Then
                Reynolds_number = flow_velocity * element_aperture_m / CurFeed.kinematic_viscosity()
                'Unwrapping for potential compiler problem
                ' A calculation is made on each element or housing with in each stage with in each pass and the wrapped
                '   formula causes an underisable error that comes and goes. It is best to avoid this.
                pressure_drop_within_element = 0.28962934199999996 * .Pressure_Drop_Coefficient * (Reynolds_number ^ .Pressure_Drop_Exponent) * .Path_Length / element_aperture_m * (flow_velocity ^ 2)
            Else
                pressure_drop_within_element = 0
            End If
        End With

        Exit Function



errorhandler:
        EH.colMsg.Add("*Exception in Element:pressure_drop_within_element: " & Err.Description)
        Exit Function

    End Function

    Private Function Element_Pressure_Drop(ByRef Feed As Stream) As Double

        'Purpose: To calculate pressure_drop in bar
        '   of a FEED as a function of its temperature and flow
        'Assumptions: linear pressure_drop in feed along length of the element, ignore concentrate flow changes
        'Input: ElementGeometry Class, Feed


        Dim pressure_drop, flow_velocity, element_aperture_m, Reynolds_number As Double
        Dim fluid_flow As Double


        ' Uses the given stream's full flow, with no permeate subtracted.
        fluid_flow = Feed.flow

        On Error GoTo errorhandler
        With Construction
            'Calculate pressure_drop_within_element due to pipe friction
            element_aperture_m = 2 * .Brine_Thickness
            flow_velocity = fluid_flow / (.Brine_Thickness * .Effective_Surface_Area / .Path_Length) * 0.0001261666

            If flow_velocity > 0 Then
                Reynolds_number = flow_velocity * element_aperture_m / Feed.kinematic_viscosity()
                'Unwrapping for potential compiler problem
                'Calculation made in each element within each stage within each pass caused an
                'intermittent and unconsitent error.
                pressure_drop = 0.28962934199999996 * .Pressure_Drop_Coefficient * (Reynolds_number ^ .Pressure_Drop_Exponent) * .Path_Length / element_aperture_m * (flow_velocity ^ 2)
            Else
                pressure_drop = 0
            End If
            Element_Pressure_Drop = pressure_drop
        End With
        Exit Function


errorhandler:
        EH.colMsg.Add("*Exception in Element:Element_Pressure_Drop: " & Err.Description)
    End Function


    Private Function effective_A_value(ByRef FeedTDS As Double, ByRef FeedOsmoticPressure As Double) As Double
        'Purpose: Because of "boundary layer" effects that increase the concentration of the membrane
        'surface, the effective osmotic pressure against which the element water pressure acts is
        'higher than the calculated increase in concentration resulting from the passage of
        'salt compared to water. Boundary layer effects (concentration polarization) also reduce
        'the amount of water which actually passes through the membrane, and to compensate for
        'this a multiplier for the A value is needed which is a function of water flow. Brackish
        'water membrane elements typically have a concentration polarization factor even at low
        'fluxes of 1.7 to 3.0, and this concentration polarization adjusted value of the A value
        'is termed the effective A value.
        'The magnitude of concentration polarization is effected by the fluid flow properties along
        'the strained membrane surface, and membrane geometrical factors. These factors can
        'be used to calculate an element's diffusion coefficient, and the effective A value is
        'corrected by dividing by the diffusion coefficient.
        'Calls: none


        Dim A1 As Double
        Dim Diff_Constant As Double
        Dim alpha As Double
        Dim bConcPolarization As Double
        Dim CFL2 As Double
        Dim D5 As Double
        Dim d6 As Double


        On Error GoTo errorhandler
        A1 = 40 'units are pounds per square inch
        'Get flow factor
        '   Data are in metric units, convert to kg/M2/hr for calculations
        If FeedOsmoticPressure < 300 Then
            CFL2 = 59.017941454202074 'kg/m ^ 2 / hr / bar
        Else
            CFL2 = (1 + 0.812 * (FeedOsmoticPressure - 300)) / 0.016944
        End If
        '
        D5 = (1 - Math.Exp(-5000 / 1400) + Math.Exp((FeedOsmoticPressure - 1400) / 392)) / eMembrane.A_value
        '
        Diff_Constant = 1 / (CFL2 + D5)

        'Get alpha
        alpha = Math.Sqrt(Diff_Constant * A1 * Construction.Leaf_Length * Construction.Leaf_Length * 82.81)

        ' tanh(alpha) written with exponentials.
        d6 = (Math.Exp(alpha) - Math.Exp(-alpha)) / (Math.Exp(alpha) + Math.Exp(-alpha))
        ' Scales the polarization loss by kinematic viscosity relative to a reference of
        ' 0.000001037413244.
        bConcPolarization = 1 - (1 - d6 / alpha) * CurFeed.kinematic_viscosity() / 0.000001037413244

        effective_A_value = Diff_Constant * bConcPolarization

        Exit Function

errorhandler:
        EH.colMsg.Add("*Exception in Element:effective_A_value: " & Err.Description)
    End Function

    Private Function effective_A_value2(ByRef FeedTDS As Double, ByRef FeedOsmoticPressure As Double, ByRef AppliedPressure As Double) As Double
        'Purpose: Because of "boundary layer" effects that increase the concentration of the membrane
        'surface, the effective osmotic pressure against which the element water pressure acts is
        'higher than the calculated increase in concentration resulting from the passage of
        'salt compared to water. Boundary layer effects (concentration polarization) also reduce
        'the amount of water which actually passes through the membrane, and to compensate for
        'this a multiplier for the A value is needed which is a function of water flow. Brackish
        'water membrane elements typically have a concentration polarization factor even at low
        'fluxes of 1.7 to 3.0, and this concentration polarization adjusted value of the A value
        'is termed the effective A value.
        'This version also corrects the A value for the applied pressure.
        'Calls: StandardPermeatePD()


        Dim K1, b4, C5, D5, d6, E7 As Double

        On Error GoTo errorhandler
        'Get flow factor
        '   Data are in metric units, convert to kg/M2/hr for calculations
        K1 = 1 / eMembrane.A_value - 59.017941454202074

        If FeedOsmoticPressure < 2000 Then
            'At high osmotic pressures the effective A factor is close to 0.
            D5 = (1 - Math.Exp(-5000 / 1400) + Math.Exp((FeedOsmoticPressure - 1400) / 392)) * K1
            b4 = (D5 + 59.017941454202074)      '1 / Diff_Constant

            'get "b" coefficent for pr - flow characteristic equation
            Dim a5 As Double
            Dim B6 As Double
            If (eMembrane.PercentPolysulfoneSolids > 15) Then
                ' Compaction slope, clamped at or below 0 so that pressure can only lower A.
                B6 = -(0.000772 * (1440 / b4)) + 0.0000277
                If B6 > 0 Then B6 = 0
            Else
                B6 = -(0.000425 * (1440 / b4)) + 0.0000114
                If B6 > 0 Then B6 = 0
            End If

            'Temp Corr factor for b coefficient, Ref #SWDT.0.05
            B6 = (1 + 0.014 * (CurFeed.temperature - 25)) * B6


            'solve for maximum flux where p+jv*60*24/A1=0, i.e the flux across the membrane is zero. For constant
            '   flux it must always be positive for (jv*60*24/A1) which means that if dP is less than 0, that
            '   cavatation can occur and air can enter the system. For our calculations this means that pressure
            '   can not be allowed to be below 0 psi to preserve constant flux across the membrane. Therefore
            '   the maximum allowable flux is when jv=0, or limited by the sign of dP.

            Dim MaxPressure As Double
            If B6 = 0 Then
                'If b equals 0, infinite flow, b can never be 0, a must go to 0, root undefined
                a5 = 1 / b4
            Else
                ' Flux goes as P * (a + B6 * P), and its peak lies at P = -a / (2 * B6). Above
                ' that pressure, a5 is scaled down by MaxPressure / AppliedPressure, so the
                ' modeled flux stays at its peak and does not fall.
                MaxPressure = -(1440 / b4) / (2 * B6)

                If (MaxPressure > AppliedPressure) Then
                    a5 = ((B6 * AppliedPressure + 1440 / b4) / 60) / 24
                Else
                    'if we have a high dP, than we must use use LTM@max Jv - Pr = dP
                    'reduce a proportionately so the effective A value changes proportional to area.
                    a5 = ((B6 * MaxPressure + 1440 / b4) / 60) / 24
                    a5 = a5 * MaxPressure / AppliedPressure
                End If
            End If

            ' Floors the result at 1e-8. Feed osmotic pressure of 2000 or more also returns 1e-8.
            If a5 < 0.00000001 Then
                effective_A_value2 = 0.00000001
            Else
                Dim SPD4 As Object
                SPD4 = StandardPermeatePD(AppliedPressure)

                C5 = Math.Sqrt(SPD4 * Construction.Leaf_Length * Construction.Leaf_Length * 82.81 * a5)
                E7 = (Math.Exp(C5) - Math.Exp(-C5)) / (Math.Exp(C5) + Math.Exp(-C5))
                ' 1 - (1 - E7 / C5) reduces to tanh(C5) / C5, a leaf effectiveness factor below 1.
                ' E7 is tanh(C5) written with exponentials.
                d6 = 1 - (1 - E7 / C5)
                effective_A_value2 = d6 * a5
            End If
            Exit Function
        Else
            effective_A_value2 = 0.00000001
        End If

        Exit Function

errorhandler:
        EH.colMsg.Add("*Exception in Element:effective_A_value2: " & Err.Description)

    End Function

    Private Function effective_A_value3(ByRef FeedOsmoticPressure As Double, ByRef AppliedPressure As Double) As Double
        'Purpose: Because of "boundary layer" effects (concentration polarization) the amount of water which actually
        'passes through the membrane varies with the product water flux. The A value, a parameter which
        'describes the basic permeability for water through the membrane, is corrected for membrane
        'compaction at the applied pressure and for concentration polarization, giving the
        'effective A value of the element.
        'Assumptions: temp is feed temp
        'Calls: StandardPermeatePD(), current stream temperature
        'Output: effective A value

        Dim J, D1, E7, D2, D3, K2 As Double
        Dim cn As System.Data.OleDb.OleDbConnection
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim sVarious As String

        Dim CompactionTimeConst As Double
        Dim dFactorHi As Double
        Dim CompactionTempPSF As Double
        Dim CompactionTempLo As Double
        Dim K1, dFeedTemp, dMaxPressure, dAlpha, D4, dEff As Double
        Dim SPD7 As Double


        Dim OutFile As String

        OutFile = nCurrentIteration & sCurrentStage & nCurrentElement
        CompactionTimeConst = 0.00042535
        CompactionTempPSF = 0.00503
        CompactionTempLo = 0.01611
        dFactorHi = 2
        On Error GoTo errorhandler

        If (bHysteresisON) Or (bUseNewValues) Then
            cn = clsAppDB.GetConnection(sStartPath)
            If bUseNewValues Then
                'Load the compaction parameters from the compaction table
                sVarious = "SELECT mao, mTH, mTL, Kip FROM tCompaction"
                cmd = New OleDb.OleDbCommand(sVarious, cn)
                dr = cmd.ExecuteReader
                dr.Read()
                CompactionTimeConst = dr.Item(0)
                CompactionTempPSF = dr.Item(1)
                CompactionTempLo = dr.Item(2)
                dFactorHi = dr.Item(3)
                dr.Close()
                cmd.Dispose()
            End If
        End If

        'Ref #SWDT.0.05, #SWDT.0.06
        'compaction correction of a value, needed for calculation
        'of the A value of each vessel.

        If eMembrane.PercentPolysulfoneSolids > 15 Then
            K1 = -(0.000772 * (eMembrane.A_value * 60 * 24)) + 0.0000277
            If K1 > 0 Then K1 = 0
        Else
            K1 = -(CompactionTimeConst * (eMembrane.A_value * 60 * 24)) + 0.0000114
            If K1 > 0 Then K1 = 0
        End If


        dFeedTemp = CurFeed.temperature
        ' Separate temperature slopes apply above and at or below 25 °C. At exactly 25 °C, K1 is
        ' unchanged.
        If dFeedTemp > 25 Then
            K1 = (1 + CompactionTempPSF * (dFeedTemp - 25)) * K1
        Else
            K1 = (1 + CompactionTempLo * (dFeedTemp - 25)) * K1
        End If

        If K1 = 0 Then
            D3 = eMembrane.A_value
        Else

            ' dFactorHi plays the role of the 2 in the vertex formula P = -a / (2 * K1). Loading
            ' it from tCompaction moves the pressure at which the compacted A value stops rising
            ' with pressure.
            dMaxPressure = -(1440 * eMembrane.A_value) / (dFactorHi * K1)
            If dMaxPressure > AppliedPressure Then
                D3 = ((K1 * AppliedPressure + 1440 * eMembrane.A_value) / 60) / 24
            Else
                D3 = ((K1 * dMaxPressure + 1440 * eMembrane.A_value) / 60) / 24
                D3 = D3 * dMaxPressure / AppliedPressure
            End If
        End If

        'On the second run use the stored composite A value
        If bHysteresisON And (nRunNumber = 2) Then
            sVarious = "SELECT CompactedAValueComposite FROM tHysteresis"
            cmd = New OleDb.OleDbCommand(sVarious, cn)
            dr = cmd.ExecuteReader
            Do While dr.Read()
                D3 = dr.Item(0)
            Loop

            D3 = dStoredCompositeAval
        End If

        'Ref #SWDT.0.07
        If AppliedPressure > 800 Then
            D2 = 0.00042952781370651067
        Else
            D2 = 1 / (59.017941454202074 + 0.0035455 * AppliedPressure * AppliedPressure)
        End If

        E7 = 1 / (1 / eMembrane.A_value - 1 / D2)
        K2 = 1 / D3 - 1 / E7

        If FeedOsmoticPressure < 2000 Then

            ' D1 falls from about E7 at low osmotic pressure toward 0.1 * E7 at high. At
            ' FeedOsmoticPressure = 900 the exponential is 1, so D1 = E7 * (0.1 + 0.9 / 1.9975),
            ' about 0.55 * E7.
            D1 = E7 * (0.1 + 0.9 / (1 - Math.Exp(-6) + Math.Exp((FeedOsmoticPressure - 900) / 150)))
            ' Resistances add in series: 1/J = 1/D3 - 1/E7 + 1/D1. When D1 equals E7 the last two
            ' terms cancel and J equals the compacted value D3. A rising feed osmotic pressure
            ' shrinks D1 and so lowers J.
            J = 1 / (K2 + 1 / D1)
            If J > 0.00000001 Then
                SPD7 = StandardPermeatePD(AppliedPressure)
                dAlpha = Math.Sqrt(SPD7 * Construction.Leaf_Length * Construction.Leaf_Length * 82.81 * J)
                D4 = (Math.Exp(dAlpha) - Math.Exp(-dAlpha)) / (Math.Exp(dAlpha) + Math.Exp(-dAlpha))
                dEff = 1 - (1 - D4 / dAlpha)
                effective_A_value3 = dEff * J

            Else
                effective_A_value3 = 0.00000001

            End If

        Else
            effective_A_value3 = 0.00000001

        End If

        If bHysteresisON Then
            'An increase in leaf packing desity and the smaller spacing of adjacent leaves causes
            'an increase in membrane compaction when operated. Therefore the leaf element displays
            'higher values of hysteresis and longer times to compact.
            If nRunNumber = 1 Then
                sVarious = "INSERT INTO tHysteresis (CompactedAValueComposite) VALUES(?)"

                cmd = New OleDb.OleDbCommand(sVarious, cn)
                cmd.Parameters.Add("CompactedAValueComposite", OleDb.OleDbType.Double).Value = D3
                cmd.ExecuteNonQuery()
                PrintLine(LogFile, Replace(sVarious, "?", CStr(D3)))
                'Stored for the second run
                dStoredCompositeAval = D3
            End If
        End If
        If cn IsNot Nothing Then cn.Close()

        Exit Function

errorhandler:
        EH.colMsg.Add("*Exception in Element:effective_A_value3: " & Err.Description)
        If cn IsNot Nothing Then cn.Close()
        Exit Function

    End Function

    Private Function StandardPermeatePD(ByRef AppliedPressure)

        On Error GoTo errorhandler
        'To find a generic permeate flow rate at a given pressure for standard membrane compaction (solely membrane)
        '   this formula can be used to determine a factor of compaction in the Beta formula.


        If eMembrane.PercentPolysulfoneSolids > 15 Then
            ' Linear in pressure. With more than 15% polysulfone solids at 400 it gives 25.99 + 30
            ' = 55.99.
            StandardPermeatePD = 25.99 + 0.075 * AppliedPressure
        Else
            StandardPermeatePD = 97.17 + 0.0425 * AppliedPressure
        End If


        Exit Function
errorhandler:
        EH.colMsg.Add("*Exception in Element:StandardPermeatePD: " & Err.Description)
        Exit Function
    End Function

    Private Function CompactionCorrection(ByRef Avalue As Double, ByRef PercentPSF As Double, ByRef Pressure As Double, ByRef temperature As Double) As Double
        'To correct A value for the compaction of the membrane as the applied pressure increases
        'Ref #SWDT.0.05
        Dim ICoefSlope As Double
        Dim CoefLowPressure As Double
        Dim CompactionLowPressureTemp As Double

        On Error GoTo errorhandler
        'Membrane compaction becomes significant at pressures above about 800 psi.
        'CoefPF% varies with base material on membrane surface.

        If PercentPSF > 14 Then
            'Ref SWDT.05
            ICoefSlope = -0.0010146 + 0.00009288 * PercentPSF

            If temperature > 25 Then
                CoefLowPressure = 1.13097 + -0.0052388 * temperature
            Else
                CoefLowPressure = 1.0
            End If

            'Ref #SWDT.0.06
            'Get Pressure where compaction meets temp. factor
            CompactionLowPressureTemp = 800 + (CoefLowPressure - 1) / (CoefLowPressure * ICoefSlope)
            If Pressure > CompactionLowPressureTemp Then
                CompactionCorrection = CoefLowPressure * (Avalue - Avalue * ICoefSlope * (Pressure - 800))
            Else
                CompactionCorrection = Avalue
            End If
        Else
            CompactionCorrection = Avalue
        End If

        Exit Function
errorhandler:
        EH.colMsg.Add("*Exception in Element:CompactionCorrection: " & Err.Description)
    End Function

    Private Function temperature_correction_factor(ByRef temperature As Double) As Double
        'Purpose: To calculate temperature correction factor for temp and A
        'Assumptions: permeate and feed temperature are equal
        'Calls: none
        'Input: Feed, A_TCF_Factor
        'Output: temperature correction factor

        On Error GoTo errorhandler

        ' Arrhenius-type factor equal to 1 at 25 °C (298.15 K). A factor of 3000 at 15 °C gives
        ' exp(-0.349), about 0.705.
        If temperature > 25 Then
            temperature_correction_factor = Math.Exp(eMembrane.A_TCF_Factor_Hi * (1 / 298.15 - 1 / (temperature + 273.15)))
        Else
            temperature_correction_factor = Math.Exp(eMembrane.A_TCF_Factor_Lo * (1 / 298.15 - 1 / (temperature + 273.15)))
        End If
        Exit Function

errorhandler:
        EH.colMsg.Add("*Exception in Element:temperature_correction_factor: " & Err.Description)
    End Function

End Class
