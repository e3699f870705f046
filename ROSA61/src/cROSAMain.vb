' Converts an RO project's stored quantities between units, lays out its system diagram, and loads
' lookup lists from an XML configuration document or an OleDb database. ReCalcProjOnConvUnit walks
' every stream holder in the project tree and hands each stream to priCalStream, which calls
' ConvertUnit. ConvertUnit scales by the ratio of two factors that priCV reads from global unit
' collections or from built-in tables, except for temperature, which uses a formula.
' SetSystemCoordinates turns each object's fractional pos rectangle into an absolute Coordinate
' through frdSetCoordinate and calls SetPassCoordinates for every pass, so stage boxes are placed
' before the convergence and divergence widgets positioned relative to them. AssignStreamUnit2Proj
' only copies unit labels from one reference stream, and most loaders hand errors to EH.LogError
' and return what they built so far.
Option Strict Off
Option Explicit On

Friend Class cROSAMain
    ''' <summary>
    ''' Fixed widget size for convergence and divergence boxes, in the same absolute units as
    ''' Coordinate; the layout code also uses literal gaps of 400 and 600 in these units, so
    ''' changing the scale of Coordinate means changing both.
    ''' </summary>
    Const WIGET_WIDTH As Short = 200
    Const WIGET_HEIGHT As Short = 200
	''' <summary>
	''' Selects the quantity family: priCV picks its factor table by this value and GetQtyDataXML
	''' picks its XML table name by it. PressureLimit is not a unit family but a guideline table of
	''' feed pressures, and ConvertUnit returns 0 for it because priCV has no case for it. The
	''' values jump from 11 to 20, so they do not form a continuous range.
	''' </summary>
	Public Enum QtyType
		ConcentrationUnit = 1
		TemperatureUnit = 2
		MassUnit = 3
		flowunit = 4
		VolumeUnit = 5
		TimeUnit = 6
		LengthUnit = 7
		PressureUnit = 8
		AreaUnit = 9
		AValueUnit = 10
		BValueUnit = 11
		PressureLimit = 20
		PowerUnit = 21
		SpecificEnergyUnit = 22
	End Enum
    ''' <summary>
    ''' Chooses which XML table GetCollectionDataXML reads and which extra Descs it attaches to each
    ''' entry; any other value makes that function return Nothing.
    ''' </summary>
    Public Enum Typlst
        BalanceChem = 1
        WaterType = 2
        UnitSet = 3
        Language = 4
        ElementProd = 5
        DosingChem = 6
    End Enum
    ''' <summary>
    ''' Temperature unit index, as in cState.TempUnit.
    ''' </summary>
    Public Enum TempUnit
        ''' <summary>
        ''' ConvertUnit's temperature branch tests FromID and ToID against the literals 1 and 2, so
        ''' these values must stay in step with it.
        ''' </summary>
        Celsius = 1
        Fahrenheit = 2
    End Enum
	''' <summary>
	''' Layout rectangle used two ways: in an object's pos it holds fractions of a parent rectangle
	''' (0 to 1), while in Coordinate, SysRect and PassRect it holds absolute positions;
	''' frdSetCoordinate maps the first onto the second.
	''' </summary>
	Structure Rect
		Dim Left_Renamed As Single
		Dim Width As Single
		Dim Top As Single
		Dim Height As Single
	End Structure
	
	''' <summary>
	''' Rewrites every quantity of type iOpt in the project from unit intFrom to unit intTo and
	''' relabels it with sUnitName. A negative intFrom means each value is converted from its own
	''' stored Unit_Index, so a project holding mixed units can be normalized in one call, and
	''' values already in intTo keep their numbers. Only temperature, flow and pressure change
	''' anything; other iOpt values pass through untouched. blnSysOnly limits the walk to the RO
	''' system, skipping the project-level feed streams and each pass's pump set point and side
	''' stream.
	''' </summary>
	Public Sub ReCalcProjOnConvUnit(ByRef o As cROSAProjItem, ByVal intFrom As Short, ByVal intTo As Short, ByVal sUnitName As String, ByVal iOpt As QtyType, Optional ByVal blnSysOnly As Boolean = False)
        Dim dblEntry As Double
        Dim dblNewValue As Double
        Dim i As Short
        Dim j As Short
        Dim k As Short
        Dim l As Short
        Dim oe As cElement
        Dim opv As cPV
        Dim o3 As cStage
        Dim intStageN As Short
        Dim intElemN As Short
        Dim intPVN As Short
        Dim oPass As cSystemPass
        Dim intpassN As Short
        Dim oDiv As cDivergence
        Dim intDivN As Short
        Dim oCon As cConvergence
        Dim intConN As Short
        Dim o2 As cROSASys
        Dim i1 As Short
        Dim oW As colStream
        Dim [iN] As Short
        Dim oS As cWater
        On Error GoTo errHandler

        ' Project-level feed streams are converted only in a full recalculation; a system-only
        ' call leaves them in their current units.
        If blnSysOnly = False Then
            'Water feed must always recalc first since all other streams are taking reference to this stream
            priCalStream(intFrom, intTo, o.WaterFed, sUnitName, iOpt)
            priCalStream(intFrom, intTo, o.Fed_Adjusted, sUnitName, iOpt)
            priCalStream(intFrom, intTo, o.Fed_Rejected, sUnitName, iOpt)

            ' Collections here are 1-based; an empty WaterFeeds gives a loop that runs zero times.
            [iN] = o.WaterFeeds.Count
            For i = 1 To [iN]
                priCalStream(intFrom, intTo, o.WaterFeeds.Item(i), sUnitName, iOpt)
            Next
        End If

        ' System-level streams are converted even when blnSysOnly is set, because that flag only
        ' narrows the project-level part of the walk.
        priCalStream(intFrom, intTo, o.RO_System.feed_stream, sUnitName, iOpt)
        priCalStream(intFrom, intTo, o.RO_System.permeate_stream, sUnitName, iOpt)
        priCalStream(intFrom, intTo, o.RO_System.Concentrate_Stream, sUnitName, iOpt)

        ' The blend permeate flow is a single value rather than a stream, so it is converted here
        ' from its own Unit_Index, ignoring intFrom; because ConvertUnit returns the value
        ' unchanged when both indexes match, a value already in intTo keeps its number and is only
        ' relabeled.
        If (iOpt = QtyType.flowunit And intTo <> intFrom) Then
            o.RO_System.BlendPermeateFlow.Value = goRosa.ConvertUnit(intTo, QtyType.flowunit, o.RO_System.BlendPermeateFlow.Value, o.RO_System.BlendPermeateFlow.Unit_Index, "cRosaMain:ReCalcProjOnConvUnit")
            o.RO_System.BlendPermeateFlow.Unit = sUnitName
            o.RO_System.BlendPermeateFlow.Unit_Index = intTo
        End If

        ' Each system-level convergence has two feeds and one output stream, all converted so the
        ' mixing node's flows stay in one unit.
        [iN] = o.RO_System.Convergences.Count
        For i = 1 To [iN]
            priCalStream(intFrom, intTo, o.RO_System.Convergences.Item(i).Feed1_Stream, sUnitName, iOpt)
            priCalStream(intFrom, intTo, o.RO_System.Convergences.Item(i).Feed2_Stream, sUnitName, iOpt)
            priCalStream(intFrom, intTo, o.RO_System.Convergences.Item(i).Out_Stream, sUnitName, iOpt)
        Next

        ' Each system-level divergence has one feed and two outputs, converted the same way.
        [iN] = o.RO_System.Divergences.Count
        For i = 1 To [iN]
            priCalStream(intFrom, intTo, o.RO_System.Divergences.Item(i).feed_stream, sUnitName, iOpt)
            priCalStream(intFrom, intTo, o.RO_System.Divergences.Item(i).Out1_Stream, sUnitName, iOpt)
            priCalStream(intFrom, intTo, o.RO_System.Divergences.Item(i).Out2_Stream, sUnitName, iOpt)
        Next

        ' Each pass is handled in a fixed order: its own streams, its nested convergences and
        ' divergences, its scalar pump settings, then its stages.
        [iN] = o.RO_System.Passes.Count
        For i = 1 To [iN]

            ' this also contains the permeate and the concentrate
            priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).feed_stream, sUnitName, iOpt)
            priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).permeate_stream, sUnitName, iOpt)
            priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).Concentrate_Stream, sUnitName, iOpt)

            ' Mixing and splitting nodes inside the pass are converted just like the system-level
            ' ones above.
            intConN = o.RO_System.Passes.Item(i).Convergences.Count
            For j = 1 To intConN

                priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).Convergences.Item(j).Feed1_Stream, sUnitName, iOpt)
                priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).Convergences.Item(j).Feed2_Stream, sUnitName, iOpt)
                priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).Convergences.Item(j).Out_Stream, sUnitName, iOpt)
            Next

            intDivN = o.RO_System.Passes.Item(i).Divergences.Count
            For j = 1 To intDivN
                priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).Divergences.Item(j).feed_stream, sUnitName, iOpt)
                priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).Divergences.Item(j).Out1_Stream, sUnitName, iOpt)
                priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).Divergences.Item(j).Out2_Stream, sUnitName, iOpt)
            Next
            ' Pump and exit values are bare quantities rather than cWater streams, so priCalStream
            ' cannot reach them; they are converted here, and only when the two indexes differ.
            If intFrom <> intTo Then
                Select Case iOpt
                    Case QtyType.flowunit
                        ' Source unit for the set point: with a negative intFrom the value's own
                        ' Unit_Index is used, otherwise intFrom. For example intFrom = -1, a set
                        ' point stored with Unit_Index 1 and intTo = 2 give l = 1, so it is
                        ' converted; a set point already stored with index 2 gives l = 2 and is
                        ' skipped, which keeps a repeated call from converting it twice.
                        If intFrom < 0 Then
                            l = o.RO_System.Passes.Item(i).Pump.Set_Point.Unit_Index
                        Else
                            l = intFrom
                        End If
                        ' The set point and side stream are left alone in a system-only call.
                        ' SideStream is a plain number with no unit index of its own, so it is
                        ' converted with the same source unit l as the set point.
                        If l <> intTo And blnSysOnly = False Then

                            dblEntry = o.RO_System.Passes.Item(i).Pump.Set_Point.Value
                            dblNewValue = goRosa.ConvertUnit(intTo, QtyType.flowunit, dblEntry, l, "cRosaMain:ReCalcProjOnConvUnit")
                            o.RO_System.Passes.Item(i).Pump.Set_Point.Value = dblNewValue
                            o.RO_System.Passes.Item(i).Pump.Set_Point.Unit = sUnitName
                            o.RO_System.Passes.Item(i).Pump.Set_Point.Unit_Index = intTo

                            dblEntry = o.RO_System.Passes.Item(i).SideStream
                            dblNewValue = goRosa.ConvertUnit(intTo, QtyType.flowunit, dblEntry, l, "cRosaMain:ReCalcProjOnConvUnit")
                            o.RO_System.Passes.Item(i).SideStream = dblNewValue

                        End If

                    ' Pump pressure and pass exit pressure are converted together; when intFrom is
                    ' negative both use the pump pressure's Unit_Index, so the two are expected to
                    ' be stored in the same unit.
                    Case QtyType.PressureUnit
                        If intFrom < 0 Then
                            l = o.RO_System.Passes.Item(i).Pump.Pressure.Unit_Index
                        Else
                            l = intFrom
                        End If
                        If l <> intTo Then
                            dblEntry = o.RO_System.Passes.Item(i).Pump.Pressure.Value
                            dblNewValue = goRosa.ConvertUnit(intTo, QtyType.PressureUnit, dblEntry, l, "cRosaMain:ReCalcProjOnConvUnit")
                            o.RO_System.Passes.Item(i).Pump.Pressure.Value = dblNewValue
                            o.RO_System.Passes.Item(i).Pump.Pressure.Unit = sUnitName
                            o.RO_System.Passes.Item(i).Pump.Pressure.Unit_Index = intTo

                            dblEntry = o.RO_System.Passes.Item(i).ExitPressure.Value
                            dblNewValue = goRosa.ConvertUnit(intTo, QtyType.PressureUnit, dblEntry, l, "cRosaMain:ReCalcProjOnConvUnit")
                            o.RO_System.Passes.Item(i).ExitPressure.Value = dblNewValue
                            o.RO_System.Passes.Item(i).ExitPressure.Unit = sUnitName
                            o.RO_System.Passes.Item(i).ExitPressure.Unit_Index = intTo

                        End If

                End Select

            End If
            ' Stages are fetched with CStr(j), the string form of the loop counter, while passes,
            ' convergences and elements are fetched by number; keep the same form when editing
            ' these loops.
            intStageN = o.RO_System.Passes.Item(i).Stages.Count
            For j = 1 To intStageN
                If intFrom <> intTo Then
                    Select Case iOpt
                        Case QtyType.flowunit
                            ' The stage RecircleStream flow follows the same source-unit rule as
                            ' the pass set point, using that stream's own Unit_Index when intFrom
                            ' is negative.
                            If intFrom < 0 Then
                                l = o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).RecircleStream.Flow.Unit_Index
                            Else
                                l = intFrom
                            End If
                            ' Example: intFrom = 2 and intTo = 1 give l = 2, so a flow of 1440
                            ' becomes 1440 * 1 / 1440 = 1 with the built-in flow factors.
                            If l <> intTo Then
                                dblEntry = o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).RecircleStream.Flow.Value
                                dblNewValue = goRosa.ConvertUnit(intTo, QtyType.flowunit, dblEntry, l, "cRosaMain:ReCalcProjOnConvUnit")
                                o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).RecircleStream.Flow.Value = dblNewValue
                                o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).RecircleStream.Flow.Unit = sUnitName
                                o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).RecircleStream.Flow.Unit_Index = intTo
                            End If

                        ' Back pressure and booster pump pressure share one source unit taken from
                        ' BackPressure's Unit_Index, while the plumbing pressure drop below
                        ' re-reads its own index, so it is converted from whatever unit it is
                        ' stored in.
                        Case QtyType.PressureUnit
                            If intFrom < 0 Then
                                l = o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).BackPressure.Unit_Index
                            Else
                                l = intFrom
                            End If
                            If l <> intTo Then
                                dblEntry = o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).BackPressure.Value
                                dblNewValue = goRosa.ConvertUnit(intTo, QtyType.PressureUnit, dblEntry, l, "cRosaMain:ReCalcProjOnConvUnit")
                                o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).BackPressure.Value = dblNewValue
                                o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).BackPressure.Unit = sUnitName
                                o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).BackPressure.Unit_Index = intTo

                                dblEntry = o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).BoosterPump.Pressure.Value
                                dblNewValue = goRosa.ConvertUnit(intTo, QtyType.PressureUnit, dblEntry, l, "cRosaMain:ReCalcProjOnConvUnit")
                                o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).BoosterPump.Pressure.Value = dblNewValue
                                o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).BoosterPump.Pressure.Unit = sUnitName
                                o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).BoosterPump.Pressure.Unit_Index = intTo
                            End If
                            If intFrom < 0 Then
                                l = o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressDropInPlumbing.Unit_Index
                            Else
                                l = intFrom
                            End If
                            If l <> intTo Then
                                dblEntry = o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressDropInPlumbing.Value
                                dblNewValue = goRosa.ConvertUnit(intTo, QtyType.PressureUnit, dblEntry, l, "cRosaMain:ReCalcProjOnConvUnit")
                                o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressDropInPlumbing.Value = dblNewValue
                                o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressDropInPlumbing.Unit = sUnitName
                                o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressDropInPlumbing.Unit_Index = intTo
                            End If

                    End Select
                End If

                ' Stage streams are passed to priCalStream on every iteration; priCalStream itself
                ' does nothing when intFrom equals intTo.
                priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).feed_stream, sUnitName, iOpt)
                priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).permeate_stream, sUnitName, iOpt)
                priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).Concentrate_Stream, sUnitName, iOpt)

                ' Only the pressure vessel under key "1" of each stage, and that vessel's
                ' elements, are visited.
                priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressureVessels.Item(CStr(1)).feed_stream, sUnitName, iOpt)
                priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressureVessels.Item(CStr(1)).permeate_stream, sUnitName, iOpt)
                priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressureVessels.Item(CStr(1)).Concentrate_Stream, sUnitName, iOpt)
                intElemN = o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressureVessels.Item(CStr(1)).Elements.Count

                For k = 1 To intElemN
                    priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressureVessels.Item(CStr(1)).Elements.Item(k).feed_stream, sUnitName, iOpt)
                    priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressureVessels.Item(CStr(1)).Elements.Item(k).permeate_stream, sUnitName, iOpt)
                    priCalStream(intFrom, intTo, o.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressureVessels.Item(CStr(1)).Elements.Item(k).Concentrate_Stream, sUnitName, iOpt)
                Next
            Next

        Next
        Exit Sub
