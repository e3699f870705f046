' Searches for the booster pressure that brings a control stream's flow to Setpoint over repeated
' calculation passes. Each read of BoostPressure takes the flow produced by the previous guess,
' adds it to a short history, narrows a bracket of pressures giving too little and too much flow,
' and returns the next guess. LoopClosed, read after the downstream units have run, tests the flow
' against Tolerance percent; on success it resets the search so the next run starts from the
' converged pressure. Both getters change state, so every read counts as a step.
Imports VB = Microsoft.VisualBasic
Public Class Pump
    Private mvarControlStream As Stream
	Private mvarSetpoint As Double
	Private mvarTolerance As Double
	Private mvarP As Double
	Private mvarI As Double
	Private mvarD As Double
	Private mvarPreviousFlow As Double
	Private mvarPreviousError As Double
	Private mvarPreviousDeltaFlow As Double
	Private mvarControllerOutput As Double
	Private mvarIFactor As Double
	
	''' <summary>
	''' GuessPress(0) and GuessFlow(0) hold the latest returned pressure and the flow measured for
	''' it; indices 1 to 5 hold earlier pairs, newest first.
	''' </summary>
	Private mvarLagErr(5) As Double
	Private GuessPress(5) As Double
	Private GuessFlow(5) As Double
	''' <summary>
	''' Bracket: MinPress/MinFlow is the highest pressure whose flow fell short of Setpoint, and
	''' MaxPress/MaxFlow the lowest whose flow exceeded it; a MaxPress of -1 means no upper point
	''' yet.
	''' </summary>
	Private MinFlow As Double
	Private MaxPress As Double
	Private MinPress As Double
	Private MaxFlow As Double
	''' <summary>
	''' Counts BoostPressure reads since the last closed loop; a value of 1 means a fresh search.
	''' </summary>
	Private Iteration As Integer = 0
	''' <summary>
	''' Pressure of the last converged search, 0 until one converges; it becomes the starting guess
	''' of the next search.
	''' </summary>
	Private InitialPress As Double = 0
	''' <summary>
	''' Lets the bracket be widened only once per search.
	''' </summary>
	Private ReSpread As Boolean
	
	Private Const MaximumAppliedPressure As Double = 2000 ' psi
	
	Default Public ReadOnly Property BoostPressure(ByVal ComplexCalc As Boolean) As Double
		Get
            Dim NewPress As Double
			Dim I As Short
			Dim OldFlow, OldPress As Double
			Dim Pb, Pi, Pxi, NewP, TempP As Double
			
            On Error GoTo err_BoostPressure

			Iteration = (Iteration + 1)
			
			' A fresh search seeds the history with a zero-pressure, zero-flow point. After the
			' next shift that point sits at index 2 and can enter the interpolations.
			If Iteration = 1 Then
                ReSpread = False
                MinPress = 0
                MinFlow = 0
                MaxPress = -1
                MaxFlow = -1
                GuessFlow(1) = MinFlow
                GuessPress(1) = MinPress
                If InitialPress > 0 Then
                    NewPress = InitialPress
                Else
                    NewPress = 400
                End If

				
			Else
				
				' The flow produced by the previous guess is paired with GuessPress(0) before the
				' shift, so index 1 becomes the newest pair; GuessFlow(0) keeps this flow as well.
				GuessFlow(0) = mvarControlStream.flow
				
				For I = 5 To 1 Step - 1
					GuessPress((I)) = GuessPress((I - 1))
					GuessFlow((I)) = GuessFlow((I - 1))
				Next I
				
				OldFlow = GuessFlow(1)
				OldPress = GuessPress(1)
				
				' A short flow raises the lower end of the bracket, and an overshoot lowers the
				' upper end, or sets it if there is none yet.
				If OldFlow < mvarSetpoint And OldPress > MinPress Then
					MinPress = OldPress
					MinFlow = OldFlow
				End If
				
                If OldFlow > mvarSetpoint And (OldPress < MaxPress Or MaxPress < 0) Then
					MaxPress = OldPress
					MaxFlow = OldFlow
                End If
                NewPress = 0

                ' With no overshoot yet, the pressure grows by half each pass up to the cap: 400,
                ' 600, 900, 1350, then 2000 instead of 2025. At the cap, MaxPress becomes 2000
                ' while MaxFlow stays -1, so the linear interpolation stays off until a lower
                ' pressure overshoots.
                If MaxPress < 0 Then
                    NewPress = (OldPress * (1.5))
                    If NewPress > MaximumAppliedPressure Then
                        NewPress = MaximumAppliedPressure
                        MaxPress = MaximumAppliedPressure
                    End If
                Else

                    Pb = 0
                    Pxi = 0

                    ' Quadratic Lagrange fit of pressure against flow through the three newest
                    ' points, evaluated at Setpoint. It needs three distinct flows; otherwise Pxi
                    ' stays 0, which never lies inside the bracket.
                    If Iteration > 2 And GuessFlow(1) <> GuessFlow(2) And GuessFlow(2) <> GuessFlow(3) And GuessFlow(1) <> GuessFlow(3) Then 'lagrange's

                        Pxi = GuessPress(1) * (mvarSetpoint - GuessFlow(2)) * (mvarSetpoint - GuessFlow(3)) / ((GuessFlow(1) - GuessFlow(2)) * (GuessFlow(1) - GuessFlow(3))) + GuessPress(2) * (mvarSetpoint - GuessFlow(1)) * (mvarSetpoint - GuessFlow(3)) / ((GuessFlow(2) - GuessFlow(1)) * (GuessFlow(2) - GuessFlow(3))) + GuessPress(3) * (mvarSetpoint - GuessFlow(1)) * (mvarSetpoint - GuessFlow(2)) / ((GuessFlow(3) - GuessFlow(1)) * (GuessFlow(3) - GuessFlow(2)))

                    End If

                    If MaxFlow > MinFlow Then
                        ' Linear interpolation between the bracket ends: (300, 80) and (500, 120)
                        ' with Setpoint 100 give Pb = 150 + 250 = 400.
                        Pb = MinPress * (mvarSetpoint - MaxFlow) / (MinFlow - MaxFlow) + MaxPress * (mvarSetpoint - MinFlow) / (MaxFlow - MinFlow)   'interpolation
                    End If

                    ' Order of preference: the midpoint by default, replaced by Pb when Pb lies
                    ' inside the bracket, then by Pxi when Pxi does.
                    NewPress = (MinPress + MaxPress) / 2

                    If MinPress < Pb And Pb < MaxPress Then
                        ' On a search that did not start from a converged pressure, Pb is taken
                        ' only when the newest flow is below MaxFlow.
                        If InitialPress = 0 Then
                            If GuessFlow(0) < MaxFlow Then
                                NewPress = Pb
                            End If
                        Else
                            NewPress = Pb
                        End If

                    End If

                    If MinPress < Pxi And Pxi < MaxPress Then
                        NewPress = Pxi
                    End If

                End If
            End If

            GuessPress(0) = NewPress

            BoostPressure = NewPress

            Exit Property

err_BoostPressure:
            ' On an exception the property returns 0, because BoostPressure was never assigned.
            EH.colMsg.Add("*Exception in Pump:BoostPressure: " & Err.Description)
            Exit Property
		End Get
	End Property
	
    Public ReadOnly Property LoopClosed() As Boolean
		Get
            Dim nErr, Mn, Mx As Double

            On Error GoTo err_LoopClosed

            ' Relative error against a Tolerance given in percent: Setpoint 100, flow 99 and
            ' Tolerance 1 give 1/199 ≈ 0.005 < 0.01, so the loop is closed.
            LoopClosed = Math.Abs(mvarSetpoint - mvarControlStream.flow) / (mvarSetpoint + mvarControlStream.flow) < mvarTolerance / 100

            If LoopClosed = False And Iteration > 2 Then
                ' If the flow is still off, a pressure bracket narrower than Tolerance also counts
                ' as closed. The first time this happens in a search, the bracket is widened by
                ' 10% each way (capped at 2000) and the loop is reported open.
                LoopClosed = Math.Abs(MaxPress - MinPress) / (MaxPress + MinPress) < mvarTolerance / 100
                If LoopClosed = True Then
                    If ReSpread = False Then
                        MinPress = MinPress * 0.9
                        MaxPress = MaxPress * 1.1
                        If MaxPress > MaximumAppliedPressure Then MaxPress = MaximumAppliedPressure

                        LoopClosed = False
                        ReSpread = True

                    End If

                End If

            End If

            ' Closing resets Iteration so the next BoostPressure read starts a new search, seeded
            ' with the last guess.
            If LoopClosed Then
                Iteration = 0
                InitialPress = GuessPress(0)
            End If

            Exit Property

err_LoopClosed:
            EH.colMsg.Add("Pump:LoopClosed: " & Err.Description)
            Exit Property
		End Get
	End Property
	
    Public Property D() As Double
        Get
            D = mvarD
        End Get
        Set(ByVal Value As Double)
            mvarD = Value
        End Set
    End Property
    Public Property i() As Double
        Get
            i = mvarI
        End Get
        Set(ByVal Value As Double)
            mvarI = Value
            mvarIFactor = 1
        End Set
    End Property
    Public Property P() As Double
        Get
            P = mvarP
        End Get
        Set(ByVal Value As Double)
            mvarP = Value
        End Set
    End Property
    Public Property Tolerance() As Double
        Get
            Tolerance = mvarTolerance
        End Get
        Set(ByVal Value As Double)
            mvarTolerance = Value
        End Set
    End Property
    Public Property Setpoint() As Double
        Get
            Setpoint = mvarSetpoint
        End Get
        Set(ByVal Value As Double)
            mvarSetpoint = Value
        End Set
    End Property
    Public Property ControlStream() As Stream
        Get
            ControlStream = mvarControlStream
        End Get
        Set(ByVal Value As Stream)
            mvarControlStream = Value
        End Set
    End Property
End Class
