''' <summary>
''' Holds a rectangle's left, top, width and height as Single values with no checks on sign or size.
''' Every member starts at 0.
''' </summary>
Public Class cRect
	
	''' <summary>
	''' Fields are declared beside unrelated properties. Left_Renamed uses mvarPLeft and Height uses
	''' mvarPHeight, so pair them by name and not by position.
	''' </summary>
	Private mvarPLeft As Single
	Public Property Height() As Single
		Get 
			
			Height = mvarPHeight
			
		End Get 
		Set(ByVal Value As Single)
			
			mvarPHeight = Value
			
		End Set 
	End Property 
	
	Private mvarPWidth As Single
	Public Property Width() As Single
		Get 
			
			Width = mvarPWidth
			
		End Get 
		Set(ByVal Value As Single)
			
			mvarPWidth = Value
			
		End Set 
	End Property 
	
	Private mvarPTop As Single
	Public Property Top() As Single
		Get 
			
			Top = mvarPTop
			
		End Get 
		Set(ByVal Value As Single)
			
			mvarPTop = Value
			
		End Set 
	End Property 
	
	Private mvarPHeight As Single
	Public Property Left_Renamed() As Single
		Get 
			
			Left_Renamed = mvarPLeft
			
		End Get 
		Set(ByVal Value As Single)
			
			mvarPLeft = Value
			
		End Set 
	End Property 
	
	Public Sub New()
		MyBase.New()
		
		
	End Sub 
	
End Class