' Any error stops the walk at that point and is logged; objects already processed keep their new
' units and later ones keep the old, so the project can end up in mixed units.
errHandler:
        EH.LogError(Err, "cRosaMain:ReCalcProjOnConvUnit")

    End Sub
	
    ''' <summary>
    ''' Converts one cWater's temperature, flow, or pressure plus osmotic pressure from intFrom to
    ''' intTo and relabels it; other iOpt values do nothing. intFrom is passed ByVal, so replacing a
    ''' negative intFrom with the stream's own Unit_Index affects only this call and each stream
    ''' gets its own source unit. Example: a stream at 25 with temperature Unit_Index 1, intFrom =
    ''' -1 and intTo = 2 becomes 77.
    ''' </summary>
    Private Sub priCalStream(ByVal intFrom As Short, ByVal intTo As Short, ByRef o As cWater, ByVal sUnitName As String, ByVal iOpt As QtyType)
        Dim dblEntry As Double
        Dim dblNewValue As Double

        On Error GoTo errHandler

        ' Equal indexes mean no conversion and no relabeling, even if the stream's own Unit_Index
        ' differs from intTo.
        If intFrom <> intTo Then
            Select Case iOpt
                Case QtyType.TemperatureUnit
                    ' When the stream's own index already equals intTo, ConvertUnit returns the
                    ' value unchanged and only the label is stamped again.
                    If intFrom < 0 Then
                        intFrom = o.Temperature.Unit_Index
                    End If
                    dblEntry = o.Temperature.Value
                    dblNewValue = ConvertUnit(intTo, QtyType.TemperatureUnit, dblEntry, intFrom, "cRosaMain:priCalStream")
                    o.Temperature.Value = dblNewValue
                    o.Temperature.Unit_Index = intTo
                    o.Temperature.Unit = sUnitName
                Case QtyType.flowunit
                    If intFrom < 0 Then
                        intFrom = o.Flow.Unit_Index
                    End If
                    dblEntry = o.Flow.Value
                    dblNewValue = ConvertUnit(intTo, QtyType.flowunit, dblEntry, intFrom, "cRosaMain:priCalStream")
                    o.Flow.Value = dblNewValue
                    o.Flow.Unit_Index = intTo
                    o.Flow.Unit = sUnitName
                Case QtyType.PressureUnit
                    If intFrom < 0 Then
                        intFrom = o.Pressure.Unit_Index
                    End If
                    dblEntry = o.Pressure.Value
                    dblNewValue = ConvertUnit(intTo, QtyType.PressureUnit, dblEntry, intFrom, "cRosaMain:priCalStream")
                    o.Pressure.Value = dblNewValue
                    o.Pressure.Unit_Index = intTo
                    o.Pressure.Unit = sUnitName
                    ' Osmotic pressure is converted with the same intFrom as Pressure, which after
                    ' a negative intFrom is Pressure's Unit_Index, so both fields must be stored
                    ' in the same unit.
                    dblEntry = o.OsmoticPressure.Value
                    dblNewValue = ConvertUnit(intTo, QtyType.PressureUnit, dblEntry, intFrom, "cRosaMain:priCalStream")
                    o.OsmoticPressure.Value = dblNewValue
                    o.OsmoticPressure.Unit_Index = intTo
                    o.OsmoticPressure.Unit = sUnitName
            End Select
        End If
        Exit Sub
errHandler:
        EH.LogError(Err, "cRosaMain:priCalStream")
    End Sub
	
	
    ''' <summary>
    ''' Maps o's fractional pos onto oRect to fill o.Coordinate. o is late-bound, so any object with
    ''' pos and Coordinate members works, and On Error Resume Next makes a failing step be skipped
    ''' instead of raised. Left and top are offsets scaled by the rectangle, width is scaled by its
    ''' width, and height is derived from width to keep pos's own aspect ratio. Example: oRect (0,
    ''' 0, 300, 2000) and pos left 0.1, top 0.3, width 0.2, height 0.3 give left 30, top 600, width
    ''' 60, height 90.
    ''' </summary>
    Friend Sub frdSetCoordinate(ByRef o As Object, ByRef oRect As Rect)
        Dim s As Single

        On Error Resume Next
        o.Coordinate.Left_Renamed = oRect.Left_Renamed + (o.pos.Left_Renamed * oRect.Width)
        o.Coordinate.Top = oRect.Top + (o.pos.Top * oRect.Height)
        o.Coordinate.Width = o.pos.Width * oRect.Width

        ' Aspect ratio used for height: pos width over pos height, falling back to the rectangle's
        ' width over height when pos has no height, and to 1 when neither has one.
        s = CSng(IIf(o.pos.Height > 0, o.pos.Width / o.pos.Height, IIf(oRect.Height > 0, oRect.Width / oRect.Height, 1)))

        ' A zero or negative ratio leaves the existing Coordinate height as it was.
        If s > 0 Then
            o.Coordinate.Height = o.Coordinate.Width / s
        End If
    End Sub
	
	''' <summary>
	''' Lays out a whole system inside a W by H area: the left 15% of the width holds the water tank
	''' and softener, and the rest is split into equal columns, one per pass, with at least two
	''' columns. Objects whose pos is still all zero get default fractions first. When blnPassOnly
	''' is False each pass is also laid out in detail through SetPassCoordinates; when True only the
	''' pass box and its pump are placed. The system-level widget positions computed at the end read
	''' stage coordinates produced by that pass layout.
	''' </summary>
	Public Sub SetSystemCoordinates(ByRef oSys As cROSASys, ByVal W As Single, ByVal H As Single, ByVal blnPassOnly As Boolean, Optional ByVal l As Single = 0, Optional ByVal T As Single = 0)
        Dim s As Single
        Dim iPassCnt As Short
        Dim i As Short
        Dim j As Short
        Dim k As Short
        Dim iCoorSum As Integer
        Dim iPumpCoorSum As Integer
        Dim col As Single
        Dim col2 As Single
        Dim oRect As Rect

        ' Nothing is laid out for a zero, negative or mixed-sign area.
        If W * H <= 0 Then
            Exit Sub
        End If

        oSys.SysRect.Width = W
        If H > W Then
            H = W  'we have to fit the square picture inside the rect
        End If
        oSys.SysRect.Height = H

        ' Offsets only apply when positive, so passing 0 keeps the rectangle's earlier Left or Top
        ' rather than moving it to the origin.
        If l > 0 Then
            oSys.SysRect.Left_Renamed = l
        End If
        If T > 0 Then
            oSys.SysRect.Top = T
        End If

        ' Find out how many pass

        iPassCnt = CShort(IIf(oSys.Passes.Count > 0, oSys.Passes.Count, 1))
        ' A system with zero or one pass is still drawn with two pass columns, so a single pass
        ' takes half the remaining width instead of all of it.
        If iPassCnt <= 1 Then iPassCnt = 2

        ' Example: W = 2000 gives a tank column of 300 and, with two or fewer passes, pass columns
        ' of (2000 - 600) / 2 = 700; with three passes each column is about 466.7. Subtracting col
        ' twice leaves a strip of width col on the right outside every pass column.
        col = CSng(W * 0.15)
        col2 = (W - (col * 2)) / iPassCnt
        oRect.Left_Renamed = 0
        oRect.Top = 0
        oRect.Width = col
        oRect.Height = H

        ' A pos whose fields add up, after CInt rounding, to 0 is treated as never placed and
        ' given defaults; because CInt rounds, a sum below 0.5 counts as 0 too, for example four
        ' fields of 0.1.
        iCoorSum = CInt(oSys.WaterTank.pos.Width + oSys.WaterTank.pos.Height + oSys.WaterTank.pos.Left_Renamed + oSys.WaterTank.pos.Top)
        If iCoorSum = 0 Then
            With oSys.WaterTank.pos
                .Width = 0.2!
                .Height = 0.3!
                .Left_Renamed = 0.1!
                .Top = 0.3!
            End With
        End If
        frdSetCoordinate(oSys.WaterTank, oRect)

        ' The tank's sum is carried into this test, so the softener only gets defaults when the
        ' tank also started unplaced. The default puts the softener one tank-width gap right of
        ' the tank, with the same top and height and two thirds of its width: with the tank
        ' defaults that is left 0.5 and width about 0.133.
        iCoorSum = CInt(iCoorSum + oSys.Softener.pos.Width + oSys.Softener.pos.Height + oSys.Softener.pos.Left_Renamed + oSys.Softener.pos.Top)
        If iCoorSum = 0 Then
            With oSys.Softener.pos
                .Left_Renamed = oSys.WaterTank.pos.Left_Renamed + oSys.WaterTank.pos.Width + oSys.WaterTank.pos.Width
                .Top = oSys.WaterTank.pos.Top
                .Width = oSys.WaterTank.pos.Width * 2 / 3
                .Height = oSys.WaterTank.pos.Height
            End With
        End If
        frdSetCoordinate(oSys.Softener, oRect)

        ' Each pass gets a full-height column starting after the tank column; pass i starts at col
        ' + col2 * (i - 1).
        For i = 1 To oSys.Passes.Count

            oRect.Left_Renamed = col + (col2 * (i - 1))
            oRect.Top = 0
            oRect.Width = col2
            oRect.Height = H

            iCoorSum = CInt(oSys.Passes.Item(i).pos.Width + oSys.Passes.Item(i).pos.Height + oSys.Passes.Item(i).pos.Left_Renamed + oSys.Passes.Item(i).pos.Top)
            ' In the full layout a pass with no placement fills its whole column, and
            ' SetPassCoordinates then places its stages with their top at 0.3 of the column
            ' height.
            If Not blnPassOnly Then
                If iCoorSum = 0 Then
                    With oSys.Passes.Item(i).pos
                        .Width = 1.0!      'don't care
                        .Height = 1.0!
                        .Left_Renamed = 0.0!
                        .Top = 0.0!
                    End With
                End If
                frdSetCoordinate(oSys.Passes.Item(i), oRect)
                SetPassCoordinates(oSys.Passes.Item(i), 0.3!, oRect.Width, oRect.Height, oRect.Left_Renamed, oRect.Top)
            Else
                ' In pass-only mode the pump box is placed only for a pass whose pump pressure is
                ' nonzero; otherwise its Coordinate is left as it was.
                If oSys.Passes.Item(i).Pump.Pressure.Value <> 0 Then
                    iPumpCoorSum = CInt(oSys.Passes.Item(i).Pump.pos.Height + oSys.Passes.Item(i).Pump.pos.Left_Renamed + oSys.Passes.Item(i).Pump.pos.Top + oSys.Passes.Item(i).Pump.pos.Width)
                    If iPumpCoorSum = 0 Then
                        With oSys.Passes.Item(i).Pump.pos
                            .Height = 0.3!
                            .Left_Renamed = 0.1!
                            .Top = 0.35!
                            .Width = 0.2!
                        End With
                    End If
                    frdSetCoordinate(oSys.Passes.Item(i).Pump, oRect)
                End If
                ' The default pass box sits 0.1 to the right of the pump's right edge, reading the
                ' pump's pos even when the pump was not placed above; an all-zero pump pos puts
                ' the pass at 0.1.
                If iCoorSum = 0 Then
                    With oSys.Passes.Item(i).pos
                        .Width = 0.3!
                        .Height = 0.5!
                        .Left_Renamed = 0.1 + oSys.Passes.Item(i).Pump.pos.Left_Renamed + oSys.Passes.Item(i).Pump.pos.Width
                        .Top = 0.1!
                    End With
                End If
                frdSetCoordinate(oSys.Passes.Item(i), oRect)
            End If
        Next
        'Setup the hydraulic inter stage
        For i = 1 To oSys.Convergences.Count
            ' In pass-only mode convergences are mapped through oRect, which after the pass loop
            ' still holds the last pass column, or the tank column if there are no passes.
            If blnPassOnly Then
                frdSetCoordinate(oSys.Convergences.Item(i), oRect)
            Else
                ' A convergence that feeds a pass and takes its second input from a divergence
                ' becomes a fixed-size widget 400 units left of the target pass, or 400 left of
                ' that pass's first stage when it has stages. Out_Destination_Idx is used as the
                ' pass's position in Passes, and the softener Coordinate must already be set
                ' above.
                If (oSys.Convergences.Item(i).Out_Destination_type = PASS_FEED) And ((oSys.Convergences.Item(i).Feed2_source_type = DIVERGENCE_OUTPUT1) Or (oSys.Convergences.Item(i).Feed2_source_type = DIVERGENCE_OUTPUT2)) Then
                    k = oSys.Convergences.Item(i).Out_Destination_Idx
                    With oSys.Convergences.Item(i).Coordinate
                        .Width = WIGET_WIDTH
                        .Height = WIGET_HEIGHT
                        ' Centers the widget on the softener: a softener at top 600 with height 90
                        ' gives 600 + (90 - 200) / 2 = 545.
                        .Top = oSys.Softener.Coordinate.Top + (oSys.Softener.Coordinate.Height - .Height) / 2
                        .Left_Renamed = oSys.Passes.Item(k).Coordinate.Left_Renamed - 400
                    End With

                    'Setting softener salt feed line
                    If oSys.Passes.Item(k).Stages.Count > 0 Then
                        oSys.Convergences.Item(i).Coordinate.Left_Renamed = oSys.Passes.Item(k).Stages.Item(CStr(1)).Coordinate.Left_Renamed - 400
                    End If

                ElseIf (oSys.Convergences.Item(i).Out_Destination_type = TANK_FEED) And ((oSys.Convergences.Item(i).Feed2_source_type = DIVERGENCE_OUTPUT1) Or (oSys.Convergences.Item(i).Feed2_source_type = DIVERGENCE_OUTPUT2)) Then

                    ' A convergence feeding a tank is placed the same way, but only when the pass
                    ' at Out_Destination_Idx has stages; otherwise its Coordinate is untouched.
                    k = oSys.Convergences.Item(i).Out_Destination_Idx
                    If oSys.Passes.Item(k).Stages.Count > 0 Then
                        With oSys.Convergences.Item(i).Coordinate
                            .Width = WIGET_WIDTH
                            .Height = WIGET_HEIGHT
                            .Top = oSys.Softener.Coordinate.Top + (oSys.Softener.Coordinate.Height - .Height) / 2
                            .Left_Renamed = oSys.Passes.Item(k).Coordinate.Left_Renamed - 400
                        End With
                    End If
                ElseIf (oSys.Convergences.Item(i).Out_Destination_type = SYSTEM_CONCENTRATE_OUTPUT) Then
                End If
            End If
        Next

        ' Setup divergence on system level first
        For i = 1 To oSys.Divergences.Count
            ' In pass-only mode divergences are mapped through the same leftover oRect as the
            ' convergences above.
            If blnPassOnly Then
                frdSetCoordinate(oSys.Divergences.Item(i), oRect)
            Else
                ' A divergence splitting a pass's concentrate toward a convergence is centered
                ' under the last stage of its source pass, 400 units below it, and skipped if that
                ' pass has no stages. Example: a stage at left 500, width 400, top 1000, height
                ' 600 puts the 200-wide widget at left 600, top 2000. Feed_source_Idx is used as
                ' the pass position, and the stage is fetched by number here.
                If oSys.Divergences.Item(i).Feed_source_type = PASS_CONCENTRATE_OUTPUT And ((oSys.Divergences.Item(i).Out1_Destination_type = CONVERGENCE_FEED2) Or (oSys.Divergences.Item(i).Out2_Destination_type = CONVERGENCE_FEED2)) Then
                    j = oSys.Divergences.Item(i).Feed_source_Idx
                    k = oSys.Passes.Item(j).Stages.Count
                    If k > 0 Then
                        With oSys.Divergences.Item(i).Coordinate
                            .Width = WIGET_WIDTH
                            .Height = WIGET_HEIGHT
                            s = oSys.Passes.Item(j).Stages.Item(k).Coordinate.Height
                            .Top = oSys.Passes.Item(j).Stages.Item(k).Coordinate.Top + oSys.Passes.Item(j).Stages.Item(k).Coordinate.Height + 400
                            .Left_Renamed = oSys.Passes.Item(j).Stages.Item(k).Coordinate.Left_Renamed + (oSys.Passes.Item(j).Stages.Item(k).Coordinate.Width - .Width) / 2
                        End With
                    End If
                End If
            End If
        Next
    End Sub
	
	''' <summary>
	''' Lays out a pass's stages across a W by H rectangle and then positions the convergence and
	''' divergence widgets around them. Each stage gets a slot 1/n of the width, n being the stage
	''' count but at least 2, and a box whose height is its width times ratio; tp shifts every
	''' stage's top as a fraction of H. Widgets are positioned from stage Coordinates and from other
	''' widgets' Coordinates, so they rely on stages, and on earlier widgets, being placed first
	''' within this loop.
	''' </summary>
	Public Sub SetPassCoordinates(ByRef oPass As cSystemPass, ByVal tp As Single, ByVal W As Single, ByVal H As Single, Optional ByVal l As Single = 0, Optional ByVal T As Single = 0)
        Dim j As Short
        Dim m As Short
        Dim i As Short
        Dim k As Short
        Dim n As Short
        Dim dVAR As Single
        Dim ratio As Single
        Dim lw As Single
        Dim wx As Single
        Dim ly As Single
        Dim yFrac As Single
        Dim wFrac As Single
        Dim oRect As Rect

        ' Nothing is laid out for a zero, negative or mixed-sign area, leaving PassRect and all
        ' stage positions as they were.
        If W * H <= 0 Then
            Exit Sub
        End If

        oRect.Width = W
        oRect.Left_Renamed = l
        oRect.Height = H
        oRect.Top = T

        ' Stage boxes are 1.5 times as tall as wide in a tall rectangle; in a wide one the factor
        ' shrinks with H / W, for example 1.5 * 1000 / 2000 = 0.75, so stages still fit
        ' vertically.
        If oRect.Height > oRect.Width Then
            ratio = 1.5!
        Else
            ratio = CSng(1.5 * oRect.Height / oRect.Width)
        End If


        wx = CSng(0.6 * oRect.Width)
        ly = wx * ratio

        oPass.PassRect.Width = oRect.Width
        oPass.PassRect.Height = oRect.Height


        ' l and T always position the stages through oRect, but PassRect's own Left and Top are
        ' only updated when they are positive.
        If oRect.Left_Renamed > 0 Then
            oPass.PassRect.Left_Renamed = oRect.Left_Renamed
        End If

        If oRect.Top > 0 Then
            oPass.PassRect.Top = oRect.Top
        End If

        ' With one stage n is still 2, so a single stage gets a half-width slot.
        n = oPass.Stages.Count
        If n <= 1 Then n = 2

        ' Per-stage slot size in absolute units; these values replace the ones computed from ratio
        ' above.
        ly = oRect.Height / n
        wx = oRect.Width / n
        For i = 1 To oPass.Stages.Count
            ' dVAR is both the vertical step between stages and the stage width as a share of its
            ' slot: 1 / stage count above three stages, 0.33 otherwise.
            If oPass.Stages.Count > 3 Then
                dVAR = CSng(1 / oPass.Stages.Count)
                lw = dVAR
            Else
                dVAR = 0.33!
                lw = dVAR
            End If
            'Set stage place
            yFrac = ((i - 1) * dVAR * ly) / oRect.Height
            ' Both fractions reduce to shares of the pass rectangle: yFrac = (i - 1) * dVAR / n
            ' and wFrac = lw / n. With two stages n = 2, so each stage is 0.165 wide and stage 2
            ' starts 0.165 lower than stage 1.
            wFrac = (lw * wx) / oRect.Width
            With oPass.Stages.Item(i).pos
                .Width = wFrac 'fraction 0# to 1#
                .Height = .Width * ratio
                'Set pump place first
                dVAR = oPass.Stages.Item(i).BoosterPump.pos.Left_Renamed + oPass.Stages.Item(i).BoosterPump.pos.Width
                ' The stage's left edge within its slot is the midpoint between the pump's right
                ' edge and a quarter of a slot. With an unplaced pump and n = 2 that is 0.0625, so
                ' stage 2 starts at 0.0625 + 0.5 = 0.5625 of the width.
                dVAR = dVAR + (((0.25 * wx) / oRect.Width) - dVAR) / 2
                .Left_Renamed = dVAR + (((i - 1) * wx) / oRect.Width)
                .Top = tp + yFrac
            End With

            ' Because pos height is width times ratio, frdSetCoordinate gives each stage an
            ' absolute height equal to its absolute width times ratio.
            frdSetCoordinate(oPass.Stages.Item(i), oRect)
            ' From the second stage on, convergences are matched against the current and previous
            ' stage; the whole convergence list is rescanned for each such stage, so a later
            ' stage's match overwrites an earlier one.
            If i > 1 Then
                'Setting Converg
                For j = 1 To oPass.Convergences.Count
                    ' A convergence mixing the permeates of stages i - 1 and i, matched by stage
                    ' ID, goes 400 units right of stage i and just above stage i - 1.
                    If (oPass.Convergences.Item(j).Feed1_source_type = STAGE_PERMEATE_OUTPUT) And (oPass.Convergences.Item(j).Feed2_source_type = STAGE_PERMEATE_OUTPUT) Then
                        'Feed flow
                        If (oPass.Convergences.Item(j).Feed1_source_Idx = oPass.Stages.Item(i - 1).ID) And (oPass.Convergences.Item(j).Feed2_source_Idx = oPass.Stages.Item(i).ID) Then
                            oPass.Convergences.Item(j).Coordinate.Width = WIGET_WIDTH
                            oPass.Convergences.Item(j).Coordinate.Height = WIGET_HEIGHT
                            oPass.Convergences.Item(j).Coordinate.Left_Renamed = oPass.Stages.Item(i).Coordinate.Left_Renamed + oPass.Stages.Item(i).Coordinate.Width + 400
                            oPass.Convergences.Item(j).Coordinate.Top = oPass.Stages.Item(i - 1).Coordinate.Top - oPass.Convergences.Item(j).Coordinate.Height
                        End If
                    ElseIf (oPass.Convergences.Item(j).Feed1_source_type = CONVERGENCE_OUTPUT) And (oPass.Convergences.Item(j).Feed2_source_type = STAGE_PERMEATE_OUTPUT) Then

                        'Setup recycle flow line
                        If oPass.Convergences.Item(j).Feed2_source_Idx = oPass.Stages.Item(i).ID Then
                            'Setting up the feed -> pump
                            oPass.Convergences.Item(j).Coordinate.Width = WIGET_WIDTH
                            oPass.Convergences.Item(j).Coordinate.Height = WIGET_HEIGHT
                            oPass.Convergences.Item(j).Coordinate.Left_Renamed = oPass.Stages.Item(i).Coordinate.Left_Renamed + oPass.Stages.Item(i).Coordinate.Width + 400
                            ' A convergence adding stage i's permeate to another convergence's
                            ' output sits right of stage i at the same height as that other
                            ' convergence, found by ID; that convergence must already have its
                            ' Coordinate, from an earlier stage or an earlier entry in this scan,
                            ' or its old Top is copied.
                            For k = 1 To oPass.Convergences.Count
                                If (oPass.Convergences.Item(k).ID = oPass.Convergences.Item(j).Feed1_source_Idx) Then
                                    oPass.Convergences.Item(j).Coordinate.Top = oPass.Convergences.Item(k).Coordinate.Top

                                    Exit For
                                End If
                            Next
                        End If
                    ElseIf (oPass.Convergences.Item(j).Out_Destination_type = STAGE_FEED) Then

                        ' A convergence feeding stage 1 is centered vertically on stage 1, 400
                        ' units to its left. For any other target stage it goes 600 units left of
                        ' that stage, level with the divergence at position Feed1_source_Idx when
                        ' its first input is DIVERGENCE_OUTPUT1, otherwise centered using stage
                        ' 1's height. Feed1_source_Idx is used as a position in Divergences, while
                        ' the stage branches compare against IDs.
                        If oPass.Convergences.Item(j).Out_Destination_Idx = 1 Then
                            'Setting up the feed -> pump
                            oPass.Convergences.Item(j).Coordinate.Width = WIGET_WIDTH
                            oPass.Convergences.Item(j).Coordinate.Height = WIGET_HEIGHT
                            m = oPass.Convergences.Item(j).Out_Destination_Idx
                            oPass.Convergences.Item(j).Coordinate.Left_Renamed = oPass.Stages.Item(m).Coordinate.Left_Renamed - 400
                            oPass.Convergences.Item(j).Coordinate.Top = oPass.Stages.Item(CShort(m)).Coordinate.Top + ((oPass.Stages.Item(CShort(1)).Coordinate.Height - WIGET_HEIGHT) / 2)
                        Else
                            oPass.Convergences.Item(j).Coordinate.Width = WIGET_WIDTH
                            oPass.Convergences.Item(j).Coordinate.Height = WIGET_HEIGHT
                            m = oPass.Convergences.Item(j).Out_Destination_Idx
                            oPass.Convergences.Item(j).Coordinate.Left_Renamed = oPass.Stages.Item(m).Coordinate.Left_Renamed - 600
                            If oPass.Convergences.Item(j).Feed1_source_type = DIVERGENCE_OUTPUT1 Then
                                oPass.Convergences.Item(j).Coordinate.Top = oPass.Divergences.Item(oPass.Convergences.Item(j).Feed1_source_Idx).Coordinate.Top
                            Else
                                oPass.Convergences.Item(j).Coordinate.Top = oPass.Stages.Item(CShort(m)).Coordinate.Top + ((oPass.Stages.Item(CShort(1)).Coordinate.Height - WIGET_HEIGHT) / 2)
                            End If
                        End If
                    End If
                Next

            ElseIf oPass.Stages.Count = 1 Then
                ' 1 stage unit system
                For j = 1 To oPass.Convergences.Count

                    If (oPass.Convergences.Item(j).Feed1_source_type = STAGE_PERMEATE_OUTPUT) And (oPass.Convergences.Item(j).Feed2_source_type = STAGE_PERMEATE_OUTPUT) Then
                        'Feed flow
                        If oPass.Stages.Count > 1 Then
                            If (oPass.Convergences.Item(j).Feed1_source_Idx = oPass.Stages.Item(i).ID) And (oPass.Convergences.Item(j).Feed2_source_Idx = oPass.Stages.Item(i + 1).ID) Then
                                oPass.Convergences.Item(j).Coordinate.Width = WIGET_WIDTH
                                oPass.Convergences.Item(j).Coordinate.Height = WIGET_HEIGHT
                                oPass.Convergences.Item(j).Coordinate.Left_Renamed = oPass.Stages.Item(i).Coordinate.Left_Renamed + oPass.Stages.Item(i).Coordinate.Width + 400
                                oPass.Convergences.Item(j).Coordinate.Top = oPass.Stages.Item(i).Coordinate.Top - oPass.Convergences.Item(j).Coordinate.Height
                            End If
                        End If
                    ElseIf (oPass.Convergences.Item(j).Feed1_source_type = CONVERGENCE_OUTPUT) And (oPass.Convergences.Item(j).Feed2_source_type = STAGE_PERMEATE_OUTPUT) Then
                        ' In a single-stage pass, a convergence adding this stage's permeate to
                        ' another convergence's output is placed right of the stage and level with
                        ' that convergence, and Exit For stops at the first such match.
                        If (oPass.Convergences.Item(j).Feed2_source_Idx = oPass.Stages.Item(i).ID) Then
                            'Setting up the feed -> pump
                            oPass.Convergences.Item(j).Coordinate.Width = WIGET_WIDTH
                            oPass.Convergences.Item(j).Coordinate.Height = WIGET_HEIGHT
                            oPass.Convergences.Item(j).Coordinate.Left_Renamed = oPass.Stages.Item(i).Coordinate.Left_Renamed + oPass.Stages.Item(i).Coordinate.Width + 400
                            For k = 1 To oPass.Convergences.Count
                                If (oPass.Convergences.Item(k).ID = oPass.Convergences.Item(j).Feed1_source_Idx) Then
                                    oPass.Convergences.Item(j).Coordinate.Top = oPass.Convergences.Item(k).Coordinate.Top

                                    Exit For
                                End If
                            Next
                            Exit For
                        End If
                    End If
                Next
            End If

            ' Divergence
            For j = 1 To oPass.Divergences.Count

                ' A divergence splitting stage i's concentrate is centered horizontally under that
                ' stage, its top half a widget height (100) below the stage's bottom edge.
                If (oPass.Divergences.Item(j).Feed_source_type = STAGE_CONCENTRATE_OUTPUT) And (oPass.Divergences.Item(j).Feed_source_Idx = oPass.Stages.Item(i).ID) Then
                    'Setting up feed -> recircle
                    oPass.Divergences.Item(j).Coordinate.Width = WIGET_WIDTH
                    oPass.Divergences.Item(j).Coordinate.Height = WIGET_HEIGHT

                    'Setting up X
                    oPass.Divergences.Item(j).Coordinate.Left_Renamed = oPass.Stages.Item(i).Coordinate.Left_Renamed + ((oPass.Stages.Item(i).Coordinate.Width - oPass.Divergences.Item(j).Coordinate.Width) / 2)
                    oPass.Divergences.Item(j).Coordinate.Top = oPass.Stages.Item(i).Coordinate.Top + oPass.Stages.Item(i).Coordinate.Height + (oPass.Divergences.Item(j).Coordinate.Height / 2)
                ElseIf (oPass.Divergences.Item(j).Feed_source_type = DIVERGENCE_OUTPUT1) Or (oPass.Divergences.Item(j).Feed_source_type = DIVERGENCE_OUTPUT2) Then

                    ' A divergence fed from another divergence is stacked exactly on its source,
                    ' looked up by position Feed_source_Idx rather than by ID; the source has to
                    ' come earlier in the list or be placed on an earlier stage, otherwise its old
                    ' Coordinate is copied.
                    oPass.Divergences.Item(j).Coordinate.Width = WIGET_WIDTH
                    oPass.Divergences.Item(j).Coordinate.Height = WIGET_HEIGHT
                    oPass.Divergences.Item(j).Coordinate.Left_Renamed = oPass.Divergences.Item(oPass.Divergences.Item(j).Feed_source_Idx).Coordinate.Left_Renamed
                    oPass.Divergences.Item(j).Coordinate.Top = oPass.Divergences.Item(oPass.Divergences.Item(j).Feed_source_Idx).Coordinate.Top
                End If
            Next

        Next

        ' After all stages are placed, a convergence mixing the pass feed with a divergence's
        ' second output goes 400 units left of stage "1", centered on it vertically. Such a
        ' convergence needs the pass to have a stage under key "1"; this sub has no error handler,
        ' so a failing lookup reaches the caller.
        For j = 1 To oPass.Convergences.Count

            If (oPass.Convergences.Item(j).Feed1_source_type = PASS_FEED) And (oPass.Convergences.Item(j).Feed2_source_type = DIVERGENCE_OUTPUT2) Then
                oPass.Convergences.Item(j).Coordinate.Width = WIGET_WIDTH
                oPass.Convergences.Item(j).Coordinate.Height = WIGET_HEIGHT
                oPass.Convergences.Item(j).Coordinate.Left_Renamed = oPass.Stages.Item(CStr(1)).Coordinate.Left_Renamed - 400
                oPass.Convergences.Item(j).Coordinate.Top = oPass.Stages.Item(CStr(1)).Coordinate.Top + ((oPass.Stages.Item(CStr(1)).Coordinate.Height - WIGET_HEIGHT) / 2)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Converts dblEntry from unit FromID to ToID of the given family. Equal indexes return the
    ''' value untouched; temperature uses the Celsius/Fahrenheit formulas, and every other family
    ''' returns dblEntry * to-factor / from-factor from priCV. Examples: 25 Celsius to index 2 gives
    ''' 77; 100 at pressure index 1 to index 2 gives 100 * 0.06894757 / 1 = 6.894757 with the
    ''' built-in factors, and back gives 100; a flow at index 1 to index 2 is multiplied by 1440.
    ''' </summary>
    Public Function ConvertUnit(ByVal ToID As Short, ByVal iUnitType As QtyType, ByVal dblEntry As Double, ByVal FromID As Short, ByVal sFrom As String) As Double
        Dim dblEntryFactor As Double
        Dim dblResultFactor As Double

        On Error GoTo errHandler
        If ToID = FromID Then
            ConvertUnit = dblEntry
            Exit Function
        End If

        Select Case iUnitType
            Case QtyType.TemperatureUnit 'temperature conversions are not linear so call is unique
                ' Any other temperature index pair, or a FromID outside 1 and 2, sets nothing and
                ' the function returns 0.
                Select Case FromID
                    Case 1 'Celsius
                        If ToID = 2 Then 'selected Fahrenheit
                            ConvertUnit = ((dblEntry * 9.0# / 5.0#) + 32.0#)
                        End If
                    Case 2 'selected Fahrenheit
                        If ToID = 1 Then 'selected Celsius
                            ConvertUnit = ((dblEntry - 32.0#) * 5.0# / 9.0#)
                        End If
                End Select
            Case Else
                ' A zero from-factor, which priCV returns for unknown indexes and for families it
                ' has no table for, leaves the result at 0 instead of dividing; a zero to-factor
                ' also gives 0.
                dblEntryFactor = priCV(iUnitType, FromID)
                dblResultFactor = priCV(iUnitType, ToID)
                If dblEntryFactor <> 0 Then
                    ConvertUnit = dblEntry * (dblResultFactor / dblEntryFactor)
                End If
        End Select
        Exit Function
' On an error the function logs it and returns whatever had been assigned, normally 0.
errHandler:
        EH.LogError(Err, "cRosaMain:ConvertUnit")
    End Function
    ''' <summary>
    ''' Returns the factor for unit index idx of family iTyp, or 0 when the family has no case here
    ''' or idx is out of range. Flow always uses the built-in table for indexes 1 to 4. Length and
    ''' area always read goLenUnit and goAreaUnit, while pressure, AValue and BValue read goPUnit,
    ''' goAVUnit and goBVUnit when those are set and fall back to built-in tables otherwise. Each
    ''' loop only checks that idx lies between 1 and Count before reading Item(idx), so those
    ''' collections must list units in Unit_Index order.
    ''' </summary>
    Private Function priCV(ByRef iTyp As cROSAMain.QtyType, ByRef idx As Short) As Double
        Dim i As Short
        Dim cTemp As Double
        Dim j As Short
        Dim k As Short
        Dim l As Short
        Dim L2 As Short

        Select Case iTyp
            ' Concentration, mass, volume and time have empty cases, so ConvertUnit returns 0 for
            ' conversions between different units in those families.
            Case QtyType.ConcentrationUnit
            Case QtyType.MassUnit
            Case QtyType.flowunit
                Select Case idx
                    Case 1
                        cTemp = 1.0#
                    Case 2
                        cTemp = 1440.0#
                    Case 3
                        cTemp = 0.2271247
                    Case 4
                        cTemp = 5.450993
                End Select
            Case QtyType.VolumeUnit
            Case QtyType.TimeUnit
            Case QtyType.LengthUnit
                For i = 1 To goLenUnit.Count
                    If idx = i Then
                        cTemp = goLenUnit.Item(idx).CV
                        Exit For
                    End If
                Next
            Case QtyType.PressureUnit
                'Pressure
                If Not goPUnit Is Nothing Then
                    For j = 1 To goPUnit.Count
                        If idx = j Then
                            cTemp = goPUnit.Item(idx).CV
                            Exit For
                        End If
                    Next
                Else
                    ' Built-in pressure factors, matching the table built by priGetPressureUnit.
                    Select Case idx
                        Case 1
                            cTemp = 1.0#
                        Case 2
                            cTemp = 0.06894757
                    End Select
                End If

            Case QtyType.AreaUnit                 'Area
                For k = 1 To goAreaUnit.Count
                    If idx = k Then
                        cTemp = goAreaUnit.Item(idx).CV
                        Exit For
                    End If
                Next

            Case QtyType.AValueUnit
                'AValue
                If Not goAVUnit Is Nothing Then
                    For l = 1 To goAVUnit.Count
                        If idx = l Then
                            cTemp = goAVUnit.Item(idx).CV
                            Exit For
                        End If
                    Next
                Else
                    ' AValue and BValue fallbacks use 1440 for index 2, the same factor as flow
                    ' index 2.
                    Select Case idx
                        Case 1
                            cTemp = 1.0#
                        Case 2
                            cTemp = 1440.0#
                    End Select
                End If
            Case QtyType.BValueUnit
                'BValue
                If Not goBVUnit Is Nothing Then
                    For L2 = 1 To goBVUnit.Count
                        If idx = L2 Then
                            cTemp = goBVUnit.Item(idx).CV
                            Exit For
                        End If
                    Next
                Else
                    Select Case idx
                        Case 1
                            cTemp = 1.0#
                        Case 2
                            cTemp = 1440.0#
                    End Select
                End If

        End Select
        priCV = cTemp
    End Function

    ''' <summary>
    ''' Fills oW.Impurities with one cSolute per qry_Component row in the XML configuration, keyed
    ''' by the component ID as text. Each field is copied only when its element has text, so blank
    ''' fields keep the new cSolute's defaults; Val reads a leading number and yields 0 for
    ''' non-numeric text, and CShort raises an error above 32767. A row lacking one of these child
    ''' elements makes SelectSingleNode return Nothing, which raises an error, stops loading at that
    ''' row and is logged, with earlier rows kept.
    ''' </summary>
    Public Sub GetWaterImpurityDataXML(ByRef oW As cWater, ByRef objConfigDB As Xml.XmlDocument)
        Dim objNode As Xml.XmlNode
        Dim objNodeList As Xml.XmlNodeList
        Dim objSolute As cSolute

        On Error GoTo errHandler

        If oW Is Nothing Then Exit Sub

        objNodeList = objConfigDB.SelectNodes("/dataroot/qry_Component")

        For Each objNode In objNodeList
            objSolute = New cSolute
            If objNode.SelectSingleNode("C_ID").InnerText <> "" Then
                objSolute.Component.ID = CShort(Val(objNode.SelectSingleNode("C_ID").InnerText))
            End If
            If objNode.SelectSingleNode("Long_Name").InnerText <> "" Then
                objSolute.Component.C_Name = objNode.SelectSingleNode("Long_Name").InnerText
            End If
            If objNode.SelectSingleNode("Short_Name").InnerText <> "" Then
                objSolute.Component.Short_Name = objNode.SelectSingleNode("Short_Name").InnerText
            End If
            If objNode.SelectSingleNode("Charge_Num").InnerText <> "" Then
                objSolute.Component.Charge = CShort(Val(objNode.SelectSingleNode("Charge_Num").InnerText))
            End If
            If objNode.SelectSingleNode("Diffusion_Const").InnerText <> "" Then
                objSolute.Component.DiffusionCnst = Val(objNode.SelectSingleNode("Diffusion_Const").InnerText)
            End If
            If objNode.SelectSingleNode("CaCO3_Eq_Factor").InnerText <> "" Then
                objSolute.CACO3_Factor = Val(objNode.SelectSingleNode("CaCO3_Eq_Factor").InnerText)
            End If
            If objNode.SelectSingleNode("Mass_WT").InnerText <> "" Then
                objSolute.Component.WM.Value = Val(objNode.SelectSingleNode("Mass_WT").InnerText)
            End If
            If objNode.SelectSingleNode("Mass_UNIT_Idx").InnerText <> "" Then
                objSolute.Component.WM.Unit_Index = CShort(Val(objNode.SelectSingleNode("Mass_UNIT_Idx").InnerText))
            End If
            If objNode.SelectSingleNode("Unit").InnerText <> "" Then
                objSolute.Component.WM.Unit = objNode.SelectSingleNode("Unit").InnerText
            End If
            If objNode.SelectSingleNode("Entered").InnerText <> "" Then
                objSolute.Component.DataEntry = CByte(Val(objNode.SelectSingleNode("Entered").InnerText))
            End If

            ' The key is CStr of the component ID, so two rows with the same C_ID produce the same
            ' key.
            oW.Impurities.Add(objSolute, CStr(objSolute.Component.ID), "cRosaMain:GetWaterImpurityDataXML")
        Next objNode
        Exit Sub

errHandler:
        EH.LogError(Err, "cRosaMain:GetWaterImpurityDataXML")
    End Sub

    ''' <summary>
    ''' Loads the same solute list from the XREF_LST_SOLUTES table over OleDb. Unlike the XML loader
    ''' it copies every column without checking for empty values and sets no WM.Unit, so a null
    ''' column makes its conversion raise an error, which is logged and ends the load at that row.
    ''' </summary>
    Public Sub GetWaterImpurityData(ByRef oW As cWater)
        Dim mySQL As String
        Dim cMyCmd As OleDb.OleDbCommand
        Dim cMyReader As OleDb.OleDbDataReader
        Dim objSolute As cSolute
        Dim goConnectDB As OleDb.OleDbConnection
        On Error GoTo errHandler

        If oW Is Nothing Then Exit Sub

        mySQL = "SELECT * FROM XREF_LST_SOLUTES"
        clsAppDB.GetConnection(goConnectDB)
        cMyCmd = New OleDb.OleDbCommand(mySQL, goConnectDB)
        cMyReader = cMyCmd.ExecuteReader
        Do While cMyReader.Read
            objSolute = New cSolute
            objSolute.Component.ID = CShort(cMyReader.Item("C_ID"))
            objSolute.Component.C_Name = CStr(cMyReader.Item("Long_Name"))
            objSolute.Component.Short_Name = CStr(cMyReader.Item("Short_Name"))
            objSolute.Component.Charge = CShort(cMyReader.Item("Charge_Num"))
            objSolute.Component.DiffusionCnst = CDbl(cMyReader.Item("Diffusion_Const"))
            objSolute.CACO3_Factor = CDbl(cMyReader.Item("CaCO3_Eq_Factor"))
            objSolute.Component.WM.Value = CDbl(cMyReader.Item("Mass_WT"))
            objSolute.Component.WM.Unit_Index = CShort(cMyReader.Item("Mass_UNIT_Idx"))
            objSolute.Component.DataEntry = CByte(cMyReader.Item("Entered"))
            oW.Impurities.Add(objSolute, CStr(objSolute.Component.ID), "cRosaMain:GetWaterImpurityDataXML")
        Loop
        ' Reader, command and connection are released in that order once all rows are read.
        cMyReader.Close()
        cMyCmd.Dispose()
        goConnectDB.Close()
        Exit Sub
errHandler:
        EH.LogError(Err, "cRosaMain:GetWaterImpurityData")
    End Sub

    ''' <summary>
    ''' Trims sEntry and swaps quote characters in one direction only: if it contains any
    ''' apostrophe, every apostrophe becomes a backtick; otherwise every backtick becomes an
    ''' apostrophe. Example: " a'b " becomes "a`b", and applying it again gives "a'b"; a string
    ''' holding both characters only has its apostrophes changed.
    ''' </summary>
    Private Function priReplaceChar4Q(ByVal sEntry As String) As String
        sEntry = Trim(sEntry)
        If InStr(1, sEntry, "'") > 0 Then
            priReplaceChar4Q = Replace(sEntry, "'", "`")
        ElseIf InStr(1, sEntry, "`") > 0 Then
            priReplaceChar4Q = Replace(sEntry, "`", "'")
        Else
            priReplaceChar4Q = sEntry
        End If
    End Function

    ''' <summary>
    ''' Returns, as a String in an Object, nine product fields joined by semicolons, for example
    ''' "a;b;c;d;;;;;" when only four are known. prodName is matched against goElementProd without
    ''' regard to case or surrounding spaces; the first match with at least one Desc supplies up to
    ''' nine fields by position, and later Descs are ignored. If no entry matches, or the match has
    ''' no Descs, a built-in table keyed by upper-cased name fills only the first four fields, and
    ''' unknown names give eight bare semicolons.
    ''' </summary>
    Public Function getProdSpec(ByVal prodName As String) As Object
        Dim ELProduct As Short
        Dim bElp As Boolean
        Dim desc As Short
        Dim fp As String
        Dim po As String
        Dim saltR As String
        Dim sa As String
        Dim afp As String
        Dim fpm As String
        Dim rr As String
        Dim pm As String
        Dim pu As String
        Dim satt() As String

        For ELProduct = 1 To goElementProd.Count
            If UCase(Trim(goElementProd.Item(ELProduct).RName)) = UCase(Trim(prodName)) Then
                bElp = (goElementProd.Item(ELProduct).Descs.Count > 0)
                For desc = 1 To goElementProd.Item(ELProduct).Descs.Count
                    ' Desc position decides the slot: 1 to 9 map to po, saltR, afp, fp, sa, fpm,
                    ' pm, rr and pu, the same order in which they are joined below.
                    Select Case desc
                        Case 1
                            po = goElementProd.Item(ELProduct).Descs.Item(desc)
                        Case 2
                            saltR = goElementProd.Item(ELProduct).Descs.Item(desc)
                        Case 3
                            afp = goElementProd.Item(ELProduct).Descs.Item(desc)
                        Case 4
                            fp = goElementProd.Item(ELProduct).Descs.Item(desc)
                        Case 5
                            sa = goElementProd.Item(ELProduct).Descs.Item(desc)
                        Case 6
                            fpm = goElementProd.Item(ELProduct).Descs.Item(desc)
                        Case 7
                            pm = goElementProd.Item(ELProduct).Descs.Item(desc)
                        Case 8
                            rr = goElementProd.Item(ELProduct).Descs.Item(desc)
                        Case 9
                            pu = goElementProd.Item(ELProduct).Descs.Item(desc)
                    End Select
                Next
                Exit For
            End If
        Next
        If Not bElp Then
            ' The built-in values are display text returned exactly as written; names must match
            ' after trimming and upper-casing, and several aliases share one entry.
            Select Case UCase(Trim(prodName))
                Case "TW30-2540", "BW30-2540"
                    po = "750 (2.8)"
                    saltR = "99.5"
                    afp = "225 (15.5)"
                    fp = "28 (2.6)"
                Case "TW30-4040", "BW30-4040"
                    po = "2,200 (8.3)"
                    saltR = "99.5"
                    afp = "225 (15.5)"
                    fp = "82 (7.6)"
                Case "BW30-365", "BW30-365 FR", "BW30-365 FR1", "BW30-365 FR2"
                    po = "9,500 (36)"
                    saltR = "99.5"
                    afp = "225 (15.5)"
                    fp = "365 (33.9)"
                Case "BW30-330"
                    po = "7,500 (28.4)"
                    saltR = "99.5"
                    afp = "225 (15.5)"
                    fp = "330 (30.7)"
                Case "BW30-400"
                    po = "10,500 (39.7)"
                    saltR = "99.5"
                    afp = "225 (15.5)"
                    fp = "400 (37.2)"
                Case "RO-4040-FF"
                    po = "2,400 (9.1)"
                    saltR = "99.5"
                    afp = "225 (15.5)"
                    fp = "90 (8.4)"
                Case "RO-390-FF"
                    po = "10,800 (9.1)"
                    saltR = "99.5"
                    afp = "225 (15.5)"
                    fp = "390 (36.2)"
                Case "BW30LE-4040"
                    po = "2,000 (7.8)"
                    saltR = "99.0"
                    afp = "150 (10.3)"
                    fp = "82 (7.6)"
                Case "TW30HP-4641"
                    po = "3,800 (14.4)"
                    saltR = "99.0"
                    afp = "225 (15.5)"
                    fp = "110 (10.2)"
                Case "BW30LE-440"
                    po = "11,500 (44)"
                    saltR = "99.0"
                    afp = "150 (10.3)"
                    fp = "440 (40.9)"
                Case "XLE-2540"
                    po = "770 (2.9)"
                    saltR = "99.0"
                    afp = "100 (6.9)"
                    fp = "28 (2.6)"
                Case "XLE-4021"
                    po = "1,000 (3.8)"
                    saltR = "99.0"
                    afp = "100 (6.9)"
                    fp = "36 (3.3)"
                Case "XLE-4040"
                    po = "2,400 (9.1)"
                    saltR = "99.0"
                    afp = "100 (6.9)"
                    fp = "82 (7.6)"
                Case "XLE-440"
                    po = "14,500 (54.9)"
                    saltR = "99.0"
                    afp = "125 (8.6)"
                    fp = "440 (40.9)"
                Case "SW30-2540"
                    po = "540 (2.0)"
                    saltR = "99.4"
                    afp = "800 (55.2)"
                    fp = "29.5 (2.7)"
                Case "SW30-4040"
                    po = "1,500 (5.7)"
                    saltR = "99.4"
                    afp = "800 (55.2)"
                    fp = "80 (7.4)"

                Case "SW30HR-380"
                    po = "6,000 (23)"
                    saltR = "99.6"
                    afp = "800 (55.2)"
                    fp = "380 (35.3)"
                Case "SW30HR-320"
                    po = "5,000 (18.9)"
                    saltR = "99.6"
                    afp = "800 (55.2)"
                    fp = "320 (27.7)"
                Case "SW30-380"
                    po = "8,000 (30.3)"
                    saltR = "99.3"
                    afp = "800 (55.2)"
                    fp = "380 (35.3)"

                Case "NF200-2540"
                    po = "460 (1.7)"
                    saltR = "97.0"
                    afp = "70 (4.8)"
                    fp = "28 (2.6)"
                Case "NF200-4040"
                    po = "1,350 (5.1)"
                    saltR = "97.0"
                    afp = "70 (4.8)"
                    fp = "82 (7.6)"
                Case "NF200-400"
                    po = "6,800 (25.7)"
                    saltR = "97.0"
                    afp = "70 (4.8)"
                    fp = "400 (37.2)"
                Case "NF270-2540"
                    po = "850 (3.2)"
                    saltR = "97.0"
                    afp = "70 (4.8)"
                    fp = "28 (2.6)"
                Case "NF270-4040"
                    po = "2,500 (9.5)"
                    saltR = "97.0"
                    afp = "70 (4.8)"
                    fp = "82 (7.6)"
                Case "NF270-400"
                    po = "12,500 (47)"
                    saltR = "97.0"
                    afp = "70 (4.8)"
                    fp = "400 (37.2)"
                Case "NF90-2540"
                    po = "700 (2.6)"
                    saltR = "97.0"
                    afp = "70 (4.8)"
                    fp = "28 (2.6)"
                Case "NF90-4040"
                    po = "1,850 (7.0)"
                    saltR = "97.0"
                    afp = "70 (4.8)"
                    fp = "82 (7.6)"
                Case "NF90-400"
                    po = "10,300 (39)"
                    saltR = "97.0"
                    afp = "70 (4.8)"
                    fp = "400 (37.2)"

                Case "HSRO-4040-FF"
                    po = "1,900 (7.2)"
                    saltR = "99.5"
                    afp = "225 (15.5)"
                    fp = "90 (8.4)"
                Case "HSRO-390-FF"
                    po = "9,000 (34)"
                    saltR = "99.5"
                    afp = "225 (15.5)"
                    fp = "390 (36.2)"
            End Select
        End If
        ' String.Concat treats unset fields as empty strings, so the result always has eight
        ' separators and callers can split it by position.
        satt = New String() {po, ";", saltR, ";", afp, ";", fp, ";", sa, ";", fpm, ";", pm, ";", rr, ";", pu}
        getProdSpec = String.Concat(satt)
    End Function

    ''' <summary>
    ''' Copies only the unit index and label of flow, pressure, temperature and TDS from oSrc to
    ''' oTarget; the numeric values are not converted, so this is right only when oTarget's values
    ''' are already in oSrc's units.
    ''' </summary>
    Private Sub priAssignStreamUnit(ByRef oTarget As cWater, ByRef oSrc As cWater)
        oTarget.Flow.Unit_Index = oSrc.Flow.Unit_Index
        oTarget.Flow.Unit = oSrc.Flow.Unit
        oTarget.Pressure.Unit_Index = oSrc.Pressure.Unit_Index
        oTarget.Pressure.Unit = oSrc.Pressure.Unit

        oTarget.Temperature.Unit_Index = oSrc.Temperature.Unit_Index
        oTarget.Temperature.Unit = oSrc.Temperature.Unit
        oTarget.TDS.Unit_Index = oSrc.TDS.Unit_Index
        oTarget.TDS.Unit = oSrc.TDS.Unit
    End Sub

    ''' <summary>
    ''' Stamps the units of the reference stream oW on the whole project without touching any value:
    ''' streams get flow, pressure, temperature and TDS units; acid and side-feed dosing amounts
    ''' take the TDS unit; pump, exit, back, booster and plumbing pressures take the pressure unit;
    ''' pump set points and RecircleStream flows take the flow unit. It covers the adjusted and
    ''' rejected feeds, WaterFeeds, system, pass, stage, vessel "1" and element streams; WaterFed
    ''' and the convergence and divergence streams are not visited here.
    ''' </summary>
    Public Sub AssignStreamUnit2Proj(ByRef oP As cROSAProjItem, ByRef oW As cWater)
        Dim j As Short
        Dim k As Short
        Dim l As Short
        Dim m As Short
        Dim oe As cElement
        Dim intElemN As Short
        Dim opv As cPV
        Dim o3 As cStage
        Dim intStageN As Short
        Dim oPass As cSystemPass
        Dim intpassN As Short
        Dim o2 As cROSASys
        Dim i1 As Short
        Dim oW2 As colStream
        Dim [iN] As Short
        Dim i As Short

        On Error GoTo errHandler

        ' The acid amount is labeled with the TDS unit, the same unit the side-feed dosing amounts
        ' get below.
        oP.AcidAdded.Unit_Index = oW.TDS.Unit_Index
        oP.AcidAdded.Unit = oW.TDS.Unit

        priAssignStreamUnit(oP.Fed_Adjusted, oW)
        priAssignStreamUnit(oP.Fed_Rejected, oW)

        [iN] = oP.WaterFeeds.Count
        For i = 1 To [iN]
            priAssignStreamUnit(oP.WaterFeeds.Item(i), oW)
        Next

        o2 = oP.RO_System
        priAssignStreamUnit(o2.feed_stream, oW)
        priAssignStreamUnit(o2.permeate_stream, oW)
        priAssignStreamUnit(o2.Concentrate_Stream, oW)

        ' Passes are indexed by number and stages by CStr(j), as in ReCalcProjOnConvUnit.
        For i = 1 To oP.RO_System.Passes.Count

            priAssignStreamUnit(oP.RO_System.Passes.Item(i).feed_stream, oW)
            priAssignStreamUnit(oP.RO_System.Passes.Item(i).permeate_stream, oW)
            priAssignStreamUnit(oP.RO_System.Passes.Item(i).Concentrate_Stream, oW)
            'Unit Set need to apply to this side stream
            oP.RO_System.Passes.Item(i).SideFeed.Dosing_Amt.Unit_Index = oW.TDS.Unit_Index
            oP.RO_System.Passes.Item(i).SideFeed.Dosing_Amt.Unit = oW.TDS.Unit
            oP.RO_System.Passes.Item(i).Pump.Pressure.Unit_Index = oW.Pressure.Unit_Index
            oP.RO_System.Passes.Item(i).Pump.Pressure.Unit = oW.Pressure.Unit
            oP.RO_System.Passes.Item(i).ExitPressure.Unit_Index = oW.Pressure.Unit_Index
            oP.RO_System.Passes.Item(i).ExitPressure.Unit = oW.Pressure.Unit
            oP.RO_System.Passes.Item(i).Pump.Set_Point.Unit_Index = oW.Flow.Unit_Index
            oP.RO_System.Passes.Item(i).Pump.Set_Point.Unit = oW.Flow.Unit

            For j = 1 To oP.RO_System.Passes.Item(i).Stages.Count
                oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).BackPressure.Unit_Index = oW.Pressure.Unit_Index
                oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).BackPressure.Unit = oW.Pressure.Unit
                oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).BoosterPump.Pressure.Unit_Index = oW.Pressure.Unit_Index
                oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).BoosterPump.Pressure.Unit = oW.Pressure.Unit
                oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressDropInPlumbing.Unit_Index = oW.Pressure.Unit_Index
                oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressDropInPlumbing.Unit = oW.Pressure.Unit

                oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).RecircleStream.Flow.Unit_Index = oW.Flow.Unit_Index
                oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).RecircleStream.Flow.Unit = oW.Flow.Unit

                priAssignStreamUnit(oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).feed_stream, oW)
                priAssignStreamUnit(oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).permeate_stream, oW)
                priAssignStreamUnit(oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).Concentrate_Stream, oW)

                priAssignStreamUnit(oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressureVessels.Item(CStr(1)).feed_stream, oW)
                priAssignStreamUnit(oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressureVessels.Item(CStr(1)).permeate_stream, oW)
                priAssignStreamUnit(oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressureVessels.Item(CStr(1)).Concentrate_Stream, oW)
                For k = 1 To oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressureVessels.Item(CStr(1)).Elements.Count
                    priAssignStreamUnit(oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressureVessels.Item(CStr(1)).Elements.Item(k).feed_stream, oW)
                    priAssignStreamUnit(oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressureVessels.Item(CStr(1)).Elements.Item(k).permeate_stream, oW)
                    priAssignStreamUnit(oP.RO_System.Passes.Item(i).Stages.Item(CStr(j)).PressureVessels.Item(CStr(1)).Elements.Item(k).Concentrate_Stream, oW)
                Next
            Next


        Next

        Exit Sub
