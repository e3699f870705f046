''' <summary>
''' Pairs a Double value with a unit string, a unit index, an ID and a second Double named CV. Every
''' value is stored exactly as given. A new instance has Value, CV, ID and Unit_Index at zero and
''' Unit as Nothing.
''' </summary>
Public Class cQty
	
	Private mvarUnit As String
	Public Property Unit() As String
		Get 
			
			Unit = mvarUnit
			
		End Get 
		Set(ByVal Value As String)
			
			mvarUnit = Value
			
		End Set 
	End Property 
	
	Private mvarValue As Double
	Public Property Value() As Double
		Get 
			
			Value = mvarValue
			
		End Get 
		Set(ByVal Value As Double)
			
			mvarValue = Value
			
		End Set 
	End Property 
	
	Private mvarID As Integer
	Public Property ID() As Integer
		Get 
			
			ID = mvarID
			
		End Get 
		Set(ByVal Value As Integer)
			
			mvarID = Value
			
		End Set 
	End Property 
	
	''' <summary>
	''' Not kept in step with Unit, so a caller that changes one must also update the other.
	''' </summary>
	Private mvarUnit_Index As Short
	Public Property Unit_Index() As Short
		Get 
			
			Unit_Index = mvarUnit_Index
			
		End Get 
		Set(ByVal Value As Short)
			
			mvarUnit_Index = Value
			
		End Set 
	End Property 
	
	Private mvarCV As Double
	Public Property CV() As Double
		Get 
			CV = mvarCV
		End Get 
		Set(ByVal Value As Double)
			mvarCV = Value
		End Set 
	End Property 
	
	
	Public Sub New()
		MyBase.New()
		
	End Sub 
	
	
End Class
