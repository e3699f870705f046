' Calculates one stage of identical pressure vessels in parallel by running a single
' Pressure_Vessel on one vessel's share of the feed and scaling its outputs back up by the vessel
' count. The vessel feed pressure is the stage feed pressure plus a booster pressure (fixed, or
' taken from an attached Pump each call) minus the plumbing drop. The permeate backpressure
' becomes the vessel permeate pressure. An attached Pump puts the stage in a control loop: InLoop
' reports it, and LoopClosed passes the pump's convergence test on to the calculation order.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class Stage
	
	Private mvarFeed_Stream As Stream
	Private mvarPermeate_Stream As Stream
	Private mvarConcentrate_Stream As Stream
	
	Private mvarPump As Pump
	Private mvarID As String
	Private mvarBooster_Pump_Pressure As Double
	Private mvarCalcFlag As Integer = 0
	Private mvarPermeate_Backpressure As Double
	Private mvarNumber_of_Pressure_Vessels As Short
	''' <summary>
	''' One representative vessel; perform_calculations feeds it 1/Number_of_Pressure_Vessels of the
	''' stage flow.
	''' </summary>
	Private mvarPressure_Vessel As New Pressure_Vessel
	Private mvarPressure_Drop_In_Plumbing As Double
	Private calcs_performed As Boolean
    Private mvarPumpEfficiency As Double
	
	Sub New()
		MyBase.New()
		mvarFeed_Stream = New Stream("Stage.Feed")
		mvarPermeate_Stream = New Stream("Stage.Permeate")
        mvarConcentrate_Stream = New Stream("Stage.Concentrate")
	End Sub
	
	
	Public Property Pressure_Vessel() As Pressure_Vessel
		Get
			Pressure_Vessel = mvarPressure_Vessel
		End Get
		Set(ByVal Value As Pressure_Vessel)
			mvarPressure_Vessel = Value
		End Set
	End Property
	
	Public Property Number_of_Pressure_Vessels() As Short
		Get
			Number_of_Pressure_Vessels = mvarNumber_of_Pressure_Vessels
		End Get
		Set(ByVal Value As Short)
			mvarNumber_of_Pressure_Vessels = Value
		End Set
	End Property
	
	Public Property Permeate_Backpressure() As Double
		Get
			Permeate_Backpressure = mvarPermeate_Backpressure
		End Get
		Set(ByVal Value As Double)
			mvarPermeate_Backpressure = Value
		End Set
	End Property
	
    ''' <summary>
    ''' Needs a Pump; on a stage without one this read fails on a null reference.
    ''' </summary>
    Public ReadOnly Property LoopClosed() As Boolean
        Get
            LoopClosed = mvarPump.LoopClosed()
        End Get
    End Property
    Public ReadOnly Property InLoop() As Boolean
        Get
            InLoop = (mvarPump Is Nothing = False)
        End Get
    End Property

    Public Property ID() As String
        Get
            ID = mvarID
        End Get
        Set(ByVal Value As String)
            mvarID = Value
            ' Passes the digits after the first 'S' to the vessel as its stage number, which picks
            ' the permeate outlet end. 'S2' gives Right("S2", 1) = "2", so stage 2; with no 'S',
            ' InStr returns 0 and Val reads the whole ID.
            mvarPressure_Vessel.StageNumber = CInt(Val(VB.Right(Value, Len(Value) - InStr(Value, "S"))))
        End Set
    End Property
	
    Public Property Pump() As Pump
        Get
            Pump = mvarPump
        End Get
        Set(ByVal Value As Pump)
            mvarPump = Value
        End Set
    End Property
	
	Public Property Concentrate_Stream() As Stream
		Get
			Concentrate_Stream = mvarConcentrate_Stream
		End Get
		Set(ByVal Value As Stream)
			mvarConcentrate_Stream = Value
		End Set
	End Property
	
	Public Property Permeate_Stream() As Stream
		Get
			Permeate_Stream = mvarPermeate_Stream
		End Get
		Set(ByVal Value As Stream)
			mvarPermeate_Stream = Value
		End Set
	End Property
	
	Public Property Feed_Stream() As Stream
		Get
			Feed_Stream = mvarFeed_Stream
		End Get
		Set(ByVal Value As Stream)
			mvarFeed_Stream = Value
		End Set
	End Property
	
	Public Property Booster_Pump_Pressure() As Double
        Get
            Booster_Pump_Pressure = mvarBooster_Pump_Pressure
        End Get
        Set(ByVal Value As Double)
            mvarBooster_Pump_Pressure = Value
        End Set
    End Property
	
	Public Property Pressure_Drop_In_Plumbing() As Double
		Get
			Pressure_Drop_In_Plumbing = mvarPressure_Drop_In_Plumbing
		End Get
		Set(ByVal Value As Double)
			mvarPressure_Drop_In_Plumbing = Value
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
	
	
    Public ReadOnly Property PumpPower() As Double
        Get
            ' A zero efficiency is replaced by 0.8 and stored, so this getter also writes the
            ' field.
            If mvarPumpEfficiency = 0 Then mvarPumpEfficiency = 0.8
            PumpPower = mvarBooster_Pump_Pressure * mvarFeed_Stream.flow / (1714 * mvarPumpEfficiency * 1.341)
        End Get
    End Property

    Public Property PumpEfficiency() As Double
        Get
            PumpEfficiency = mvarPumpEfficiency
        End Get
        Set(ByVal Value As Double)
            mvarPumpEfficiency = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 on success, 2 for zero feed flow, -1 after an exception, or the vessel's status. Statuses 3 and 4 reroute
    ''' the stage streams; other codes leave them unchanged.
    ''' </summary>
    Public Function perform_calculations(ByRef ComplexCalc As Boolean) As Short

		'performs the mass balance calculations
		Dim err_status As Short
        Dim DPSign As Short
		
        On Error GoTo err_perform_calculations
		
        sCurrentStage = mvarID
		lStageCnt = lStageCnt + 1
        ' Zero feed flow zeroes both outputs and returns 2 without running the vessel.
        If mvarFeed_Stream.flow = 0 Then
            mvarPermeate_Stream.flow = 0
            mvarConcentrate_Stream.flow = 0
            calcs_performed = True
            perform_calculations = 2
            Exit Function
        End If

        ' The vessel feed takes the stage feed's contents, and then only its flow is divided: a
        ' feed of 100 over 4 vessels gives 25 per vessel.
        mvarPressure_Vessel.Feed_Stream.copy_from(Feed_Stream, "Stage.perform_calcs_A")

        mvarPressure_Vessel.Feed_Stream.flow = mvarFeed_Stream.flow / mvarNumber_of_Pressure_Vessels

        If mvarPump Is Nothing = False Then
            ' Each read is one step of the pump's search and uses the control stream flow left by
            ' the last pass.
            mvarBooster_Pump_Pressure = mvarPump.BoostPressure(ComplexCalc)
        End If
        ' For example, feed at 200, boost 100 and plumbing drop 10 put the vessel feed at 290.
        mvarPressure_Vessel.Feed_Stream.Pressure = mvarFeed_Stream.Pressure + mvarBooster_Pump_Pressure - mvarPressure_Drop_In_Plumbing
        ' Pressure_Vessel starts its permeate pressure chain from this value and restores it
        ' afterwards.
        mvarPressure_Vessel.Permeate_Stream.Pressure = mvarPermeate_Backpressure

        err_status = mvarPressure_Vessel.perform_calculations(ComplexCalc)
        If err_status <> 0 Then
            'set streams to flow direct from feed to concentrate
            If err_status = 3 Then 'aborted for too high crossflow velocity
                mvarPermeate_Stream.flow = 0
                ' Unlike the vessel, the stage copies the whole feed stream into the receiving
                ' outlet rather than only its flow.
                mvarConcentrate_Stream.copy_from(mvarFeed_Stream, "Stage.perform_calcs_B")
            ElseIf err_status = 4 Then 'aborted for no crossflow velocity
                mvarPermeate_Stream.copy_from(mvarFeed_Stream, "Stage.perform_calcs_C")
                mvarConcentrate_Stream.flow = 0
            End If
            perform_calculations = err_status
            calcs_performed = True
            Exit Function
        End If

        mvarPermeate_Stream.copy_from(mvarPressure_Vessel.Permeate_Stream, "Stage.perform_calcs_D")
        ' Vessel results are per vessel, so flows are multiplied back up: 10 of permeate per
        ' vessel over 4 vessels gives 40 for the stage.
        mvarPermeate_Stream.flow = mvarPressure_Vessel.Permeate_Stream.flow * mvarNumber_of_Pressure_Vessels

        mvarConcentrate_Stream.copy_from(mvarPressure_Vessel.Concentrate_Stream, "Stage.perform_calcs_E")
        mvarConcentrate_Stream.flow = mvarPressure_Vessel.Concentrate_Stream.flow * mvarNumber_of_Pressure_Vessels

        perform_calculations = 0

        calcs_performed = True

        Exit Function

err_perform_calculations:
        ' Logged to EH.colMsg; the stage streams keep whatever was written before the exception.
        EH.colMsg.Add("*Exception in Stage:perform_calculations: " & Err.Description)
        perform_calculations = -1

    End Function

End Class