' An error is logged and ends the walk, so objects not yet reached keep their old labels.
errHandler:
        EH.LogError(Err, "cRosaMain:AssignStreamUnit2Proj")
    End Sub

    ''' <summary>
    ''' Returns the PassNum of the pass whose ID equals ID, scanning in order and stopping at the
    ''' first match; returns 0 when oPasses is Nothing or no pass has that ID.
    ''' </summary>
    Public Function GetPassNum(ByRef oPasses As colSysPasses, ByVal ID As Integer) As Integer
        Dim i As Short

        If oPasses Is Nothing = False Then
            For i = 1 To oPasses.Count
                If oPasses.Item(i).ID = ID Then
                    GetPassNum = oPasses.Item(i).PassNum
                    Exit For
                End If
            Next
        End If


    End Function

    ''' <summary>
    ''' Returns the RName of the first entry whose ID equals idx, or Nothing when o is Nothing or no
    ''' entry matches.
    ''' </summary>
    Public Function GetDescName(ByRef o As colDesc, ByVal idx As Short) As String
        Dim i As Short
        If Not o Is Nothing Then
            For i = 1 To o.Count
                If o.Item(i).ID = idx Then
                    GetDescName = o.Item(i).RName
                    Exit For
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Looks up DName without regard to case or surrounding spaces and returns its ID; when absent,
    ''' adds a new entry to oEles with ID one above the current largest and RName set to DName
    ''' exactly as passed, so a lookup can grow the collection. Example: IDs 1, 3 and 7 with no
    ''' match add an entry with ID 8 and return 8. Returns 0 when oEles is Nothing.
    ''' </summary>
    Public Function GetDescID(ByRef oEles As colDesc, ByVal DName As String) As Integer
        Dim blnFound As Boolean
        Dim i As Short
        Dim desc As cDesc

        If Not oEles Is Nothing Then
            For i = 1 To oEles.Count
                If UCase(Trim(oEles.Item(i).RName)) = UCase(Trim(DName)) Then
                    blnFound = True
                    GetDescID = oEles.Item(i).ID
                    Exit For
                End If
            Next

            If blnFound = False Then
                desc = oEles.Desc  'get empty one
                desc.ID = priGetMaxID(oEles) + 1
                desc.RName = DName
                GetDescID = desc.ID
                oEles.Add(desc, "")
            End If
        End If
    End Function


    ''' <summary>
    ''' Largest ID in o, read late-bound through o(i).ID, so any 1-based collection whose items have
    ''' an ID works. The result starts at 0, so an empty or Nothing collection, or one holding only
    ''' negative IDs, returns 0; IDs 1, 3 and 7 return 7.
    ''' </summary>
    Private Function priGetMaxID(ByRef o As Object) As Integer
        Dim i As Short

        If Not o Is Nothing Then
            For i = 1 To o.Count
                If (priGetMaxID < o(i).ID) Then
                    priGetMaxID = o(i).ID
                End If

            Next

        End If
    End Function

    ''' <summary>
    ''' Returns the Recovery value of the first guideline row for water type WID, from the soft-cone
    ''' table when idx is nonzero and the plain table when it is 0. Example: idx = 0 and WID = 3
    ''' select /dataroot/qry_GuideLine_Recovery[Water_Type = '3']. With no matching row, or when the
    ''' text cannot be read as a number, the result is 0, the latter case also being logged. CDbl
    ''' parses with the current culture, unlike the Val calls used elsewhere in this class.
    ''' </summary>
    Public Function GetEleRecoveryLimitXML(ByVal idx As Short, ByVal WID As Short, ByRef objConfigDB As Xml.XmlDocument, ByVal sFrom As String) As Double
        Dim objNodeList As Xml.XmlNodeList
        Dim xPath As String

        On Error GoTo errHandler

        xPath = "/dataroot/"

        ' Under Option Strict Off the Short idx is tested as a Boolean, so any nonzero value
        ' counts as true.
        If idx Then
            'Soft Cone
            xPath &= "qry_GuideLine_SCRecovery["
        Else
            xPath &= "qry_GuideLine_Recovery["
        End If
        xPath = xPath & "Water_Type = '" & CStr(WID) & "']"

        objNodeList = objConfigDB.SelectNodes(xPath)

        If objNodeList.Count > 0 Then
            ' Only the first matching row is read, even if the table holds several for the same
            ' water type.
            Return CDbl(objNodeList.Item(0).SelectSingleNode("Recovery").InnerText)
        End If

        Exit Function
