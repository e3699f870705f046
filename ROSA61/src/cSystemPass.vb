''' <summary>
''' Groups stream IDs into numbered map IDs and holds the data objects for passes, streams and
''' tanks. StreamMap keeps one table of (map ID, from stream, to stream) entries. AddFlow records
''' each connection under the map ID of any entry it chains onto, SplitFlow moves a connection's To
''' stream into a fresh map ID, and MapID and StreamList read the grouping back in either direction.
''' Because every StreamMap method shares that table and its two counters, the IDs depend on the
''' order of AddFlow and SplitFlow calls. cSystemPass, SystemStreams and cTank mostly store values,
''' and several getters create their object on first read.
''' </summary>
Friend Class StreamMap
    'Private members to hold the array of stream IDs
    Private mMaxID As Short         'Id of last map relation
    ''' <summary>
    ''' Holds the index of the last filled column, not a free one: -1 means empty, and every append
    ''' increments it before writing.
    ''' </summary>
    Private mMaxEntry As Short      'First available array element
    ''' <summary>
    ''' Rows kID, kFrom and kTo by 100 columns, one column per entry, so the table holds at most 100
    ''' entries.
    ''' </summary>
    Private mStreamList(2, 99) As Short
    'Constants to define each array slice
    Private Const kID As Short = 0
    Private Const kFrom As Short = 1
    Private Const kTo As Short = 2

    Public Sub New()
        mMaxID = 0
        ' With -1, every loop of the form 0 To mMaxEntry runs zero times on a new map.
        mMaxEntry = -1
    End Sub

    'Private helper routine used by AddFlow and SplitFlow
    'Verifies list is unique.  If it is, adds it.
    Private Sub AddToList(ByRef ID As Short, ByRef List() As Short, ByRef ListLen As Short, ByVal sFrom As String)
        On Error GoTo LOCALERROR
        Dim j As Short
        Dim bOK As Boolean

        ' ListLen is the index of the last filled slot, -1 for an empty list. The scan covers 0 To
        ' ListLen, and a new ID goes at ListLen + 1. The caller's counter changes through ByRef,
        ' and a duplicate leaves both list and length untouched, so IDs keep first-seen order.
        bOK = True
        For j = 0 To ListLen
            If List(j) = ID Then bOK = False : Exit For
        Next j
        If bOK Then
            ListLen += 1
            List(ListLen) = ID
        End If

        Exit Sub

LOCALERROR:
        EH.LogError(Err, "cStreamMap:AddToList")
    End Sub

    Public Function StreamList(ByVal MapID As Short, ByVal sFrom As String) As Short()
        On Error GoTo LOCALERROR
        Dim i As Short, j As Short
        Dim sList As String
        Dim aList(10) As Short

        ' j is the shared last-filled index that AddToList advances; -1 means nothing has been
        ' collected yet.
        j = -1
        ' Example: entries (1,5,7) and (1,7,9) with MapID 1 collect 5, 7, then skip the repeated
        ' 7, then add 9, giving {5,7,9}.
        For i = 0 To mMaxEntry
            If mStreamList(kID, i) = MapID Then
                'Add respective From ID number
                AddToList(mStreamList(kFrom, i), aList, j, "cStreamMap:StreamList")
                'Add respective To ID number
                AddToList(mStreamList(kTo, i), aList, j, "cStreamMap:StreamList")
            End If
        Next
        ' Trims the 11-slot buffer to the j+1 IDs found; when no entry matches, j is still -1 and
        ' the result is a zero-length array.
        ReDim Preserve aList(j)
        sList = "StreamList returns "
        For i = aList.GetLowerBound(0) To aList.GetUpperBound(0)
            sList = sList & CStr(aList(i)) & " "
        Next
        Return aList

LOCALERROR:
        ' The handler falls through to End Function, so after an error the caller gets Nothing
        ' instead of an array.
        EH.LogError(Err, "cStreamMap:StreamList")
    End Function

    Public Function MapID(ByVal StreamID As Short, ByVal sFrom As String) As Short
        On Error GoTo LOCALERROR
        Dim i As Short
        Dim ID As Short

        ID = 0        'Not found
        ' Scans entries in table order and returns the map ID of the first entry that has the
        ' stream at either end.
        For i = 0 To mMaxEntry
            If mStreamList(kFrom, i) = StreamID Or mStreamList(kTo, i) = StreamID Then
                Return mStreamList(kID, i)
            End If
        Next
        Return ID

LOCALERROR:
        EH.LogError(Err, "cStreamMap:MapID")
        Return ID
    End Function

    Public Function AddFlow(ByRef FromID As Short, ByRef ToID As Short, ByVal sFrom As String) As Short
        On Error GoTo LOCALERROR
        Dim ID As Short, j As Short, sList As String
        Dim bAlreadyExists As Boolean, bAddID As Boolean

        ' Both flags start True. bAddID decides whether a fresh map ID is drawn, and
        ' bAlreadyExists, despite its name, decides whether a new entry is appended.
        bAddID = True                       'Presume we will assign a new stream ID
        bAlreadyExists = True               'Presume we will add the stream ID to the array

        ' Stops at the first entry that meets any of the three tests, so an earlier chaining match
        ' wins over a later exact match of the same pair.
        For j = 0 To mMaxEntry
            ' Same from-to pair already recorded: the existing ID is returned and nothing is
            ' appended, so repeating a call changes nothing.
            If mStreamList(kFrom, j) = FromID And mStreamList(kTo, j) = ToID Then
                ID = mStreamList(kID, j)        'Use existing stream ID
                bAlreadyExists = False          'Don't add stream here
                bAddID = False                  'Don't assign new Stream ID counter
                Exit For                        'quit-we already have the answer
            End If
            ' An existing entry starts where this flow ends, so the new flow feeds that group and
            ' takes its ID; it is still appended.
            If mStreamList(kFrom, j) = ToID Then
                ID = mStreamList(kID, j)        'Use existing stream ID
                bAddID = False                  'Don't assign new Stream ID
                Exit For                        'quit-we already have the answer
            End If
            ' An existing entry ends where this flow starts, so the new flow continues that group
            ' under its ID.
            If mStreamList(kTo, j) = FromID Then
                ID = mStreamList(kID, j)        'Use existing stream ID
                bAddID = False                  'Don't assign new Stream ID
                Exit For                        'quit-we already have the answer
            End If
        Next j

        ' Example on an empty map: AddFlow(1,2) draws ID 1 and appends (1,1,2). AddFlow(2,3) then
        ' matches To=2 and appends (1,2,3). AddFlow(5,6) draws ID 2.
        If bAddID Then
            mMaxID += 1
            ID = mMaxID
        End If

        ' Appends at the next column; the same ID may appear in many entries, one per connection
        ' in the group.
        If bAlreadyExists Then
            mMaxEntry += 1
            mStreamList(kID, mMaxEntry) = ID
            mStreamList(kFrom, mMaxEntry) = FromID
            mStreamList(kTo, mMaxEntry) = ToID
        End If

        Return ID

LOCALERROR:
        EH.LogError(Err, "cStreamMap:AddFlow")
        Return ID
    End Function

    Public Function SplitFlow(ByRef FromID As Short, ByRef ToID As Short) As Short
        On Error GoTo LOCALERROR
        Dim j As Short
        Dim FlowExists As Boolean

        FlowExists = False          'Assume flow does not exist
        ' Has no Exit For, so every entry with exactly this pair is rewritten.
        For j = 0 To mMaxEntry
            If mStreamList(kFrom, j) = FromID And mStreamList(kTo, j) = ToID Then
                ' The entry becomes From=To=FromID, so FromID keeps the old map ID and ToID no
                ' longer appears in this entry.
                mStreamList(kTo, j) = FromID            'Next leg uses the source stream ID
                FlowExists = True                       'Flow found
            End If
        Next j

        ' Example: entry (1,4,6) and SplitFlow(4,6) give (1,4,4) plus a new entry (2,6,6), where 2
        ' is the next value of mMaxID.
        If FlowExists Then
            'Add a new branch in the map
            mMaxID += 1
            mMaxEntry += 1
            mStreamList(kID, mMaxEntry) = mMaxID
            mStreamList(kFrom, mMaxEntry) = ToID
            mStreamList(kTo, mMaxEntry) = ToID
        End If

        Exit Function

LOCALERROR:
        EH.LogError(Err, "cStreamMap:SplitFlow")
    End Function
    'Last assigned ID number
    Public ReadOnly Property MaxID() As Short
        Get
            Return mMaxID
        End Get
    End Property
End Class

''' <summary>
''' Holds one pass: its feed, permeate and concentrate streams, stages, booster pump, convergences,
''' divergences, layout rectangles and design figures.
''' </summary>
Public Class cSystemPass

    Private mvarDesigns As Collection        'Collection of design information
    Private mvarStages As colStages
    Private mvarBoosterPump As cPump
    Private mvarFeed_Stream As cWater
    ''' <summary>
    ''' Read and written through Feed_source_type and Feed_source_Idx, so the source names and these
    ''' destination fields refer to the same values.
    ''' </summary>
    Private mvarFeed_destination_type As Short
    Private mvarFeed_destination_Idx As Short
    Private mvarPermeate_Stream As cWater
    Private mvarpermeate_source_type As Short
    Private mvarpermeate_source_Idx As Short
    Private mvarconcentrate_source_type As Short
    Private mvarconcentrate_source_Idx As Short
    Private mvarConvergences As colConvergences
    Private mvarDivergences As colDivergences
    Private mvarPos As cRect
    Private mvarID As Short
    Private mvarP_Name As Object
    Private mvarConcentrate_Stream As cWater
    'Contains the pass boundaries on physical layout
    Private mvarPassRect As cRect
    Private mvarCoordinate As cRect
    Private mvarControl_ID As Integer
    Private mvarPassNum As Short
    Private mvarTotalArea As cQty
    Private mvarRecovery As Double
    Private mvarFouling_Factor As Double
    Private mvarExitPressure As cQty
    Private mvarSideStream As Double
    Private mvarConc_Ratio As Double
    Private mvarRecircOption As Short
    Private mvarRecircFrom As Short
    Private mvarStageRecirc As Boolean
    Private mvarAve_Flux As cQty
    Private mvarSideFeed As cSideFeed

    ''' <summary>
    ''' Creates the layout rectangles, collections, three labelled cWater streams and the side feed
    ''' up front. Getters without a Nothing check, such as feed_stream, rely on this unless a caller
    ''' later assigns Nothing.
    ''' </summary>
    Public Sub New()
        mvarPassRect = New cRect
        mvarCoordinate = New cRect
        mvarStages = New colStages
        mvarConvergences = New colConvergences
        mvarDivergences = New colDivergences
        mvarFeed_Stream = New cWater("cSystemPass:Feed_Stream")
        mvarPermeate_Stream = New cWater("cSystemPass:Permeate_Stream")
        mvarConcentrate_Stream = New cWater("cSystemPass:Concentrate_Stream")
        mvarSideFeed = New cSideFeed
    End Sub

    Public Sub CalcPumpSetPoint()

        ' The set point is Recovery times the current feed flow, for example 0.75 × 100 = 75. The
        ' feed flow's unit, unit index and CV are copied with it. Set Recovery and the feed flow
        ' first, because the value is not recomputed when either changes later.
        Pump.Set_Point.Value = Recovery * feed_stream.Flow.Value
        Pump.Set_Point.Unit = feed_stream.Flow.Unit
        Pump.Set_Point.Unit_Index = feed_stream.Flow.Unit_Index
        Pump.Set_Point.CV = feed_stream.Flow.CV

    End Sub

    Public Property SideFeed() As cSideFeed
        Get
            ' Recreates the side feed on read if a caller set it to Nothing; ExitPressure,
            ' TotalArea, pos, Divergences, Convergences, Pump, Stages, DesignInfo and Ave_Flux do
            ' the same.
            If mvarSideFeed Is Nothing Then
                mvarSideFeed = New cSideFeed
            End If
            SideFeed = mvarSideFeed
        End Get
        Set(ByVal Value As cSideFeed)
            mvarSideFeed = Value
        End Set
    End Property

    Public Property StageRecirc() As Boolean
        Get
            StageRecirc = mvarStageRecirc
        End Get
        Set(ByVal Value As Boolean)
            mvarStageRecirc = Value
        End Set
    End Property

    Public Property RecircFrom() As Short
        Get
            RecircFrom = mvarRecircFrom
        End Get
        Set(ByVal Value As Short)
            mvarRecircFrom = Value
        End Set
    End Property

    Public Property RecircOption() As Short
        Get
            RecircOption = mvarRecircOption
        End Get
        Set(ByVal Value As Short)
            mvarRecircOption = Value
        End Set
    End Property

    Public Property Conc_Ratio() As Double
        Get
            Conc_Ratio = mvarConc_Ratio
        End Get
        Set(ByVal Value As Double)
            mvarConc_Ratio = Value
        End Set
    End Property

    Public Property SideStream() As Double
        Get
            SideStream = mvarSideStream
        End Get
        Set(ByVal Value As Double)
            mvarSideStream = Value
        End Set
    End Property

    Public Property ExitPressure() As cQty
        Get
            If mvarExitPressure Is Nothing Then
                mvarExitPressure = New cQty
            End If
            ExitPressure = mvarExitPressure
        End Get
        Set(ByVal Value As cQty)
            mvarExitPressure = Value
        End Set
    End Property

    Public Property fouling_factor() As Double
        Get
            fouling_factor = mvarFouling_Factor
        End Get
        Set(ByVal Value As Double)
            mvarFouling_Factor = Value
        End Set
    End Property

    Public Property Recovery() As Double
        Get
            Recovery = mvarRecovery
        End Get
        Set(ByVal Value As Double)
            mvarRecovery = Value
        End Set
    End Property

    Public Property TotalArea() As cQty
        Get
            If mvarTotalArea Is Nothing Then
                mvarTotalArea = New cQty
            End If
            TotalArea = mvarTotalArea
        End Get
        Set(ByVal Value As cQty)
            mvarTotalArea = Value
        End Set
    End Property

    Public Property PassNum() As Short
        Get
            PassNum = mvarPassNum
        End Get
        Set(ByVal Value As Short)
            mvarPassNum = Value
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
            Coordinate = mvarCoordinate
        End Get
        Set(ByVal Value As cRect)
            mvarCoordinate = Value
        End Set
    End Property

    Public Property PassRect() As cRect
        Get
            PassRect = mvarPassRect
        End Get
        Set(ByVal Value As cRect)
            mvarPassRect = Value
        End Set
    End Property

    Public Property Concentrate_Stream() As cWater
        Get
            Concentrate_Stream = mvarConcentrate_Stream
        End Get
        Set(ByVal Value As cWater)
            mvarConcentrate_Stream = Value
        End Set
    End Property

    Public Property Pass_Name() As Object
        Get
            ' Both branches return the stored value unchanged, whether it is a string or an object
            ' reference.
            If IsReference(mvarP_Name) Then
                Pass_Name = mvarP_Name
            Else
                Pass_Name = mvarP_Name
            End If
        End Get
        Set(ByVal Value As Object)
            ' Both branches store the value as given, so any object or string is kept as is.
            If IsReference(Value) And Not TypeOf Value Is String Then
                mvarP_Name = Value
            Else
                mvarP_Name = Value
            End If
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

    Public Property Divergences() As colDivergences
        Get
            If mvarDivergences Is Nothing Then
                mvarDivergences = New colDivergences
            End If
            Divergences = mvarDivergences
        End Get
        Set(ByVal Value As colDivergences)
            mvarDivergences = Value
        End Set
    End Property

    Public Property Convergences() As colConvergences
        Get
            If mvarConvergences Is Nothing Then
                mvarConvergences = New colConvergences
            End If
            Convergences = mvarConvergences
        End Get
        Set(ByVal Value As colConvergences)
            mvarConvergences = Value
        End Set
    End Property

    Public Property Concentrate_Target_Idx() As Short
        Get
            ' Reads and writes the field named concentrate_source, so target and source names
            ' refer to one value; the permeate pair below works the same way.
            Concentrate_Target_Idx = mvarconcentrate_source_Idx
        End Get
        Set(ByVal Value As Short)
            mvarconcentrate_source_Idx = Value
        End Set
    End Property

    Public Property Concentrate_Target_type() As Short
        Get
            Concentrate_Target_type = mvarconcentrate_source_type
        End Get
        Set(ByVal Value As Short)
            mvarconcentrate_source_type = Value
        End Set
    End Property

    Public Property Permeate_Target_Idx() As Short
        Get
            Permeate_Target_Idx = mvarpermeate_source_Idx
        End Get
        Set(ByVal Value As Short)
            mvarpermeate_source_Idx = Value
        End Set
    End Property

    Public Property Permeate_Target_Type() As Short
        Get
            Permeate_Target_Type = mvarpermeate_source_type
        End Get
        Set(ByVal Value As Short)
            mvarpermeate_source_type = Value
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

    Public Property Feed_source_Idx() As Short
        Get
            Feed_source_Idx = mvarFeed_destination_Idx
        End Get
        Set(ByVal Value As Short)
            mvarFeed_destination_Idx = Value
        End Set
    End Property

    Public Property Feed_source_type() As Short
        Get
            Feed_source_type = mvarFeed_destination_type
        End Get
        Set(ByVal Value As Short)
            mvarFeed_destination_type = Value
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

    Public Property Pump() As cPump
        Get
            ' Creates the pump on first read, so CalcPumpSetPoint always has a pump to write to.
            If mvarBoosterPump Is Nothing Then
                mvarBoosterPump = New cPump
            End If
            Pump = mvarBoosterPump
        End Get
        Set(ByVal Value As cPump)
            mvarBoosterPump = Value
        End Set
    End Property

    Public Property Stages() As colStages
        Get
            If mvarStages Is Nothing Then
                mvarStages = New colStages
            End If
            Stages = mvarStages
        End Get
        Set(ByVal Value As colStages)
            mvarStages = Value
        End Set
    End Property

    Public Property DesignInfo() As Collection
        Get
            ' Starts as an empty Microsoft.VisualBasic.Collection the first time it is read.
            If mvarDesigns Is Nothing Then
                mvarDesigns = New Collection
            End If
            DesignInfo = mvarDesigns
        End Get
        Set(ByVal Value As Collection)
            mvarDesigns = Value
        End Set
    End Property

    Public Property Ave_Flux() As cQty
        Get
            If mvarAve_Flux Is Nothing Then
                mvarAve_Flux = New cQty
            End If
            Ave_Flux = mvarAve_Flux
        End Get
        Set(ByVal Value As cQty)
            mvarAve_Flux = Value
        End Set
    End Property
