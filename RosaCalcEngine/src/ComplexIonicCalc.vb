Option Explicit On 

''' <summary>
''' All solver state lives in module-level arrays shared by every caller. Before MembCalc2Flux,
''' callers set Area, CfEnter, CpTemp, Dm, Charge and PolarTempExp3 for the first Count ions. The
''' arrays hold NumIonsMax + 1 = 21 entries, so Count must not exceed 21.
''' </summary>
Module ComplexIonicCalc
    ' ==============================================================
    ' Module ComplexIonicCalc
    ' ==============================================================
    '
    ' Description:
    ' ------------
    ' Provides dynamic array commands and function calculations
    ' required for complex ion permeate calculations.
    '
    ' External Dependencies
    ' ---------------------
    ' CorrectImbalance: Called in from MembCalc2Flux, FindConvergence,
    ' SolveMultiVariableCp, Amotry and IntegrateToPermeate, this function
    ' adjusts the CP values to maintain charge balance.
    '
    ' IntegrateToPermeate: Called in from SolveMultiVariableCp and OurFunction,
    ' this function integrates the concentration and ph profile from perm to conc.
    '
    ' ==============================================================

    Public Area As Double
    ''' <summary>
    ''' Set True when FindConvergence reaches its iteration cap. Nothing in this module sets it back
    ''' to False.
    ''' </summary>
    Public bAbort As Boolean

    'This routine nonlinear solves for permeate concentration. The variables referred to while commenting
    'within the subroutines are in reference to SW90 program. A 4th variable called charge is introduced in
    'this version of the program.

    'Variable Definitions:
    '   Geometric constants:
    '       Area
    '       NumIonsNotZero - Number of ions above NominalZeroConcentration
    'Constants:
    '   Simulation constants:
    '       IntegrationSteps - Number of subdivisions to perform numerical integration

    '   Convergence Specifications:
    '       RequiredConvergence - Required sum of differences for the pressure
    '                               pushing flow through the membrane

    '       NominalZeroConcentration

    'Calculation Constants:
    '   Array Dimensions:
    '       NumIonsMax - Maximum number of ionic species

    'Constants
    Const RequiredConvergence As Double = 0.001

    '   Simulation constants:
    Const NominalZeroConcentration As Double = 0.0000001
    ''' <summary>
    ''' TOL in IntegrateToPermeate is 1/25 = 0.04.
    ''' </summary>
    Const IntegrationSteps As Short = 25

    '   Calculation Constants:
    Const NumIonsMax As Short = 20

    'Variables
    '   Geometric constants:
    Private NumIonsNotZero As Integer

    Private flow As Double          ' flow in per sq. meters
    Private Flux As Double          ' flow through membrane

    Private Cf(NumIonsMax) As Double 'Feed
    Public CfEnter(NumIonsMax) As Double
    Private Cm(NumIonsMax) As Double 'Interface
    Private Cp(NumIonsMax) As Double 'Permeate
    Public CpTemp(NumIonsMax) As Double
    'Array containing last calculated CpVlaues.
    Private LastCalcCp(NumIonsMax) As Double

    Private DiffCp(NumIonsMax) As Double 'Change in Cp caused in membrane

    '   Simulation variables:
    Public Dm(NumIonsMax) As Double '   Solute Diffusion Coefficient
    Public PolarTempExp3(NumIonsMax) As Double
    Public Charge(NumIonsMax) As Double 'Vector of Ion Charges
    Public DiffConst(NumIonsMax) As Double 'Tabular results of OSMO calc
    ''' <summary>
    ''' Solves the permeate concentrations of Count ions at the given flow and flux and returns them
    ''' in CpTemp. A Count of 0 or less returns without touching any state.
    ''' </summary>
    Public Sub MembCalc2Flux(ByVal Count As Short, _
                             ByVal FlowIn As Double, _
                             ByVal FluxIn As Double)
        Dim i As Short
        Dim SameFirst As Boolean
        On Error GoTo lMemb2Flux_err
        SameFirst = True
        'These numbers are used to set the number dimensions of the arrays

        If Count <= 0 Then
            Exit Sub
        End If

        ' A warm start from LastCalcCp is tried only when the ion count matches the previous call.
        ' The match checks the count alone, and AssignBestCp keeps whichever guess scores lower.
        If Count <> NumIonsNotZero Then SameFirst = False
        NumIonsNotZero = Count

        flow = FlowIn
        Flux = FluxIn

        'These arrays are global and should not be assigned

        For i = 0 To NumIonsNotZero - 1
            Cf(i) = CfEnter(i) 'asgn cf to feed for this calc.
        Next
        ' internally so they are initialized again
        CorrectImbalance(Cf)

        If SameFirst Then
            AssignBestCp(LastCalcCp, CpTemp)
        Else
            For i = 0 To NumIonsNotZero - 1
                Cp(i) = CpTemp(i)
            Next
        End If

        ' The engine to actually calculate the concentration values.
        FindConvergence()

        ' CpTemp is both the input guess and the output. LastCalcCp keeps the same result for the
        ' next warm start.
        For i = 0 To NumIonsNotZero - 1
            CpTemp(i) = Cp(i) 'Set temporary array for the next iteration
            LastCalcCp(i) = Cp(i)
        Next

        Exit Sub