errHandler:
        EH.LogError(Err, "cRosaMain:GetEleRecoveryLimitXML")
    End Function

    ''' <summary>
    ''' Builds a colQty from the XML table that matches oTy. For unit families each row supplies ID
    ''' and Unit_Index from UnitIndex, the label from Unit and the factor CV from Convertion; for
    ''' PressureLimit each row supplies ID from Prod_Idx, Unit_Index from Pressure_Unit_Idx, Unit,
    ''' and the limit itself in Value from Feed_Pressure. The collection is created before reading,
    ''' so an error midway is logged and the rows added so far are returned.
    ''' </summary>
    Public Function GetQtyDataXML(ByVal oTy As QtyType, ByRef objConfigDB As Xml.XmlDocument) As colQty
        Dim objQty As cQty
        Dim tblName As String
        Dim objNode As Xml.XmlNode
        Dim objNodeList As Xml.XmlNodeList

        On Error GoTo errHandler

        GetQtyDataXML = New colQty

        Select Case oTy
            Case QtyType.ConcentrationUnit
                tblName = "XREF_CONCENTRATION_UNIT"
            Case QtyType.TemperatureUnit
                tblName = "XREF_TEMP_UNIT"

            Case QtyType.MassUnit
                tblName = "XREF_MASS_UNIT"

            Case QtyType.flowunit
                tblName = "XREF_FLOWRATE_UNIT"

            Case QtyType.VolumeUnit
                tblName = "XREF_VOLUME_UNIT"

            Case QtyType.TimeUnit
                tblName = "XREF_TIME_UNIT"

            Case QtyType.LengthUnit
                tblName = "XREF_LEN_UNIT"

            Case QtyType.PressureUnit
                tblName = "XREF_PRESSURE_UNIT"

            Case QtyType.AreaUnit
                tblName = "XREF_AREA_UNIT"

            Case QtyType.AValueUnit
                tblName = "XREF_AV_UNIT"
            Case QtyType.BValueUnit
                tblName = "XREF_BV_UNIT"
            Case QtyType.PowerUnit
                tblName = "XREF_POWER_UNIT"
            Case QtyType.SpecificEnergyUnit
                tblName = "XREF_SPECIFICENERGY_UNIT"
            Case QtyType.PressureLimit
                tblName = "qry_GuideLine_Pressure"
        End Select


        ' Every row element of the chosen table is selected; a table with no rows yields an empty
        ' colQty rather than Nothing.
        objNodeList = objConfigDB.SelectNodes("/dataroot/" & tblName)

        For Each objNode In objNodeList
            objQty = New cQty
            If oTy <> QtyType.PressureLimit Then
                ' UnitIndex is read without an empty check, so a blank value becomes 0 through
                ' Val.
                objQty.ID = Val(objNode.SelectSingleNode("UnitIndex").InnerText)
                objQty.Unit_Index = CShort(Val(objNode.SelectSingleNode("UnitIndex").InnerText))

                If objNode.SelectSingleNode("Unit").InnerText <> "" Then
                    objQty.Unit = objNode.SelectSingleNode("Unit").InnerText
                    ' Exact-case text matches only: plain digits in these labels are turned into
                    ' superscript characters for display, and any other spelling is kept as read.
                    If objQty.Unit = "m3/h" Then
                        objQty.Unit = "m³/h"
                    End If
                    If objQty.Unit = "m3/d" Then
                        objQty.Unit = "m³/d"
                    End If
                    If objQty.Unit = "kwh/m3" Then
                        objQty.Unit = "kwh/m³"
                    End If
                    If objQty.Unit = "ft2" Then
                        objQty.Unit = "ft²"
                    End If
                    If objQty.Unit = "M2" Then
                        objQty.Unit = "M²"
                    End If
                End If

                If objNode.SelectSingleNode("Convertion").InnerText <> "" Then
                    objQty.CV = Val(objNode.SelectSingleNode("Convertion").InnerText)
                End If
            Else
                If objNode.SelectSingleNode("Prod_Idx").InnerText <> "" Then
                    objQty.ID = Val(objNode.SelectSingleNode("Prod_Idx").InnerText)
                End If

                If objNode.SelectSingleNode("Pressure_Unit_Idx").InnerText <> "" Then
                    objQty.Unit_Index = CShort(Val(objNode.SelectSingleNode("Pressure_Unit_Idx").InnerText))
                End If

                If objNode.SelectSingleNode("Unit").InnerText <> "" Then
                    objQty.Unit = objNode.SelectSingleNode("Unit").InnerText
                End If

                If objNode.SelectSingleNode("Feed_Pressure").InnerText <> "" Then
                    objQty.Value = Val(objNode.SelectSingleNode("Feed_Pressure").InnerText)
                End If
            End If

            GetQtyDataXML.Add(objQty, "")
        Next objNode

        Exit Function
errHandler:
        EH.LogError(Err, "cRosaMain:GetQtyDataXML")
    End Function

    ''' <summary>
    ''' Built-in single-entry AValue unit list. Like the other built-in tables below, index 1 has
    ''' factor 1.0, ID equals Unit_Index, and entries are added in index order, so a lookup by
    ''' position, as priCV does on its unit collections, finds the right factor.
    ''' </summary>
    Private Function priGetAValUnit() As colQty
        Dim objQty As cQty
        priGetAValUnit = New colQty

        With priGetAValUnit
            objQty = .Qty
            objQty.ID = 1
            objQty.Unit = "gfd/psig"
            objQty.Unit_Index = 1
            objQty.CV = 1.0#
            .Add(objQty, "")
        End With
    End Function

    ''' <summary>
    ''' Built-in single-entry BValue unit list with factor 1.0.
    ''' </summary>
    Private Function priGetBValUnit() As colQty
        Dim objQty As cQty
        priGetBValUnit = New colQty

        With priGetBValUnit
            objQty = .Qty
            objQty.ID = 1
            objQty.Unit = "gfd"
            objQty.Unit_Index = 1
            objQty.CV = 1.0#
            .Add(objQty, "")
        End With

    End Function
    ''' <summary>
    ''' Built-in area units; their labels keep plain digits, which GetQtyDataXML turns into
    ''' superscripts for rows read from XML but this list does not.
    ''' </summary>
    Private Function priGetAreaUnit() As colQty
        Dim objQty As cQty
        priGetAreaUnit = New colQty

        With priGetAreaUnit
            objQty = .Qty
            objQty.ID = 1
            objQty.Unit = "ft2"
            objQty.Unit_Index = 1
            objQty.CV = 1.0#
            .Add(objQty, "")
            objQty = .Qty
            objQty.ID = 2
            objQty.Unit = "M2"
            objQty.Unit_Index = 2
            objQty.CV = 10.7639
            .Add(objQty, "")
        End With

    End Function

    ''' <summary>
    ''' Built-in pressure units whose second factor equals priCV's fallback for index 2, so both
    ''' routes give the same conversion.
    ''' </summary>
    Private Function priGetPressureUnit() As colQty
        Dim objQty As cQty
        priGetPressureUnit = New colQty

        With priGetPressureUnit
            objQty = .Qty
            objQty.ID = 1
            objQty.Unit = "psig"
            objQty.Unit_Index = 1
            objQty.CV = 1.0#
            .Add(objQty, "")
            objQty = .Qty
            objQty.ID = 2
            objQty.Unit = "bar"
            objQty.Unit_Index = 2
            objQty.CV = 0.06894757 'PSI/bar
            .Add(objQty, "")
        End With
    End Function

    ''' <summary>
    ''' Built-in length units; the third factor is a hundred times smaller than the second and the
    ''' fourth ten times smaller than the third, following the ratios in their comments.
    ''' </summary>
    Private Function priGetLenUnit() As colQty
        Dim objQty As cQty
        priGetLenUnit = New colQty

        With priGetLenUnit
            objQty = .Qty
            objQty.ID = 1
            objQty.Unit = "ft"
            objQty.Unit_Index = 1
            objQty.CV = 1.0#
            .Add(objQty, "")
            objQty = .Qty
            objQty.ID = 2
            objQty.Unit = "m"
            objQty.Unit_Index = 2
            objQty.CV = 3.281 'ft /m
            .Add(objQty, "")
            objQty = .Qty
            objQty.ID = 3
            objQty.Unit = "cm"
            objQty.Unit_Index = 3
            objQty.CV = 0.03281 'ft/cm
            .Add(objQty, "")
            objQty = .Qty
            objQty.ID = 4
            objQty.Unit = "mm"
            objQty.Unit_Index = 4
            objQty.CV = 0.003281  'ft/mm
            .Add(objQty, "")
        End With
    End Function

    ''' <summary>
    ''' Built-in time units whose factors count seconds per unit, for example 604800 = 7 * 86400 for
    ''' index 5.
    ''' </summary>
    Private Function priGetTimeUnit() As colQty
        Dim objQty As cQty
        priGetTimeUnit = New colQty

        With priGetTimeUnit
            objQty = .Qty
            objQty.ID = 1
            objQty.Unit = "Second"
            objQty.Unit_Index = 1
            objQty.CV = 1.0#
            .Add(objQty, "")
            objQty = .Qty
            objQty.ID = 2
            objQty.Unit = "Minute"
            objQty.Unit_Index = 2
            objQty.CV = 60.0# 'second -> minute
            .Add(objQty, "")
            objQty = .Qty
            objQty.ID = 3
            objQty.Unit = "Hour"
            objQty.Unit_Index = 3
            objQty.CV = 3600.0# 'second -> hour
            .Add(objQty, "")
            objQty = .Qty
            objQty.ID = 4
            objQty.Unit = "Day"
            objQty.Unit_Index = 4
            objQty.CV = 86400.0#  'second -> day
            .Add(objQty, "")
            objQty = .Qty
            objQty.ID = 5
            objQty.Unit = "Week"
            objQty.Unit_Index = 5
            objQty.CV = 604800 'second -> week
            .Add(objQty, "")
        End With
    End Function

    ''' <summary>
    ''' Built-in volume units with index 1 as the base of factor 1.0.
    ''' </summary>
    Private Function priGetVolumeUnit() As colQty
        Dim objQty As cQty
        priGetVolumeUnit = New colQty

        With priGetVolumeUnit
            objQty = .Qty
            objQty.ID = 1
            objQty.Unit = "ft³"
            objQty.Unit_Index = 1
            objQty.CV = 1.0#
            .Add(objQty, "")
            objQty = .Qty
            objQty.ID = 2
            objQty.Unit = "M³"
            objQty.Unit_Index = 2
            objQty.CV = 0.0283117
            .Add(objQty, "")
        End With
    End Function

    ''' <summary>
    ''' Returns one cDesc per product guideline row for water type Water_Idx, taken from the
    ''' soft-cone table when iSC is nonzero. Each gets ID from Prod_Idx, RName from ProductName and
    ''' three Descs for feed, permeate and concentrate flow, each written as "value;flow unit
    ''' index;unit" or "0" when the value is blank. Example: Feed_Flow 5, Flow_Unit_Idx 2 and Unit X
    ''' give "5;2;X".
    ''' </summary>
    Public Function GetProdGuideXML(ByVal Water_Idx As Short, ByVal iSC As Short, ByRef goConfigDB As Xml.XmlDocument) As colDesc
        Dim objDesc As cDesc
        Dim xPath As String
        Dim objNodeList As Xml.XmlNodeList
        Dim objNode As Xml.XmlNode
        Dim objValue As Object
        Dim strFeedFlow As String

        On Error GoTo errHandler

        'Get Guide data by selected RO Water type first
        xPath = "/dataroot/"

        If iSC Then
            'Soft Cone
            xPath &= "qry_GuideLine_SCProd["
        Else
            xPath &= "qry_GuideLine_Prod["
        End If
        xPath = xPath & "Water_Type = '" & CStr(Water_Idx) & "']"
        GetProdGuideXML = New colDesc

        ' No matching row leaves the returned colDesc empty rather than Nothing, because it is
        ' created first.
        objNodeList = goConfigDB.SelectNodes(xPath)

        If objNodeList.Count > 0 Then
            For Each objNode In objNodeList
                objDesc = New cDesc
                objDesc.ID = CInt(Val(objNode.SelectSingleNode("Prod_Idx").InnerText))
                objDesc.RName = objNode.SelectSingleNode("ProductName").InnerText
                objValue = objNode.SelectSingleNode("Unit").InnerText

                ' strFeedFlow is declared outside the loop and only set when Flow_Unit_Idx has
                ' text, so a row with a blank index reuses the previous row's index and a blank
                ' first row gets an empty one.
                If objNode.SelectSingleNode("Flow_Unit_Idx").InnerText <> "" Then
                    strFeedFlow = Val(objNode.SelectSingleNode("Flow_Unit_Idx").InnerText)
                End If

                AddIfNotEmpty(objNode, "Feed_Flow", ";" & strFeedFlow & ";" & objValue, "0", objDesc)
                AddIfNotEmpty(objNode, "Perm_Flow", ";" & strFeedFlow & ";" & objValue, "0", objDesc)
                AddIfNotEmpty(objNode, "Con_Flow", ";" & strFeedFlow & ";" & objValue, "0", objDesc)
                GetProdGuideXML.Add(objDesc, "")
            Next
        End If

        Exit Function
errHandler:
        EH.LogError(Err, "cRosaMain:GetProdGuideXML")
    End Function

    ''' <summary>
    ''' Returns a colDesc built from the XML table for oTy, with ID from Index and RName from
    ''' Description plus type-specific Descs; any other oTy returns Nothing. There is no error
    ''' handler, so a row missing one of the read elements raises an error to the caller.
    ''' </summary>
    Public Function GetCollectionDataXML(ByVal oTy As Typlst, ByRef objConfigDB As Xml.XmlDocument) As colDesc
        Dim objDesc As cDesc
        Dim tblName As String
        Dim objNode As Xml.XmlNode
        Dim objNodeList As Xml.XmlNodeList

        Select Case oTy
            Case Typlst.BalanceChem
                tblName = "XREF_BALANCE_CHEM"
            Case Typlst.WaterType
                tblName = "XREF_WATER_TYPE"
            Case Typlst.UnitSet
                tblName = "qry_Unit_Set"
            Case Typlst.Language
                tblName = "XREF_LANGUAGE"
            Case Typlst.ElementProd
                tblName = "qry_Product_Desc_Export"
            Case Typlst.DosingChem
                tblName = "XREF_DOSING_CHEM"
            Case Else
                Exit Function
        End Select

        GetCollectionDataXML = New colDesc

        objNodeList = objConfigDB.SelectNodes("/dataroot/" & tblName)

        For Each objNode In objNodeList
            objDesc = New cDesc
            ' ID goes through Val, so a blank or non-numeric Index gives 0.
            objDesc.ID = Val(objNode.SelectSingleNode("Index").InnerText)
            objDesc.RName = CStr(objNode.SelectSingleNode("Description").InnerText)

            Select Case oTy
                Case Typlst.WaterType
                    AddIfNotEmpty(objNode, "sys_idx", "", "", objDesc)

                Case Typlst.UnitSet
                    AddIfNotEmpty(objNode, "Flow_Unit", " (Flow)", "", objDesc)
                    AddIfNotEmpty(objNode, "Pressure_Unit", " (pressure)", "", objDesc)

                Case Typlst.ElementProd
                    ' Element products always get nine Descs in a fixed order, with "n.a" or "0"
                    ' used for blanks, so positions stay stable for code that reads them by index.
                    AddIfNotEmpty(objNode, "Spec_PF", "", "n.a", objDesc)
                    AddIfNotEmpty(objNode, "Spec_Salt", "", "n.a", objDesc)
                    AddIfNotEmpty(objNode, "Spec_FP", "", "n.a", objDesc)
                    AddIfNotEmpty(objNode, "Spec_ActiveArea", "", "n.a", objDesc)
                    ' Feed pressure carries its unit after a semicolon, as in "value;unit"; a
                    ' blank pressure becomes just "n.a" with no unit.
                    AddIfNotEmpty(objNode, "Feed_Pressure", ";" & objNode.SelectSingleNode("Unit").InnerText, "n.a", objDesc)
                    AddIfNotEmpty(objNode, "Spec_Recovery", "", "n.a", objDesc)
                    AddIfNotEmpty(objNode, "Spec_Solute", "", "n.a", objDesc)
                    AddIfNotEmpty(objNode, "Spec_Conc", "", "n.a", objDesc)
                    AddIfNotEmpty(objNode, "Obsolete", "", "0", objDesc)

                Case Typlst.DosingChem
                    AddIfNotEmpty(objNode, "Acid", "", "0", objDesc)

            End Select
            GetCollectionDataXML.Add(objDesc, "")
        Next
    End Function

    ''' <summary>
    ''' Appends the node's text plus strAdditionalText to objDesc.Descs, or strAlternateText when
    ''' the text is blank. When both are blank nothing is added, so later Descs shift down one
    ''' position. A missing child element makes SelectSingleNode return Nothing, and reading its
    ''' InnerText raises an error.
    ''' </summary>
    Private Sub AddIfNotEmpty(ByRef objNode As Xml.XmlNode, ByRef strNode As String, ByRef strAdditionalText As String, ByRef strAlternateText As String, ByRef objDesc As cDesc)
        Dim sText As String

        sText = objNode.SelectSingleNode(strNode).InnerText

        If sText <> "" Then
            objDesc.Descs.Add(sText & strAdditionalText)
        Else
            If strAlternateText <> "" Then
                objDesc.Descs.Add(strAlternateText)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Built-in dosing chemical list with IDs 1 to 3 in order.
    ''' </summary>
    Private Function priGetDosingChem() As colDesc
        Dim objDesc As cDesc

        priGetDosingChem = New colDesc
        With priGetDosingChem
            objDesc = .Desc
            objDesc.ID = 1
            objDesc.RName = "H2SO4"
            .Add(objDesc, "")

            objDesc = .Desc
            objDesc.ID = 2
            objDesc.RName = "HCl"
            .Add(objDesc, "")

            objDesc = .Desc
            objDesc.ID = 3
            objDesc.RName = "NaOH"
            .Add(objDesc, "")
        End With
    End Function

    ''' <summary>
    ''' Built-in balance chemical list with IDs 1 to 3 in order.
    ''' </summary>
    Private Function priGetBalanceChem() As colDesc
        Dim objDesc As cDesc

        priGetBalanceChem = New colDesc
        With priGetBalanceChem
            objDesc = .Desc
            objDesc.ID = 1
            objDesc.RName = "NaCl"
            .Add(objDesc, "")

            objDesc = .Desc
            objDesc.ID = 2
            objDesc.RName = "CaCl2"
            .Add(objDesc, "")

            objDesc = .Desc
            objDesc.ID = 3
            objDesc.RName = "CaSO4"
            .Add(objDesc, "")
        End With
    End Function

    ''' <summary>
    ''' One entry per element of gstrWaterType, with the array index as ID, so an array starting at
    ''' 0 yields an entry with ID 0.
    ''' </summary>
    Private Function priGetWaterType() As colDesc
        Dim objDesc As cDesc
        Dim i As Short

        priGetWaterType = New colDesc
        With priGetWaterType
            For i = LBound(gstrWaterType) To UBound(gstrWaterType)
                objDesc = .Desc
                objDesc.ID = i
                objDesc.RName = gstrWaterType(i)
                .Add(objDesc, "")
            Next
        End With
    End Function

    ''' <summary>
    ''' Thirty-four product entries with ID i and the name from priGetEleProdName; the loop limit
    ''' must match the indexes listed there.
    ''' </summary>
    Private Function priGetElements() As colDesc
        Dim objDesc As cDesc
        Dim i As Short
        priGetElements = New colDesc
        With priGetElements
            For i = 1 To 34
                objDesc = .Desc
                objDesc.ID = i
                objDesc.RName = priGetEleProdName(i)
                .Add(objDesc, "")
            Next
        End With
    End Function

    ''' <summary>
    ''' Maps a fixed product index to its name; the cases are not in numeric order, and an index
    ''' with no case returns Nothing.
    ''' </summary>
    Private Function priGetEleProdName(ByVal idx As Short) As String
        Dim cTemp As String

        Select Case idx
            Case 12
                cTemp = "BW30-365"
            Case 11
                cTemp = "BW30-330"
            Case 13
                cTemp = "BW30-365 FR"
            Case 14
                cTemp = "BW30-400"
            Case 2
                cTemp = "BW30-2540"
            Case 6
                cTemp = "BW30-4040"
            Case 15
                cTemp = "BW30LE-440"
            Case 7
                cTemp = "BW30LE-4040"
            Case 20
                cTemp = "HSRO-390-FF"
            Case 19
                cTemp = "HSRO-4040-FF"
            Case 34
                cTemp = "NF90-400"
            Case 32
                cTemp = "NF90-2540"
            Case 33
                cTemp = "NF90-4040"
            Case 28
                cTemp = "NF200-400"
            Case 26
                cTemp = "NF200-2540"
            Case 27
                cTemp = "NF200-4040"
            Case 29
                cTemp = "NF270-2540"
            Case 30
                cTemp = "NF270-4040"
            Case 31
                cTemp = "NF270-400"
            Case 18
                cTemp = "RO-390-FF"
            Case 17
                cTemp = "RO-4040-FF"
            Case 25
                cTemp = "SW30-380"
            Case 21
                cTemp = "SW30-2540"
            Case 22
                cTemp = "SW30-4040"
            Case 23
                cTemp = "SW30HR-320"
            Case 24
                cTemp = "SW30HR-380"
            Case 5
                cTemp = "TW30-4040"
            Case 1
                cTemp = "TW30-2540"
            Case 10
                cTemp = "TW30HP-4641"
            Case 9
                cTemp = "TW30LE-4040"
            Case 16
                cTemp = "XLE-440"
            Case 4
                cTemp = "XLE-4021"
            Case 8
                cTemp = "XLE-4040"
            Case 3
                cTemp = "XLE-2540"
        End Select
        priGetEleProdName = cTemp
    End Function

    ''' <summary>
    ''' Built-in language list with IDs 1 and 2.
    ''' </summary>
    Private Function priGetLanguage() As colDesc
        Dim objDesc As cDesc
        priGetLanguage = New colDesc

        With priGetLanguage
            objDesc = .Desc
            objDesc.ID = 1
            objDesc.RName = "English"
            .Add(objDesc, "")
            objDesc = New cDesc
            objDesc.ID = 2
            objDesc.RName = "Chinese"
            .Add(objDesc, "")
        End With
    End Function

    ''' <summary>
    ''' Built-in concentration unit list with a single base unit of factor 1.0.
    ''' </summary>
    Private Function priGetConcUnit() As colQty
        Dim objQty As cQty

        priGetConcUnit = New colQty
        With priGetConcUnit
            objQty = .Qty
            objQty.ID = 1
            objQty.Unit_Index = 1
            objQty.Unit = "mg/l"
            objQty.CV = 1.0#
            .Add(objQty, "")
        End With
    End Function
    ''' <summary>
    ''' Built-in temperature units; ConvertUnit converts temperature by formula in its own branch
    ''' rather than through these CV factors.
    ''' </summary>
    Private Function priGetTempUnit() As colQty
        Dim objQty As cQty

        priGetTempUnit = New colQty
        With priGetTempUnit
            objQty = .Qty
            objQty.ID = 1
            objQty.Unit = "C"
            objQty.Unit_Index = 1
            objQty.CV = 1.0#
            .Add(objQty, "")
            objQty = New cQty
            objQty.ID = 2
            objQty.Unit = "F"
            objQty.Unit_Index = 2
            objQty.CV = -17.2222
            .Add(objQty, "")
        End With
    End Function
    ''' <summary>
    ''' Built-in mass units with the first entry as the base of factor 1.0.
    ''' </summary>
    Private Function priGetMassUnit() As colQty
        Dim objQty As cQty

        priGetMassUnit = New colQty
        With priGetMassUnit
            objQty = .Qty
            objQty.ID = 1
            objQty.Unit = "gram"
            objQty.Unit_Index = 1
            objQty.CV = 1.0#
            .Add(objQty, "")
            objQty = New cQty
            objQty.ID = 2
            objQty.Unit = "kilogram"
            objQty.Unit_Index = 2
            objQty.CV = 0.001
            .Add(objQty, "")
            objQty = New cQty
            objQty.ID = 3
            objQty.Unit = "lb"
            objQty.Unit_Index = 3
            objQty.CV = 0.0004545454
            .Add(objQty, "")
        End With
    End Function

    ''' <summary>
    ''' Returns all XREF_SPARE_SALTS rows as cSpareSalt objects keyed by SaltName, with the three
    ''' KSP coefficients and SafetyFactor read through Val, so blank numbers become 0. An error is
    ''' logged and the salts added so far are returned.
    ''' </summary>
    Public Function GetSpareSaltsXML(ByRef objConfigDB As Xml.XmlDocument) As colSpareSalts
        Dim objSaltData As cSpareSalt
        Dim objNode As Xml.XmlNode
        Dim objNodeList As Xml.XmlNodeList

        On Error GoTo errHandler

        GetSpareSaltsXML = New colSpareSalts

        objNodeList = objConfigDB.SelectNodes("/dataroot/XREF_SPARE_SALTS")

        For Each objNode In objNodeList
            objSaltData = New cSpareSalt

            objSaltData.SaltName = objNode.SelectSingleNode("SaltName").InnerText
            objSaltData.A_KSP = Val(objNode.SelectSingleNode("A_KSP").InnerText)
            objSaltData.B_KSP = Val(objNode.SelectSingleNode("B_KSP").InnerText)
            objSaltData.C_KSP = Val(objNode.SelectSingleNode("C_KSP").InnerText)
            objSaltData.SafetyFactor = Val(objNode.SelectSingleNode("SafetyFactor").InnerText)

            GetSpareSaltsXML.Add(objSaltData, objSaltData.SaltName)
        Next

        Exit Function
errHandler:
        EH.LogError(Err, "cRosaMain:GetSpareSaltsXML")
    End Function

    ''' <summary>
    ''' Returns the child element's text, or DefaultValue when the child is missing or its text is
    ''' empty. InnerText is always a String, so the IsDBNull test never matches and any non-empty
    ''' text is returned as text.
    ''' </summary>
    Private Function priGetOptionalValue(ByRef objNode As Xml.XmlNode, ByRef Name As String, ByRef DefaultValue As Object) As Object
        Dim objOutValue As Xml.XmlNode
        objOutValue = objNode.SelectSingleNode(Name)

        If objOutValue Is Nothing = True OrElse objOutValue.InnerText = "" Then
            Return DefaultValue
        Else
            Dim objRetValue As Object
            objRetValue = objOutValue.InnerText
            If (IsDBNull(objRetValue) = True) And (IsDBNull(DefaultValue) = False) Then
                Return DefaultValue
            Else
                Return objOutValue.InnerText
            End If
        End If
    End Function

End Class
