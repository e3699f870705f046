''' <summary>
''' Holds the data of one cPV: its feed, permeate and concentrate cWater streams, a colElements
''' collection, an element count, two cRect rectangles, two numeric IDs and a name. The constructor
''' creates the three streams, each with its own label, and the element collection. The rectangles
''' are created on first read. So reading Elements, pos or Coordinate always returns an object, even
''' after a caller has assigned Nothing. The streams have no such guard once they are overwritten.
''' </summary>
Public Class cPV
	
	Private mvarFeed_Stream As cWater
	Public Property feed_stream() As cWater
		Get 
			
			feed_stream = mvarFeed_Stream
			
		End Get 
		Set(ByVal Value As cWater)
			
			mvarFeed_Stream = Value
			
		End Set 
	End Property 
	
	Private mvarPermeate_Stream As cWater
	Public Property permeate_stream() As cWater
		Get 
			
			permeate_stream = mvarPermeate_Stream
			
		End Get 
		Set(ByVal Value As cWater)
			
			mvarPermeate_Stream = Value
			
		End Set 
	End Property 
	
	Private mvarConcentrate_Stream As cWater
	Public Property Concentrate_Stream() As cWater
		Get 
			
			Concentrate_Stream = mvarConcentrate_Stream
			
		End Get 
		Set(ByVal Value As cWater)
			
			mvarConcentrate_Stream = Value
			
		End Set 
	End Property 
	
	Private mvarElements As colElements
	Public Property Elements() As colElements
		Get 
			' If a caller has set Elements to Nothing, the next read replaces it with a new empty
			' collection instead of returning Nothing.
			If mvarElements Is Nothing Then
				mvarElements = New colElements
			End If 
			Elements = mvarElements
		End Get 
		Set(ByVal Value As colElements)
			mvarElements = Value
		End Set 
	End Property 
	
	''' <summary>
	''' Stored on its own and never compared with Elements.Count, so callers must keep the two
	''' consistent.
	''' </summary>
	Private mvarNum_Elements As Short
	Public Property Num_Elements() As Short
		Get 
			
			Num_Elements = mvarNum_Elements
			
		End Get 
		Set(ByVal Value As Short)
			
			mvarNum_Elements = Value
			
		End Set 
	End Property 
	
	
	Private mvarPos As cRect
	Public Property pos() As cRect
		Get 
			' pos and Coordinate are separate cRect instances; changing one leaves the other
			' untouched.
			If mvarPos Is Nothing Then
				mvarPos = New cRect
			End If 
			pos = mvarPos
		End Get 
		Set(ByVal Value As cRect)
			mvarPos = Value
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
	
	Private mvarControl_ID As Integer
	Public Property Control_ID() As Integer
		Get 
			
			Control_ID = mvarControl_ID
			
		End Get 
		Set(ByVal Value As Integer)
			
			mvarControl_ID = Value
			
		End Set 
	End Property 
	
	Private mvarID As Short
	Public Property ID() As Short
		Get 
			
			ID = mvarID
			
		End Get 
		Set(ByVal Value As Short)
			
			mvarID = Value
			
		End Set 
	End Property 
	
	Private mvarPV_Name As String
	Public Property PV_Name() As String
		Get 
			
			PV_Name = mvarPV_Name
			
		End Get 
		Set(ByVal Value As String)
			
			mvarPV_Name = Value
			
		End Set 
	End Property 
	
	
	Public Sub New()
		MyBase.New()
		' Each stream gets a label that names its owner class and role, which keeps the three
		' cWater objects apart.
		mvarFeed_Stream = New cWater("cPV:Feed_Stream")
		mvarPermeate_Stream = New cWater("cPV:Permeate_Stream")
		mvarConcentrate_Stream = New cWater("cPV:Concentrate_Stream")
		mvarElements = New colElements
	End Sub 
	
End Class