End Class

''' <summary>
''' Indexes cWater streams by stream ID, using the key "S" followed by the ID, for example "S3" for
''' ID 3.
''' </summary>
Friend Class SystemStreams

    Private mCol As New Collection
    Public Sub AddStream(ByRef Stream As cWater, ByRef StreamID As Short)
        Try
            ' Collection.Add raises an error on a duplicate key; it is caught and ignored, so the
            ' first stream stored for an ID stays.
            mCol.Add(Stream, "S" & StreamID)
        Catch ex As Exception
        End Try
    End Sub

    Default Public Property Stream(ByVal StreamID As Object) As cWater
        Get
            ' CStr turns the ID into the same "S" key that AddStream builds; Collection raises an
            ' error when no stream was added under that key.
            Stream = mCol("S" & CStr(StreamID))
        End Get
        Set(ByVal Value As cWater)
        End Set
    End Property
End Class

''' <summary>
''' Holds a tank's position rectangles and its collection of waters; all three are created with the
''' object, and the setters replace them.
''' </summary>
Public Class cTank
    Private mvarPos As New cRect
    Private mvarCoordinate As New cRect
    Private mvarWaters As New Collection

    Public Property Waters() As Collection
        Get
            Waters = mvarWaters
        End Get
        Set(ByVal Value As Collection)
            mvarWaters = Value
        End Set
    End Property

    Public Property Coordinate() As cRect
        Get
            Coordinate = mvarCoordinate
        End Get
        Set(ByVal Value As cRect)
            mvarCoordinate = Value
        End Set
    End Property

    Public Property pos() As cRect
        Get
            pos = mvarPos
        End Get
        Set(ByVal Value As cRect)
            mvarPos = Value
        End Set
    End Property
End Class
