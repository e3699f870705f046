' Holds the input and result data for one membrane element: three water streams, a membrane,
' geometric and limit quantities, rectangles, and fitted coefficients. It does no calculation
' itself, and other code reads and writes the values through properties. The constructor gives
' each new element its own membrane and three separate labelled cWater streams. Each cQty, cRect
' and cMembrane getter creates an empty object on first read if none is stored, so those reads
' never yield Nothing. The stream getters have no such fallback.
Option Strict Off
Option Explicit On
Public Class cElement
	''' <summary>
	''' The three stream fields are filled only by the constructor or by callers through the
	''' setters. Unlike the quantity fields, they are never recreated on read.
	''' </summary>
	Private mvarFeed_Stream As cWater
	Private mvarPermeate_Stream As cWater
	Private mvarConcentrate_Stream As cWater
	''' <summary>
	''' The cQty and cRect fields start as Nothing and are created lazily by their getters. The
	''' setters store the caller's object by reference, so the element and the caller share it, and
	''' changes made by either side are seen by both.
	''' </summary>
	Private mvarEffective_Surface_Area As cQty
	Private mvarHydraulic_Diameter As cQty
	''' <summary>
	''' Double coefficients and factors start at 0 until a caller sets them. Nothing here checks
	''' sign or range.
	''' </summary>
	Private mvarDiff_Pressure_Coefficient As Double
	Private mvarDiff_Pressure_Exponent As Double
	Private mvarPressure_Limit As cQty
	Private mvarPos As cRect
	Private mvarLeaf_Length As cQty
	Private mvarCoordinate As cRect
	Private mvarControl_ID As Integer
	''' <summary>
	''' ID is a Short, so it holds only -32768 to 32767. Assigning a larger number, for example
	''' 40000, raises an overflow error on conversion.
	''' </summary>
	Private mvarID As Short
	Private mvarMembrane As cMembrane
	''' <summary>
	''' String fields start as Nothing, not as an empty string, until they are set.
	''' </summary>
	Private mvarEle_Type As String
	Private mvarbrineThickness As cQty
	Private mvarpathLength As cQty
	Private mvarPressDropCoefficient As Double
	Private mvarPressDropExponent As Double
	Private mvarPolarizationCoefficient As Double
	Private mvarPolarizationExponent As Double
	Private mvarByPassFlowFactor As Double
	Private mvarProdName As String
	Private mvarBaseProduct As String
	
	''' <summary>
	''' In VB.NET the trailing "As Double" applies to every name in this list, so all seven fields
	''' are Double and start at 0.
	''' </summary>
	Private mvarPWTID, mvarPWTLength, mvarInterConnID, mvarInterConnLength, mvarAdapterID, mvarAdapterLength, mvarPermOutletID As Double
	Private mvarAvgLengthFactor As Double
	
	
	
	Public Property ByPassFlowFactor() As Double
		Get
			ByPassFlowFactor = mvarByPassFlowFactor
		End Get
		Set(ByVal Value As Double)
			mvarByPassFlowFactor = Value
		End Set
	End Property
	
	
	Public Property ProdName() As String
		Get
			ProdName = mvarProdName
		End Get
		Set(ByVal Value As String)
			mvarProdName = Value
		End Set
	End Property
	
	Public Property sBaseProduct() As String
		Get
			sBaseProduct = mvarBaseProduct
		End Get
		Set(ByVal Value As String)
			mvarBaseProduct = Value
		End Set
	End Property
	
	Public Property PolarizationExponent() As Double
		Get
			PolarizationExponent = mvarPolarizationExponent
		End Get
		Set(ByVal Value As Double)
			mvarPolarizationExponent = Value
		End Set
	End Property
	
	
	
	Public Property PolarizationCoefficient() As Double
		Get
			PolarizationCoefficient = mvarPolarizationCoefficient
		End Get
		Set(ByVal Value As Double)
			mvarPolarizationCoefficient = Value
		End Set
	End Property
	
	
	Public Property PressDropExponent() As Double
		Get
			PressDropExponent = mvarPressDropExponent
		End Get
		Set(ByVal Value As Double)
			mvarPressDropExponent = Value
		End Set
	End Property
	
	
	Public Property PressDropCoefficient() As Double
		Get
			PressDropCoefficient = mvarPressDropCoefficient
		End Get
		Set(ByVal Value As Double)
			mvarPressDropCoefficient = Value
		End Set
	End Property
	
	
	
	Public Property pathLength() As cQty
		Get
			' This getter follows the lazy pattern: a caller can read pathLength and set values on
			' it without creating a cQty first. If Nothing is assigned through the setter, the
			' next read replaces it with a new blank cQty, and earlier values are not restored.
			If mvarpathLength Is Nothing Then mvarpathLength = New cQty
			pathLength = mvarpathLength
		End Get
		Set(ByVal Value As cQty)
			mvarpathLength = Value
		End Set
	End Property
	
	
	Public Property brineThickness() As cQty
		Get
			If mvarbrineThickness Is Nothing Then mvarbrineThickness = New cQty
			brineThickness = mvarbrineThickness
		End Get
		Set(ByVal Value As cQty)
			mvarbrineThickness = Value
		End Set
	End Property
	
	
	
	Public Property Ele_Type() As String
		Get
			Ele_Type = mvarEle_Type
		End Get
		Set(ByVal Value As String)
			mvarEle_Type = Value
		End Set
	End Property
	
	''' <summary>
	''' The getter hands back the stored instance, not a copy. Changes made to the returned membrane
	''' therefore change this element's membrane.
	''' </summary>
	Public Property Membrane() As cMembrane
		Get
			If mvarMembrane Is Nothing Then
				mvarMembrane = New cMembrane
			End If
			Membrane = mvarMembrane
		End Get
		Set(ByVal Value As cMembrane)
			mvarMembrane = Value
		End Set
	End Property
	
	Public Property ID() As Short
		Get
			ID = mvarID
		End Get
		Set(ByVal Value As Short)
			mvarID = Value
		End Set
	End Property
	
	Public Property Control_ID() As Integer
		Get
			Control_ID = mvarControl_ID
		End Get
		Set(ByVal Value As Integer)
			mvarControl_ID = Value
		End Set
	End Property
	
	Public Property Coordinate() As cRect
		Get
			' Coordinate and pos are kept in separate fields, so each getter creates its own
			' cRect. Changing one does not change the other.
			If mvarCoordinate Is Nothing Then
				mvarCoordinate = New cRect
			End If
			Coordinate = mvarCoordinate
		End Get
		Set(ByVal Value As cRect)
			mvarCoordinate = Value
		End Set
	End Property
	
	Public Property Leaf_Length() As cQty
		Get
			If mvarLeaf_Length Is Nothing Then
				mvarLeaf_Length = New cQty
			End If
			Leaf_Length = mvarLeaf_Length
		End Get
		Set(ByVal Value As cQty)
			mvarLeaf_Length = Value
		End Set
	End Property
	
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
	
	Public Property pressure_limit() As cQty
		Get
			If mvarPressure_Limit Is Nothing Then
				mvarPressure_Limit = New cQty
			End If
			pressure_limit = mvarPressure_Limit
		End Get
		Set(ByVal Value As cQty)
			mvarPressure_Limit = Value
		End Set
	End Property
	
	Public Property Diff_Pressure_Exponent() As Double
		Get
			Diff_Pressure_Exponent = mvarDiff_Pressure_Exponent
		End Get
		Set(ByVal Value As Double)
			mvarDiff_Pressure_Exponent = Value
		End Set
	End Property
	
	Public Property Diff_Pressure_Coefficient() As Double
		Get
			Diff_Pressure_Coefficient = mvarDiff_Pressure_Coefficient
		End Get
		Set(ByVal Value As Double)
			mvarDiff_Pressure_Coefficient = Value
		End Set
	End Property
	
	Public Property Hydraulic_Diameter() As cQty
		Get
			If mvarHydraulic_Diameter Is Nothing Then
				mvarHydraulic_Diameter = New cQty
			End If
			Hydraulic_Diameter = mvarHydraulic_Diameter
		End Get
		Set(ByVal Value As cQty)
			mvarHydraulic_Diameter = Value
		End Set
	End Property
	
	Public Property Effective_Surface_Area() As cQty
		Get
			If mvarEffective_Surface_Area Is Nothing Then
				mvarEffective_Surface_Area = New cQty
			End If
			Effective_Surface_Area = mvarEffective_Surface_Area
		End Get
		Set(ByVal Value As cQty)
			mvarEffective_Surface_Area = Value
		End Set
	End Property
	
	Public Property Concentrate_Stream() As cWater
		Get
			' No lazy creation happens here. If a caller has assigned Nothing, this getter returns
			' Nothing, so code reading the streams relies on the constructor having run or on a
			' prior non-null assignment.
			Concentrate_Stream = mvarConcentrate_Stream
		End Get
		Set(ByVal Value As cWater)
			mvarConcentrate_Stream = Value
		End Set
	End Property
	
	Public Property permeate_stream() As cWater
		Get
			permeate_stream = mvarPermeate_Stream
		End Get
		Set(ByVal Value As cWater)
			mvarPermeate_Stream = Value
		End Set
	End Property
	
	Public Property feed_stream() As cWater
		Get
			feed_stream = mvarFeed_Stream
		End Get
		Set(ByVal Value As cWater)
			mvarFeed_Stream = Value
		End Set
	End Property
	
	
	Public Property PWTID() As Double
		Get
			PWTID = mvarPWTID
		End Get
		Set(ByVal Value As Double)
			mvarPWTID = Value
		End Set
	End Property
	
	
	Public Property PWTLength() As Double
		Get
			PWTLength = mvarPWTLength
		End Get
		Set(ByVal Value As Double)
			mvarPWTLength = Value
		End Set
	End Property
	
	Public Property InterConnID() As Double
		Get
			InterConnID = mvarInterConnID
		End Get
		Set(ByVal Value As Double)
			mvarInterConnID = Value
		End Set
	End Property
	
	Public Property InterConnLength() As Double
		Get
			InterConnLength = mvarInterConnLength
		End Get
		Set(ByVal Value As Double)
			mvarInterConnLength = Value
		End Set
	End Property
	
	Public Property AdapterID() As Double
		Get
			AdapterID = mvarAdapterID
		End Get
		Set(ByVal Value As Double)
			mvarAdapterID = Value
		End Set
	End Property
	
	Public Property AdapterLength() As Double
		Get
			AdapterLength = mvarAdapterLength
		End Get
		Set(ByVal Value As Double)
			mvarAdapterLength = Value
		End Set
	End Property
	
	
	Public Property PermOutletID() As Double
		Get
			PermOutletID = mvarPermOutletID
		End Get
		Set(ByVal Value As Double)
			mvarPermOutletID = Value
		End Set
	End Property
	
	Public Property AvgLengthFactor() As Double
		Get
			AvgLengthFactor = mvarAvgLengthFactor
		End Get
		Set(ByVal Value As Double)
			mvarAvgLengthFactor = Value
		End Set
	End Property
	
	''' <summary>
	''' The constructor assigns through the property setters. After it runs, Membrane and all three
	''' streams are distinct new objects for this element, while the quantity and rectangle fields
	''' stay Nothing until first read.
	''' </summary>
	Public Sub New()
		Membrane = New cMembrane
		' Each stream is built with a different text argument, which keeps the feed, permeate and
		' concentrate cWater instances distinguishable from one another.
		feed_stream = New cWater("cElement:Feed_Stream")
		permeate_stream = New cWater("cElement:Permeate_Stream")
		Concentrate_Stream = New cWater("cElement:Concentrate_Stream")

	End Sub
End Class