lMemb2Flux_err:
        EH.colMsg.Add("modComplexIonCalc:MembCalc2Flux: " & Err.Description)

    End Sub
    ''' <summary>
    ''' OurFunction overwrites Cp and DiffCp while scoring, so Cp is assigned only after both
    ''' guesses are scored. On a tie, CpTemp wins.
    ''' </summary>
    Public Sub AssignBestCp(ByRef CpGuess() As Double, ByRef CpTemp() As Double)
        Dim i As Short
        On Error GoTo lAss_Best_Cp_err
        If OurFunction(CpGuess) < OurFunction(CpTemp) Then
            For i = 0 To NumIonsNotZero - 1
                Cp(i) = CpGuess(i)
            Next
        Else
            For i = 0 To NumIonsNotZero - 1
                Cp(i) = CpTemp(i)
            Next
        End If
        Exit Sub

lAss_Best_Cp_err:
        EH.colMsg.Add("modComplexIonCalc:AssignBestCp: " & Err.Description)

    End Sub
    ''' <summary>
    ''' Each pass refines Cp with SolveMultiVariableCp, then pushes further along the change that
    ''' call made. The loop stops when the summed relative change falls below RequiredConvergence,
    ''' or after 1000 passes.
    ''' </summary>
    Public Sub FindConvergence()
        'This function is designed to accommodate the entry of high concentration values, when 
        'entered by the user. It find approximate Cp values by assuming that the curves are
        'exponential.
        Dim k As Integer
        Dim j As Integer
        Dim Counter As Integer
        Dim Cptempvalues(NumIonsMax) As Double
        Dim Convergence As Double
        Dim FuncMin As Double
        Dim FuncTry As Double
        Dim Difference(NumIonsMax) As Double
        Dim MinimizeFraction As Double
        Dim Lambda As Double
        On Error GoTo lFindConv_err
        'Calculating the concentration

        Counter = 0 'Initialize counter
        ' The previous-pass values start at 0, so the first pass measures the sum of 2·Cp/CfEnter.
        ' For example, Cp 0.5 and CfEnter 10 give 0.1, so the loop rarely stops on the first pass.
        For k = 0 To NumIonsNotZero - 1
            Cptempvalues(k) = 0
        Next

        'Finding the best concentration values
        Do
            'Incrementing our counter
            Counter = Counter + 1

            MinimizeFraction = RequiredConvergence
            'Finding our optimized Cp value arrary
            SolveMultiVariableCp(MinimizeFraction)

            'Calculating required convergence.
            Convergence = 0

            For j = 0 To NumIonsNotZero - 1
                ' Each term divides by CfEnter(j). A zero there gives Infinity or NaN for Doubles
                ' rather than an error, so the handler does not catch it.
                Convergence = Convergence + Math.Abs(2 * (Cp(j) - Cptempvalues(j)) / CfEnter(j))
                Difference(j) = Cp(j) - Cptempvalues(j)
                Cptempvalues(j) = Cp(j)

            Next

            FuncMin = OurFunction(Cp)
            FuncTry = 0
            Lambda = 0
            ' Line search: Cp moves by Difference times 1, 2, 4 and so on while the error falls,
            ' and equal error does not count as progress. The first step that does not lower the
            ' error restores the previous Cp and ends the search. On exit Cptempvalues equals Cp,
            ' so the next pass measures only the change made by SolveMultiVariableCp.
            Do Until Not (FuncTry < FuncMin)

                For k = 0 To NumIonsNotZero - 1
                    Cptempvalues(k) = Cp(k)
                    Cp(k) = Cp(k) + Difference(k) * 2 ^ Lambda
                    If Cp(k) < 0 Then
                        Cp(k) = NominalZeroConcentration
                    End If
                Next

                CorrectImbalance(Cp)
                FuncTry = OurFunction(Cp)

                If Not (FuncTry < FuncMin) Then
                    For j = 0 To NumIonsNotZero - 1
                        Cp(j) = Cptempvalues(j)
                    Next
                Else
                    FuncMin = FuncTry
                    Lambda = Lambda + 1
                End If

            Loop

        Loop Until (Convergence < RequiredConvergence) Or (Counter = 1000)

        ' Cp keeps its last values here. Callers see the failure only through bAbort or EH.colMsg.
        If Counter >= 1000 Then
            EH.colMsg.Add("Failed to converge in 1000 iterations in modComplexIonCalc:FindConvergence.")
            bAbort = True
        End If

        Exit Sub

lFindConv_err:
        EH.colMsg.Add("*Exception in modComplexIonCalc:FindConvergence: " & Err.Description)

    End Sub
    ''' <summary>
    ''' Works in two phases. First it steps along DiffCp with shrinking fractions. If the error is
    ''' still above RequiredConvergence, it then runs a simplex search over N+1 trial vectors. The
    ''' error is the sum of |DiffCp|/CfEnter, the same measure as OurFunction. The parameter shadows
    ''' the module constant, and FindConvergence passes 0.001.
    ''' </summary>
    Public Sub SolveMultiVariableCp(ByRef RequiredConvergence As Double)
        'Solves two ion cases - uses a bisection method
        'Solves multi-ion cases  - Amoeba

        'ant variables
        'Real variables
        Const ArraySize As Short = 30
        Dim Permsave(ArraySize) As Double
        Dim Differences(ArraySize) As Double
        Dim OldDifference As Double
        Dim ValueOK As Boolean
        Dim Convergence(ArraySize) As Double
        Dim SameCount As Long

        ' P (0 to Ndim) full of concentration vectors,
        ' y() holds error results for P
        'dimension to 32, 31 to guarantee
        Dim Y(ArraySize + 1) As Double
        ' Row NumSolutes of P holds the best stepping result, and rows 0 to N-1 hold the per-ion
        ' perturbations. Y holds the error of each row.
        Dim P(ArraySize + 1, ArraySize) As Double

        Dim NumSolutes As Integer
        Dim n As Short 'Counters
        Dim m As Integer
        Dim i As Short
        Dim k As Short
        On Error GoTo lSolveMultiVar_err

        'Determining true values of permeate concentration through this procedure

        Call CorrectImbalance(Cp)
        Call IntegrateToPermeate()

        Convergence(0) = 0

        SameCount = 0

        'n refers to the Cp
        NumSolutes = NumIonsNotZero
        For n = 0 To NumIonsNotZero - 1
            ' The floor gives Permsave a positive start, which the later divisions by Permsave(n)
            ' rely on.
            If Cp(n) < NominalZeroConcentration Then
                Cp(n) = NominalZeroConcentration
            End If
            Permsave(n) = Cp(n)

            P(NumSolutes, n) = Cp(n)
            Differences(n) = DiffCp(n)
            Convergence(0) = Convergence(0) + Math.Abs(Differences(n)) / CfEnter(n)

        Next
        Y(NumSolutes) = Convergence(0)
        ValueOK = False


        'Using the bisection method and only cycling through the first row
        'Until a satisfactory Cp values is reached

        m = 1
        ' m sets the step fraction to 1/2^m of DiffCp, so m = 1 tries half the step. A worse
        ' result raises m. A better result is kept, refreshes the direction from the new DiffCp,
        ' and lowers m only while m > 2. The m > 10 check runs before scoring, so a step with m =
        ' 11 is still scored. SameCount counts the accepted steps.
        Do While ValueOK = False
            'm refers to the step division number

            'Preparing Cp with bisection change.
            For n = 0 To NumIonsNotZero - 1
                Cp(n) = Permsave(n) + Differences(n) / 2 ^ m

                ' Reduce step size on poor performance
                If Cp(n) < 0 Then
                    For k = 0 To NumIonsNotZero - 1
                        ' This makes Differences(n) equal to (NominalZeroConcentration −
                        ' Permsave(n))·2^m, so Cp(n) lands exactly on NominalZeroConcentration.
                        Differences(k) = Differences(k) * (NominalZeroConcentration - Permsave(n)) / (Differences(n) / 2 ^ (m))
                    Next
                    For k = 0 To n
                        Cp(k) = Permsave(k) + Differences(k) / 2 ^ (m)
                    Next
                End If

                If Cp(n) > Permsave(n) * 3 Then
                    For k = 0 To NumIonsNotZero - 1
                        ' With m = 1 this puts Cp(n) at 1.75 × Permsave(n). In general the result
                        ' is Permsave(n)·(1 + 3/4^m).
                        Differences(k) = Differences(k) * ((3 * (Permsave(n))) / Differences(n) / 2 ^ m)
                    Next
                    For k = 0 To n
                        Cp(k) = Permsave(k) + Differences(k) / 2 ^ m
                    Next
                End If

            Next

            ' to avoid infinite bisection,limit size of m
            ' to 10
            If m > 10 Then
                ValueOK = True
            End If

            ' break loop, make the procedure more efficient ' by avoiding calculation for divergences.
            If SameCount > 100 Then
                ValueOK = True
            End If

            ' evaluate new values of permeate concentrations
            Call CorrectImbalance(Cp)
            Call IntegrateToPermeate()


            'Determining convergence based on the absolute sum of the differences for every variable
            Convergence(m) = 0
            For i = 0 To NumIonsNotZero - 1
                Convergence(m) = Convergence(m) + Math.Abs(DiffCp(i)) / CfEnter(i)
            Next

            If Convergence(m) < Convergence(0) Then
                SameCount = SameCount + 1
                Convergence(0) = Convergence(m)

                For k = 0 To NumIonsNotZero - 1
                    Permsave(k) = Cp(k)
                    Differences(k) = DiffCp(k)
                    P(NumSolutes, k) = Cp(k)
                Next
                Y(NumSolutes) = Convergence(0)
                If m > 2 Then
                    m = m - 1

                End If
                If Convergence(0) < RequiredConvergence Then
                    ValueOK = True 'Exit the bisection method and proceed to analysis
                End If

            Else
                m = m + 1

            End If

        Loop 'convergence check end.

        ' The simplex gets N+1 vertices. Row NumSolutes is the best stepping point. Row n starts
        ' from that point with only ion n moved, and is then charge-corrected. Ion n moves by half
        ' its remaining DiffCp, or by Permsave(n)·RequiredConvergence when that relative step is
        ' below the tolerance; for example, Permsave 2 becomes 2.002.
        If Convergence(0) > RequiredConvergence Then
            For n = 0 To NumIonsNotZero - 1
                'Preparing initial vectors for Amoeba process.
                For i = 0 To NumIonsNotZero - 1
                    Cp(i) = Permsave(i)
                Next
                'It is very important to get convergence to firstly to check if it has converged out of
                'and if it has not it should not divide it by a fraction smaller than the convergence
                'amount.

                If Math.Abs(Differences(n) / Permsave(n)) > RequiredConvergence Then
                    Cp(n) = Permsave(n) + 0.5 * Differences(n)
                    If Cp(n) < NominalZeroConcentration Then
                        Cp(n) = NominalZeroConcentration
                    End If
                Else
                    Cp(n) = Permsave(n) + Math.Abs((Permsave(n) * RequiredConvergence))
                End If
                'Cp(n) is one of the axes

                Call CorrectImbalance(Cp)
                Call IntegrateToPermeate()

                'Calculating functional minimum for amoeba routine
                OldDifference = 0
                For i = 0 To NumIonsNotZero - 1
                    P(n, i) = Cp(i)
                    OldDifference = OldDifference + Math.Abs(DiffCp(i)) / CfEnter(i)
                Next
                Y(n) = OldDifference

            Next
            'Running the amoeba method

            Call Amoeba(P, Y, NumIonsNotZero, RequiredConvergence)
            k = 0
            For n = 1 To NumIonsNotZero
                If Y(n) < Y(k) Then k = n
            Next
            For i = 0 To NumIonsNotZero - 1
                Cp(i) = P(k, i)
            Next

        End If
        Exit Sub

lSolveMultiVar_err:
        EH.colMsg.Add("modComplexIonCalc:SolveMultiVariableCp: " & Err.Description)

    End Sub

    ''' <summary>
    ''' Minimises OurFunction by downhill simplex. P has Ndim+1 rows, one per vertex, each holding
    ''' Ndim concentrations, and Y holds their errors. PSUM holds the column sums of P and must
    ''' match P whenever Amotry is called. Ndim must be at least 1 because Y(1) is read.
    ''' </summary>
    Public Sub Amoeba(ByRef P(,) As Double, ByRef Y() As Double, _
                      ByVal Ndim As Short, ByVal Ftol As Double)
        Const NMAX As Short = 30

        'REQUIRES AMOTRY
        'MULTIDIMENSIONAL MINIMIZATION BY DOWNHILL SIMPLEX METHOD
        'ORIGINAL:  P IS ORIGINALLY DIMENSIONED TO P(NDIM+1,NDIM)
        Dim PSUM(NMAX) As Double

        Dim NFunc As Double
        Dim I As Short
        Dim J As Short
        Dim IHI As Short
        Dim INHI As Short
        Dim ILO As Short
        Dim RTOL As Double
        Dim SUM As Double
        Dim YSAVE As Double
        Dim YTRY As Double
        On Error GoTo lAmoeba_err

        Dim MPTS As Short

        MPTS = Ndim + 1
        NFunc = 0

        For J = 0 To Ndim - 1
            'LOOPS THROUGH EACH VARIABLE
            SUM = 0
            For I = 0 To MPTS - 1

                ' LOOPS THROUGH EACH VECTOR
                SUM = SUM + P(I, J)
            Next
            PSUM(J) = SUM
        Next

