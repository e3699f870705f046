''' <summary>
''' Holds the settings and readings of one pump: pressure, set point, tolerance and power as cQty
''' values, three loosely typed terms, an efficiency, a name and two layout rectangles. Every cQty
''' and cRect member is created on first read. Callers can therefore write to Pressure.Value and
''' similar members directly without creating the object first. The constructor does nothing beyond
''' the base call, so all state comes from field initialisers and these lazy getters.
''' </summary>
Public Class cPump
	
	Private mvarPressure As cQty
	Public Property Pressure() As cQty
		Get 
			' After a caller assigns Nothing, the next read returns a new cQty with Value 0, not
			' Nothing.
			If mvarPressure Is Nothing Then
				mvarPressure = New cQty
			End If 
			Pressure = mvarPressure
		End Get 
		Set(ByVal Value As cQty)
			mvarPressure = Value
		End Set 
	End Property 
	
	Private mvarPos As cRect
	Public Property pos() As cRect
		Get 
			If mvarPos Is Nothing Then
				mvarPos = New cRect
			End If 
			pos = mvarPos
		End Get 
		Set(ByVal Value As cRect)
			mvarPos = Value
		End Set 
	End Property 
	
	''' <summary>
	''' Starting at -1 instead of the default 0 lets code tell an unassigned ID from a real ID of 0.
	''' cPV leaves its ID at 0.
	''' </summary>
	Private mvarID As Short = -1
	Public Property ID() As Short
		Get 
			
			ID = mvarID
			
		End Get 
		Set(ByVal Value As Short)
			
			mvarID = Value
			
		End Set 
	End Property 
	
	Private mvarP_Name As String
	Public Property P_Name() As String
		Get 
			
			P_Name = mvarP_Name
			
		End Get 
		Set(ByVal Value As String)
			
			mvarP_Name = Value
			
		End Set 
	End Property 
	
	Private mvarSet_Point As cQty
	Public Property Set_Point() As cQty
		Get 
			If mvarSet_Point Is Nothing Then
				mvarSet_Point = New cQty
			End If 
			Set_Point = mvarSet_Point
		End Get 
		Set(ByVal Value As cQty)
			mvarSet_Point = Value
		End Set 
	End Property 
	
	Private mvarSetpoint_Tolerance As cQty
	Public Property Setpoint_Tolerance() As cQty
		Get 
			If mvarSetpoint_Tolerance Is Nothing Then
				mvarSetpoint_Tolerance = New cQty
			End If 
			Setpoint_Tolerance = mvarSetpoint_Tolerance
		End Get 
		Set(ByVal Value As cQty)
			mvarSetpoint_Tolerance = Value
		End Set 
	End Property 
	
	''' <summary>
	''' Declared As Object, so it can hold a number, a string or any object. Value types are boxed
	''' and references are kept as given. No conversion takes place on read or write.
	''' </summary>
	Private mvarP_Term As Object
	Public Property P_Term() As Object
		Get 
			
			If IsReference(mvarP_Term) Then
				P_Term = mvarP_Term
			Else 
				P_Term = mvarP_Term
			End If 
			
		End Get 
		Set(ByVal Value As Object)
			
			If IsReference(Value) And Not TypeOf Value Is String Then
				mvarP_Term = Value
			Else 
				mvarP_Term = Value
			End If 
			
		End Set 
	End Property 
	
	''' <summary>
	''' Follows the same storage rule as P_Term: whatever is assigned is returned as is.
	''' </summary>
	Private mvarI_Term As Object
	Public Property I_Term() As Object
		Get 
			If IsReference(mvarI_Term) Then
				I_Term = mvarI_Term
			Else 
				I_Term = mvarI_Term
			End If 
		End Get 
		Set(ByVal Value As Object)
			If IsReference(Value) And Not TypeOf Value Is String Then
				mvarI_Term = Value
			Else 
				mvarI_Term = Value
			End If 
		End Set 
	End Property 
	
	''' <summary>
	''' Follows the same storage rule as P_Term and I_Term.
	''' </summary>
	Private mvarD_Term As Object
	Public Property D_Term() As Object
		Get 
			If IsReference(mvarD_Term) Then
				D_Term = mvarD_Term
			Else 
				D_Term = mvarD_Term
			End If 
		End Get 
		Set(ByVal Value As Object)
			If IsReference(Value) And Not TypeOf Value Is String Then
				mvarD_Term = Value
			Else 
				mvarD_Term = Value
			End If 
		End Set 
	End Property 
	
	Private mvarCoordinate As cRect
	Public Property Coordinate() As cRect
		Get 
			If mvarCoordinate Is Nothing Then
				mvarCoordinate = New cRect
			End If 
			Coordinate = mvarCoordinate
		End Get 
		Set(ByVal Value As cRect)
			mvarCoordinate = Value
		End Set 
	End Property 
	
	''' <summary>
	''' Also starts at -1, so a pump that was never placed can be told apart from one with
	''' Control_ID 0.
	''' </summary>
	Private mvarControl_ID As Integer = -1
	Public Property Control_ID() As Integer
		Get 
			
			Control_ID = mvarControl_ID
			
		End Get 
		Set(ByVal Value As Integer)
			
			mvarControl_ID = Value
			
		End Set 
	End Property 
	
	''' <summary>
	''' Stored as a plain Double with no range or scale check. A new pump starts at 0.
	''' </summary>
	Private mvarEfficiency As Double
	Public Property Efficiency() As Double
		Get 
			
			Efficiency = mvarEfficiency
			
		End Get 
		Set(ByVal Value As Double)
			
			mvarEfficiency = Value
			
		End Set 
	End Property 
	
	''' <summary>
	''' Created lazily like the other cQty members, so a power value can be written before any
	''' object exists.
	''' </summary>
	Private mvarPumpPower As cQty
	Public Property PumpPower() As cQty
		Get 
			If mvarPumpPower Is Nothing Then
				mvarPumpPower = New cQty
			End If 
			PumpPower = mvarPumpPower
		End Get 
		Set(ByVal Value As cQty)
			mvarPumpPower = Value
		End Set 
	End Property 
	
	
	Public Sub New()
		MyBase.New()
		
	End Sub 
	
End Class