20:     ILO = 0

        ' FIRST, DETERMINE WHICH POINT IS THE HIGHEST ' (WORST) , NEXT HIGHEST NHI,
        ' AND LOWEST (BEST) BY LOOPING OVER THE POINTS
        ' IN THE SIMPLEX.

        If (Y(0) > Y(1)) Then
            IHI = 0
            INHI = 1
        Else
            IHI = 1
            INHI = 0
        End If

        For I = 0 To MPTS - 1

            If (Y(I) < Y(ILO)) Then ILO = I

            If (Y(I) > Y(IHI)) Then
                INHI = IHI
                IHI = I

            ElseIf (Y(I) > Y(INHI)) Then

                If (I <> IHI) Then INHI = I

            End If

        Next

        ' The test uses the absolute spread, doubled. For example, Y values of 0.0015 and 0.001
        ' give 0.001, which is not below an Ftol of 0.001.
        RTOL = 2 * Math.Abs(Y(IHI) - Y(ILO))


        ' COMPUTE THE FRACTIONAL RANGE FROM HIGHEST TO LOWEST
        ' AND RETURN IF SATISFACTORY

        If (RTOL < Ftol) Then
            Exit Sub
        End If


        ' Every pass adds at least 1 to NFunc, so at most 50 passes run. A reflection on its own
        ' is not counted.
        If (NFunc >= 50) Then Exit Sub 'NMAX TOTAL FUNCTION EVALUATION NOT
        ' ALLOWED

        ' BEGIN A NEW ITERATION,  FIRST EXTRAPOLATE BY A FACTOR -1 THROUGH THE
        ' FACE OF THE SIMPLEX ACROSS FROM THE HIGH POINT, I.E., REFLECT THE
        ' SIMPLEX FROM THE HIGH POINT.

        YTRY = Amotry(P, Y, PSUM, Ndim, IHI, -1.0#)

        If (YTRY <= Y(ILO)) Then

            'IF IT'S BEST POINT SO FAR, THEN TRY AN ADDITIONAL
            'EXTRAPOLATION BY A FACTOR OF 2.

            YTRY = Amotry(P, Y, PSUM, Ndim, IHI, 2.0#)
            NFunc = NFunc + 1

        Else  'ELSE IF NEW POINT IS NOT BETTER THAN LOWEST, THEN COMTRACT
            'ON THE OTHER SIDE OF THE SIMPLEX FROM THE HIGH POINT

            YSAVE = Y(IHI)
            ' YSAVE was read after the reflection, so it is the high value as that reflection may
            ' have replaced it. The 0.5 point lies halfway between the high vertex and the
            ' centroid of the others.
            YTRY = Amotry(P, Y, PSUM, Ndim, IHI, 0.5#)
            NFunc = NFunc + 1

            If (YTRY >= YSAVE) Then  ' TRY A CONTRACTION ALONG ALL DIMENSIONS
                'TOWARDS THE BEST POINT

                For I = 0 To MPTS - 1
                    If (I <> ILO) Then
                        For J = 0 To Ndim - 1
                            ' PSUM is borrowed as scratch for each shrunk vertex, which is why it
                            ' is rebuilt below. Unlike Amotry points, shrunk vertices are not
                            ' passed through CorrectImbalance.
                            PSUM(J) = 0.5 * (P(I, J) + P(ILO, J))
                            P(I, J) = PSUM(J)
                            ' TAKE AVERAGE, NOT GEOMETRIC MEAN....
                        Next
                        Y(I) = OurFunction(PSUM)
                    End If
                Next

                NFunc = NFunc + Ndim
                ' KEEP TRACK OF FUNCTION EVALUATIONS

                ' RECREATE PSUM ARRAY
                For J = 0 To Ndim - 1
                    SUM = 0
                    For I = 0 To MPTS - 1
                        SUM = SUM + P(I, J)
                    Next
                    PSUM(J) = SUM
                Next

            End If

        End If
        ' Returns to the ranking step. The only exits are the two tests above and the error
        ' handler.
        GoTo 20

lAmoeba_err:
        EH.colMsg.Add("modComplexIonCalc:Amoeba: " & Err.Description)

    End Sub
    ''' <summary>
    ''' The trial point works out to c + Fac·(high vertex − c), where c is the centroid of the other
    ''' vertices. Fac −1 reflects, 2 extends and 0.5 contracts. For example, with Ndim 2, other
    ''' vertices 3 and 5 and high vertex 1, Fac −1 gives 7.
    ''' </summary>
    Public Function Amotry(ByRef P(,) As Double, ByRef Y() As Double, ByRef Sum() As Double, _
                           ByVal Ndim As Short, ByVal Ihi As Short, ByRef Fac As Double) As Double
        Const NMAX As Short = 30
        Dim Fac1 As Double
        Dim Fac2 As Double
        Dim Ytry As Double
        Dim j As Short
        Dim PTRY(NMAX) As Double
        'EXTRAPOLATES BY A FACTOR FAC THROUGH THE FACE OF THE SIMPLEX ACROSS FROM
        'THE HIGH POINT, TRIES IT, AND REPLACES THE HIGH POINT IF THE NEW POINT IS
        'BETTER

        On Error GoTo lAmotry_err

        Fac1 = (1 - Fac) / Ndim
        Fac2 = Fac1 - Fac

        For j = 0 To Ndim - 1

            PTRY(j) = Sum(j) * Fac1 - P(Ihi, j) * Fac2
            ' Negative coordinates are raised to NominalZeroConcentration, and the whole point is
            ' then charge-corrected before scoring. The corrected point is what replaces the high
            ' vertex.
            If (PTRY(j) < 0) Then
                'If the amoeba suggests negative concentrations then it
                'will follow the gradient until it reaches zero.
                PTRY(j) = NominalZeroConcentration
            End If
        Next

        Call CorrectImbalance(PTRY)
        Ytry = OurFunction(PTRY)

        'IF THE NEW VECTOR IS BETTER, THEN REPLACE WORST WITH NEW WORST
        If (Ytry < Y(Ihi)) Then

            ' Sum is updated incrementally. It stays equal to the column sums of P only if every
            ' change to P goes through here or is followed by a rebuild.
            Y(Ihi) = Ytry

            For j = 0 To Ndim - 1

                'in theory these just shift the simplex away from the high point
                'Sum ( j )  Is a running total of p for all points. Adding ptry and
                'subtracting p(ihi,j) will reduce the high point's influence
                Sum(j) = Sum(j) + PTRY(j) - P(Ihi, j)
                'When it comes time to extrapolate again we will
                'be averaging the worst point with two times the average
                'of the others
                P(Ihi, j) = PTRY(j)

            Next

        End If
        Amotry = Ytry
        Exit Function

lAmotry_err:
        EH.colMsg.Add("modComplexIonCalc:Amotry: " & Err.Description)
        Exit Function

    End Function
    ''' <summary>
    ''' Scores a trial Cp: integrate across the membrane, then sum |DiffCp|/CfEnter. A score of 0
    ''' means the trial reproduces itself. As a side effect, module Cp is overwritten with the trial
    ''' values and Cf, Cm and DiffCp are recomputed.
    ''' </summary>
    Public Function OurFunction(ByRef CpTrialValues() As Double) As Double
        Dim i As Short
        Dim j As Short
        Dim Dif As Double
        On Error GoTo lZzOurFunction_err
        For i = 0 To NumIonsNotZero - 1
            Cp(i) = CpTrialValues(i) 'Let concentration in membrane = our permeate concentration
        Next

        Call IntegrateToPermeate()

        Dif = 0
        For j = 0 To NumIonsNotZero - 1
            Dif = Dif + Math.Abs(DiffCp(j)) / CfEnter(j)
        Next
        OurFunction = Dif
        Exit Function

lZzOurFunction_err:
        EH.colMsg.Add("modComplexIonCalc:OurFunction: " & Err.Description)

    End Function
    ''' <summary>
    ''' Uses the module flow, Flux, Area and Cp to compute Cf and the wall concentrations Cm, then
    ''' integrates Cm across the membrane and leaves DiffCp = Cm − Cp.
    ''' </summary>
    Public Sub IntegrateToPermeate()
        'Finds the diff Cp created due to the membrane in tempDiffCp.


        Dim NSTEP As Double
        Dim TOL As Double
        Dim i As Integer
        Dim K As Short
        Dim j As Short
        Dim CHTOT As Double
        Dim JHTOT As Double
        Dim DCM As Double
        Dim PC As Double
        Dim TEMP As Double

        On Error GoTo lInt2Perm_err
        ' the reduction of figures will avoid underflows in calculations
        NSTEP = IntegrationSteps
        TOL = 1 / NSTEP

        For K = 0 To NumIonsNotZero - 1
            ' Feed-side concentration with half the element's permeate removed. For example, flow
            ' 10, Flux·Area 4, CfEnter 100 and Cp 1 give (1000 − 2)/(10 − 2) = 124.75. The
            ' denominator is zero when flow equals Flux·Area/2.
            Cf(K) = (flow * CfEnter(K) - Flux * Area * Cp(K) / 2) / (flow - Flux * Area / 2)

            ' When the balance goes negative, Cf falls back to half of CfEnter and Cp is
            ' recomputed from flow and Flux·Area.
            If Cf(K) < 0 Then
                Cf(K) = CfEnter(K) / 2
                Cp(K) = CfEnter(K) / 2 * (flow - Flux * Area / 2) / (Flux * Area / 2)
            End If

            ' The factor is floored at 1 so that Cm is never below Cf. For example, Cp 1, Cf 100
            ' and PolarTempExp3 1.2 give 0.01 + 1.188 = 1.198.
            PC = Cp(K) / Cf(K) + PolarTempExp3(K) * (Cf(K) - Cp(K)) / Cf(K)
            If PC < 1 Then
                'If the calc engine indicates that PC has become less than one then
                ' make it equal to one
                PC = 1
            End If
            Cm(K) = Cf(K) * PC

        Next

        ' Cm is charge-balanced before integration. The three loops below step through the
        ' membrane with TOL = 0.04. The first loop's steps rise from TOL/2048 to TOL/4, about
        ' 0.5·TOL in total. The middle loop takes 23 steps of TOL. The last loop's steps fall from
        ' TOL to TOL/512, about 2·TOL in total. Every Dm(j) must be nonzero.
        Call CorrectImbalance(Cm)

        'Running the Runge Kutta method through the membrane

        For i = 0 To 9
            CHTOT = 0
            JHTOT = 0
            For j = 0 To NumIonsNotZero - 1
                CHTOT = CHTOT + (Charge(j) * Charge(j) * Cm(j))
                JHTOT = JHTOT + (Charge(j) * Flux * (-Cp(j)) / Dm(j))
            Next
            ' TEMP makes the sum of Charge(j)·DCM zero, so a step changes no net charge unless a
            ' value is clamped at zero. If no charged ion has a positive Cm, CHTOT is 0 and TEMP
            ' becomes Infinity or NaN.
            TEMP = JHTOT / CHTOT
            For j = 0 To NumIonsNotZero - 1
                DCM = (Flux * (-Cp(j)) / Dm(j)) - (Charge(j) * Cm(j) * TEMP)
                Cm(j) = Cm(j) + DCM * (TOL / (2 ^ (11 - i)))
                If Cm(j) < 0 Then
                    Cm(j) = NominalZeroConcentration
                End If
            Next

        Next

        For i = 2 To NSTEP - 1
            CHTOT = 0
            JHTOT = 0
            For j = 0 To NumIonsNotZero - 1
                CHTOT = CHTOT + (Charge(j) * Charge(j) * Cm(j))
                JHTOT = JHTOT + (Charge(j) * Flux * (-Cp(j)) / Dm(j))
            Next
            TEMP = JHTOT / CHTOT
            For j = 0 To NumIonsNotZero - 1
                DCM = (Flux * (-Cp(j)) / Dm(j)) - (Charge(j) * Cm(j) * TEMP)
                Cm(j) = Cm(j) + DCM * TOL
                If Cm(j) < 0 Then
                    Cm(j) = NominalZeroConcentration
                End If

            Next

        Next
        For i = 0 To 9
            CHTOT = 0
            JHTOT = 0
            For j = 0 To NumIonsNotZero - 1
                CHTOT = CHTOT + Charge(j) * Charge(j) * Cm(j)
                JHTOT = JHTOT + (Charge(j) * Flux * (-Cp(j)) / Dm(j))
            Next
            TEMP = JHTOT / CHTOT
            For j = 0 To NumIonsNotZero - 1
                DCM = ((Flux * (-Cp(j)) / Dm(j)) - (Charge(j) * Cm(j) * TEMP))
                Cm(j) = Cm(j) + (DCM * (TOL / (2 ^ i)))
                If Cm(j) < 0 Then
                    Cm(j) = NominalZeroConcentration
                End If
            Next

        Next

        'Calculating the diff between the temp Cp and the real Cp
        For i = 0 To NumIonsNotZero - 1
            ' A DiffCp of zero means the integrated permeate matches the trial Cp.
            DiffCp(i) = Cm(i) - Cp(i) 'the diffs should be added.
        Next

        'We have now the real Cp values and we can use that in our transport equations.
        Exit Sub


lInt2Perm_err:
        EH.colMsg.Add("modComplexIonCalc:IntegrateToPermeate: " & Err.Description)

    End Sub
    ''' <summary>
    ''' Divides cations by 1 + Tol/2 and anions by 1 − Tol/2, which brings both charge totals to
    ''' their mean in one call. Neutral species are unchanged. For example, cation charge 6 and
    ''' anion charge 4 give Tol 0.4, and 6/1.2 = 5 and 4/0.8 = 5. The passed array is modified in
    ''' place.
    ''' </summary>
    Public Sub CorrectImbalance(ByRef ctemp() As Double)
        Dim k As Short
        Dim Charge1 As Double
        Dim Tol As Double
        On Error GoTo lCorrect_Imbal_err

        Tol = GetChargeImbalance(ctemp)

        For k = 0 To NumIonsNotZero - 1
            Charge1 = Charge(k)
            If Charge1 <> 0 Then
                If Charge1 < 0 Then
                    ctemp(k) = ctemp(k) / (1 - Tol / 2)


                ElseIf Charge1 > 0 Then
                    ctemp(k) = ctemp(k) / (1 + Tol / 2)

                End If
            End If

        Next
        Exit Sub

lCorrect_Imbal_err:
        EH.colMsg.Add("modComplexIonCalc:CorrectImbalance: " & Err.Description)

    End Sub
    ''' <summary>
    ''' Catnion sums Charge·c over negative charges, so it is 0 or less, and Anion sums Charge·c
    ''' over positive charges. The result is 2·net/total charge, or 0 when there is no charge.
    ''' Negative entries of ctemp are set to 0 as a side effect. A trapped error returns 0, so no
    ''' correction is applied.
    ''' </summary>
    Public Function GetChargeImbalance(ByRef ctemp() As Double) As Double
        Dim Catnion As Double
        Dim Anion As Double
        Dim i As Short
        Dim Charge2 As Double

        On Error GoTo lGet_Charge_Imb_err
        Catnion = 0
        Anion = 0


        'Solving for correcting the anion concentrations
        For i = 0 To NumIonsNotZero - 1
            If ctemp(i) < 0 Then
                ctemp(i) = 0
            End If
            Charge2 = Charge(i)
            If Charge2 <> 0 Then
                If Charge2 < 0 Then
                    'Means it is an anion
                    Catnion = Catnion + (Charge(i) * ctemp(i))
                ElseIf Charge2 > 0 Then
                    'Means it is a cation
                    Anion = Anion + (Charge(i) * ctemp(i))
                End If
            End If

        Next
        If (Anion - Catnion) > 0 Then
            GetChargeImbalance = 2 * (Anion + Catnion) / (Anion - Catnion)

        Else
            GetChargeImbalance = 0
        End If
        Exit Function


lGet_Charge_Imb_err:
        EH.colMsg.Add("modComplexIonCalc:GetChargeImbalance: " & Err.Description)
        Exit Function

    End Function
End Module
