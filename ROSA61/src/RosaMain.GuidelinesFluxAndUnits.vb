' Checks a reverse osmosis pass against per-product guideline limits, derives average flux for
' reports, converts a project case between calculation and display units, and fills and selects
' combo-box entries. chkGuidline reads the limits for the feed water type and matches each stage's
' lead element to a guideline row. It compares every element of the stage's first vessel with
' those limits and appends "Key|product|limit|unit" tokens to the pass's DesignInfo. It then
' rebuilds the concentrate warning list. CalcFlux4Report and CalFlux turn permeate flow and
' membrane area into a pass or stage flux. ConvUnitForCalc and ConvUnitBackFromCalc convert
' temperature, flow and pressure, using unit index 1 on the calculation side.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Xml

Partial Module RosaMain
   
    Public Sub chkGuidline(ByRef o As cSystemPass, ByRef iSmall As Short)
        On Error GoTo EH
        Dim dblRateECFR As Double
        Dim intDir As Short
        Dim strWarning As String
        Dim blnMatchRow As Boolean
        Dim dblPressurePVLimit As Double
        Dim dblRateSysC2QLimit As Double
        Dim intRateSysC2QIdx As Short
        Dim dblFluxSysC2QLimit As Double
        Dim intFluxSysC2QIdx As Short
        Dim dblFluxECFR As Double
        Dim intFluxECFR As Short
        Dim intFluxECFRFPUIdx As Short
        Dim vTempFlow As Object
        Dim dblFlow As Double
        Dim intI As Short
        Dim intJ As Short
        Dim intK As Short
        Dim dblFeedFlowX As Double
        Dim dblPFlowX As Double
        Dim dblCFlowX As Double

        Dim dblFeedFluxX As Double
        Dim intUnitX As Short
        Dim colTGuildLine As New colDesc

        ' The feed water type is the key for both the element recovery limit and the product
        ' guideline rows.
        intDir = o.feed_stream.WaterType_ID
        dblRateECFR = goRosa.GetEleRecoveryLimitXML(iSmall, intDir, goConfigDB, "modRosaMain:chkGuidline")
        colTGuildLine = goRosa.GetProdGuideXML(intDir, iSmall, goConfigDB)
        With o
            ' Each stage is judged by its first pressure vessel only, and a stage's elements are
            ' all taken from that vessel.
            For intI = 1 To .Stages.Count
                blnMatchRow = False
                '''get guideline from SYStem for pass.1.stage.i.PV.1
                If colTGuildLine.Count > 0 Then
                    Dim strEleID As String
                    For intJ = 1 To colTGuildLine.Count
                        ' A product name starting with "*" is matched through its sBaseProduct, so
                        ' a derived product uses the guideline row of its base product.
                        strEleID = .Stages(intI).PressureVessels.Item(1).Elements.Item(1).ProdName
                        If strEleID.StartsWith("*") Then
                            strEleID = .Stages(intI).PressureVessels.Item(1).Elements.Item(1).sBaseProduct
                        End If
                        If colTGuildLine(intJ).RName = strEleID Then
                            blnMatchRow = True
                            ' The pressure limit does not come from the row's Descs. It comes from
                            ' the goProdPLimit entry whose ID equals the matched row's ID, which
                            ' supplies both the value and its unit index.
                            For intK = 1 To goProdPLimit.Count
                                If goProdPLimit.Item(intK).ID = colTGuildLine(intJ).ID Then
                                    dblPressurePVLimit = goProdPLimit.Item(intK).Value
                                    intFluxECFRFPUIdx = goProdPLimit.Item(intK).Unit_Index
                                    Exit For
                                End If
                            Next
                            ' Each Descs entry is "value;unitIndex". Position 1 is the feed flow
                            ' limit, 2 the permeate flow limit and 3 the minimum concentrate flow.
                            ' For example "16;1" yields a limit of 16 in unit index 1, and Val
                            ' gives 0 for a non-numeric part.
                            For intK = 1 To colTGuildLine(intJ).Descs.Count
                                vTempFlow = Split(colTGuildLine(intJ).Descs.Item(intK), ";")
                                Select Case intK
                                    Case 1
                                        dblFluxSysC2QLimit = Val(vTempFlow(0))
                                        intFluxSysC2QIdx = Val(vTempFlow(1))
                                    Case 2
                                        dblRateSysC2QLimit = Val(vTempFlow(0))
                                        intRateSysC2QIdx = Val(vTempFlow(1))
                                    Case 3
                                        dblFluxECFR = Val(vTempFlow(0))
                                        intFluxECFR = Val(vTempFlow(1))
                                End Select
                            Next
                            ' The first guideline row whose name matches wins, and later rows are
                            ' not examined.
                            Exit For
                        End If
                    Next
                End If
                For intJ = 1 To .Stages.Item(intI).PressureVessels.Item(1).Elements.Count
                    dblFeedFlowX = .Stages(intI).PressureVessels(1).Elements.Item(intJ).Feed_Stream.Flow.Value
                    dblPFlowX = .Stages(intI).PressureVessels(1).Elements.Item(intJ).permeate_stream.Flow.Value
                    dblCFlowX = .Stages(intI).PressureVessels(1).Elements.Item(intJ).Concentrate_Stream.Flow.Value
                    '''check the element recovery
                    If dblFeedFlowX > 0 Then
                        ' Recovery is permeate over feed flow; the check is skipped when feed flow
                        ' is zero. Example: feed 10 and permeate 1.5 give 0.15, which exceeds a
                        ' limit of 0.13, so the token shows 13 (or however getFormatedNum formats
                        ' it) with "%". A limit of zero or below disables the check.
                        dblFlow = dblPFlowX / dblFeedFlowX
                        If dblFlow > dblRateECFR And dblRateECFR > 0 Then
                            strWarning = "ElementRecoveryExceeded|" & .Stages(intI).PressureVessels(1).Elements(intJ).ProdName & "|" & getFormatedNum(dblRateECFR * 100) & "|%"
                            ' The token is added only when priChkColItem returns False for this
                            ' exact text. Identical products that break the same limit in one pass
                            ' therefore share one entry.
                            If Not priChkColItem(.DesignInfo, strWarning) Then
                                .DesignInfo.Add(strWarning)
                            End If
                        End If
                    End If
                    If blnMatchRow Then
                        intUnitX = .Stages(intI).PressureVessels(1).Elements.Item(intJ).feed_stream.Flow.Unit_Index
                        ' ConvertUnit takes the target unit index first and the source index after
                        ' the value. The guideline limit is thus expressed in the element's own
                        ' feed-flow unit before the comparison, and the warning shows the
                        ' converted limit with that unit label.
                        dblFlow = goRosa.ConvertUnit(intUnitX, cROSAMain.QtyType.flowunit, dblFluxSysC2QLimit, intFluxSysC2QIdx, "modRosaMain:chkGuidline")
                        If dblFeedFlowX > dblFlow Then
                            strWarning = "FeedFlowExceeded|" & .Stages(intI).PressureVessels(1).Elements(intJ).ProdName & "|" & getFormatedNum(dblFlow) & "|" & .Stages(intI).PressureVessels(1).Elements.Item(intJ).feed_stream.Flow.Unit
                            If Not priChkColItem(.DesignInfo, strWarning) Then
                                .DesignInfo.Add(strWarning)
                            End If
                        End If

                        intUnitX = .Stages(intI).PressureVessels(1).Elements(intJ).permeate_stream.Flow.Unit_Index
                        dblFlow = goRosa.ConvertUnit(intUnitX, cROSAMain.QtyType.flowunit, dblRateSysC2QLimit, intRateSysC2QIdx, "modRosaMain:chkGuidline")
                        If dblPFlowX > dblFlow Then
                            strWarning = "PermeateFlowExceeded|" & .Stages(intI).PressureVessels(1).Elements(intJ).ProdName & "|" & getFormatedNum(dblFlow) & "|" & .Stages(intI).PressureVessels(1).Elements.Item(intJ).permeate_stream.Flow.Unit
                            If Not priChkColItem(.DesignInfo, strWarning) Then
                                .DesignInfo.Add(strWarning)
                            End If
                        End If

                        intUnitX = .Stages(intI).PressureVessels(1).Elements.Item(intJ).Concentrate_Stream.Flow.Unit_Index
                        dblFlow = goRosa.ConvertUnit(intUnitX, cROSAMain.QtyType.flowunit, dblFluxECFR, intFluxECFR, "modRosaMain:chkGuidline")
                        ' The concentrate limit is a minimum, so the test is reversed compared
                        ' with the feed and permeate checks.
                        If dblCFlowX < dblFlow Then
                            strWarning = "ConcentrateTooLow|" & .Stages(intI).PressureVessels(1).Elements(intJ).ProdName & "|" & getFormatedNum(dblFlow) & "|" & .Stages(intI).PressureVessels(1).Elements.Item(intJ).Concentrate_Stream.Flow.Unit
                            If Not priChkColItem(.DesignInfo, strWarning) Then
                                .DesignInfo.Add(strWarning)
                            End If
                        End If

                        ' In this block dblFeedFluxX holds the element's feed pressure, which is
                        ' compared with the product pressure limit after that limit is converted
                        ' to the element's pressure unit.
                        intUnitX = .Stages(intI).PressureVessels(1).Elements.Item(intJ).feed_stream.Pressure.Unit_Index
                        dblFeedFluxX = .Stages(intI).PressureVessels(1).Elements.Item(intJ).feed_stream.Pressure.Value
                        dblFlow = goRosa.ConvertUnit(intUnitX, cROSAMain.QtyType.PressureUnit, dblPressurePVLimit, intFluxECFRFPUIdx, "modRosaMain:chkGuidline")
                        If dblFeedFluxX > dblFlow Then
                            strWarning = "FeedPressureExceeded|" & .Stages(intI).PressureVessels(1).Elements(intJ).ProdName & "|" & getFormatedNum(dblFlow) & "|" & .Stages(intI).PressureVessels(1).Elements.Item(intJ).feed_stream.Pressure.Unit
                            If Not priChkColItem(.DesignInfo, strWarning) Then
                                .DesignInfo.Add(strWarning)
                            End If
                        End If
                    End If
                    ' The obsolete-product check runs once per stage, on its first element. Its
                    ' non-empty result is added without the duplicate test used above.
                    If intJ = 1 Then
                        strWarning = chkValidElement(.Stages(intI).PressureVessels(1).Elements.Item(intJ).ProdName)
                        If strWarning > "" Then
                            .DesignInfo.Add(strWarning)
                        End If
                    End If
                Next
            Next
            ' The concentrate warnings are cleared from the end backwards so that removing by
            ' index never shifts an item that is still to be removed. The list is rebuilt from
            ' scratch on every call.
            For intI = .Concentrate_Stream.Warnings.Count To 1 Step -1
                .Concentrate_Stream.Warnings.Remove(intI)
            Next
            ' A positive Langelier or Stiff-Davis index on the concentrate adds the matching
            ' scaling warning.
            If .Concentrate_Stream.Lsi > 0 Then
                strWarning = "LangelierHigh"
                .Concentrate_Stream.Warnings.Add(strWarning)
            End If
            If .Concentrate_Stream.StiffDavis > 0 Then
                strWarning = "StiffDavisHigh"
                .Concentrate_Stream.Warnings.Add(strWarning)
            End If

            For intI = 1 To .Concentrate_Stream.SaturatedChems.Count
                ' For a saturated chemical whose Equiv_Conc exceeds 100, the token carries the
                ' component name up to its first space, so "CaSO4 xyz" gives
                ' "SaturatedChem|CaSO4".
                If .Concentrate_Stream.SaturatedChems.Item(intI).Equiv_Conc.Value > 100 Then
                    intJ = InStr(.Concentrate_Stream.SaturatedChems.Item(intI).Component.C_Name, " ")
                    strWarning = "SaturatedChem|" & VB.Left(.Concentrate_Stream.SaturatedChems.Item(intI).Component.C_Name, intJ - 1)
                    .Concentrate_Stream.Warnings.Add(strWarning)
                End If
            Next
            ' AntiscalantsRequired is appended whenever any scaling warning was added above, so
            ' when it is present it is always the last entry.
            If .Concentrate_Stream.Warnings.Count > 0 Then
                strWarning = "AntiscalantsRequired"
                .Concentrate_Stream.Warnings.Add(strWarning)
            End If

        End With
        Exit Sub
' Any runtime error abandons the remaining checks, leaving the warnings added so far in place, and
' is logged with this routine's name.
EH:
        EH.LogError(Err, "modRosaMain:chkGuidline")
    End Sub
    ''' <summary>
    ''' Returns "ElementObsolete|&lt;product&gt;" when the product specification string has at least
    ''' nine semicolon-separated fields and its last field is a non-zero number. Otherwise it
    ''' returns an empty string.
    ''' </summary>
    Public Function chkValidElement(ByVal sEleProd As String) As String
        On Error GoTo EH
        Dim sEname As String
        Dim strValue As String
        Dim vTempFlow As Object
        chkValidElement = ""
        ' goRosa is created here when missing, so this can be called before the main object has
        ' been set up.
        If goRosa Is Nothing Then
            goRosa = New cROSAMain
        End If
        strValue = goRosa.getProdSpec(sEleProd)
        vTempFlow = Split(strValue, ";")
        If IsArray(vTempFlow) Then
            If UBound(vTempFlow) >= 8 Then
                sEname = Trim(vTempFlow(UBound(vTempFlow)))
            End If
        End If
        ' An empty, non-numeric or zero last field leaves the result empty. A value too large for
        ' CShort raises an error that goes to EH, and the result is still empty.
        If sEname > "" Then
            If IsNumeric(sEname) Then
                If CShort(sEname) <> 0 Then
                    chkValidElement = "ElementObsolete|" & sEleProd
                End If
            End If
        End If
        chkValidElement = Trim(chkValidElement)
        Exit Function
EH:
        EH.LogError(Err, "modRosaMain:chkValidElement")
    End Function
    ''' <summary>
    ''' Unit index 0 is treated as 1. Indexes 1 and 2 give "gfd" and 3 and 4 give "lmh". The divisor
    ''' must be positive, otherwise the function returns 0. An index outside 1–4 also returns 0 and
    ''' leaves sFUnit as passed in.
    ''' </summary>
    Public Function CalFlux(ByVal iUnitIdx As Short, ByVal dblFlow As Double, ByVal dblTArea As Double, ByRef sFUnit As String) As Double
        On Error GoTo EH
        If iUnitIdx = 0 Then
            iUnitIdx = 1
        End If
        Select Case iUnitIdx
            Case 1, 2
                sFUnit = "gfd"
            Case 3, 4
                sFUnit = "lmh"
        End Select
        If dblTArea > 0 Then
            ' Example for case 1: flow 100 over area 4000 gives 100/4000*1440 = 36. The factors
            ' are 1440 minutes per day, 1000 litres per cubic metre, and /24 to go from per day to
            ' per hour.
            Select Case iUnitIdx
                Case 1
                    CalFlux = dblFlow / dblTArea * 1440
                Case 2
                    CalFlux = dblFlow / dblTArea
                Case 3
                    CalFlux = dblFlow / dblTArea * 1000
                Case 4
                    CalFlux = dblFlow / dblTArea / 24 * 1000
            End Select
        End If
        Exit Function
EH:
        EH.LogError(Err, "modRosaMain:CalFlux")
    End Function
    ''' <summary>
    ''' Computes the average flux of each pass and each stage in the project's unit set (o.Unit.ID),
    ''' storing the value and the unit label on Ave_Flux.
    ''' </summary>
    Public Sub CalcFlux4Report(ByRef o As cROSAProject, ByVal idxCase As Short)
        On Error GoTo EH
        Dim dblArea As Double
        Dim dblAreaX As Double
        Dim dblFlow As Double
        Dim dblTArea As Double
        Dim intI As Short 'Count
        Dim intJ As Short 'Count
        Dim intK As Short 'Count
        Dim intUnitXM As Short
        Dim intUnitXA As Short
        Dim sFUnit As String 'Flux Unit

        If o IsNot Nothing AndAlso idxCase > 0 AndAlso idxCase <= o.GetMaxCaseNum Then
            For intI = 1 To o.Item(idxCase).RO_System.Passes.Count
                ' CalcTotalAreainPass runs first so that TotalArea's value and unit are current
                ' before they are read. Stage areas below are converted into that same area unit.
                CalcTotalAreainPass(o.Item(idxCase).RO_System.Passes.Item(intI), o.Unit.ID)
                intUnitXM = o.Item(idxCase).RO_System.Passes.Item(intI).TotalArea.Unit_Index
                dblTArea = o.Item(idxCase).RO_System.Passes.Item(intI).TotalArea.Value
                dblFlow = o.Item(idxCase).RO_System.Passes.Item(intI).permeate_stream.Flow.Value
                o.Item(idxCase).RO_System.Passes.Item(intI).Ave_Flux.Value = CalFlux(o.Unit.ID, dblFlow, dblTArea, sFUnit)
                o.Item(idxCase).RO_System.Passes.Item(intI).Ave_Flux.Unit = sFUnit
                For intJ = 1 To o.Item(idxCase).RO_System.Passes.Item(intI).Stages.Count
                    ' The stage area is reset for each stage. It sums the converted areas of the
                    ' first vessel's elements and multiplies by the vessel count. Example: six
                    ' 400-unit elements times 8 vessels gives 19200.
                    dblTArea = 0
                    For intK = 1 To o.Item(idxCase).RO_System.Passes.Item(intI).Stages.Item(intJ).PressureVessels.Item(1).Elements.Count
                        dblArea = o.Item(idxCase).RO_System.Passes.Item(intI).Stages.Item(intJ).PressureVessels.Item(1).Elements.Item(intK).Effective_Surface_Area.Value
                        intUnitXA = o.Item(idxCase).RO_System.Passes.Item(intI).Stages.Item(intJ).PressureVessels.Item(1).Elements.Item(intK).Effective_Surface_Area.Unit_Index
                        dblAreaX = goRosa.ConvertUnit(intUnitXM, cROSAMain.QtyType.AreaUnit, dblArea, intUnitXA, "modRosaMain:CalcFlux4Report")
                        dblTArea += dblAreaX
                    Next
                    dblTArea *= o.Item(idxCase).RO_System.Passes.Item(intI).Stages.Item(intJ).Num_PVs
                    dblFlow = o.Item(idxCase).RO_System.Passes.Item(intI).Stages.Item(intJ).permeate_stream.Flow.Value
                    o.Item(idxCase).RO_System.Passes.Item(intI).Stages.Item(intJ).Ave_Flux.Value = CalFlux(o.Unit.ID, dblFlow, dblTArea, sFUnit)
                    o.Item(idxCase).RO_System.Passes.Item(intI).Stages.Item(intJ).Ave_Flux.Unit = sFUnit
                Next
            Next
        End If
        Exit Sub
EH:
        EH.LogError(Err, "modRosaMain:CalcFlux4Report")
    End Sub
    ''' <summary>
    ''' Converts temperature, flow and pressure of one case from index 1 back to the project's
    ''' chosen unit indices. blnSysDataOnly is passed through to ReCalcProjOnConvUnit, and an
    ''' out-of-range case index does nothing.
    ''' </summary>
    Public Sub ConvUnitBackFromCalc(ByRef o As cROSAProject, ByVal idxCase As Short, Optional ByVal blnSysDataOnly As Boolean = False)
        On Error GoTo EH
        Dim TempUnit As String
        Dim objXPass As cSystemPass
        Dim objXstage As cStage
        If Not o Is Nothing AndAlso idxCase > 0 AndAlso idxCase <= o.GetMaxCaseNum Then
            '' temp
            TempUnit = getUnitDesc(o.Temperature_Unit, goTempUnit)
            goRosa.ReCalcProjOnConvUnit(o.Item(idxCase), _
                    1, o.Temperature_Unit, TempUnit, _
                    cROSAMain.QtyType.TemperatureUnit, blnSysDataOnly)
            TempUnit = getUnitDesc(o.Flow_Unit_Idx, goFlowUnit)
            goRosa.ReCalcProjOnConvUnit(o.Item(idxCase), _
            1, o.Flow_Unit_Idx, TempUnit, _
            cROSAMain.QtyType.flowunit, blnSysDataOnly)
            TempUnit = getUnitDesc(o.Press_Unit_Idx, goPUnit)
            goRosa.ReCalcProjOnConvUnit(o.Item(idxCase), _
            1, o.Press_Unit_Idx, TempUnit, _
            cROSAMain.QtyType.PressureUnit, blnSysDataOnly)
            With o.Item(idxCase)
                ' Pump and booster pump power are only labelled "kw" with index 1 here, not
                ' recalculated, so every pass and stage reports power in that unit.
                For Each objXPass In .RO_System.Passes
                    objXPass.Pump.PumpPower.Unit = "kw"
                    objXPass.Pump.PumpPower.Unit_Index = 1
                    For Each objXstage In objXPass.Stages
                        objXstage.BoosterPump.PumpPower.Unit = "kw"
                        objXstage.BoosterPump.PumpPower.Unit_Index = 1
                    Next
                Next
            End With
        End If
        Exit Sub
EH:
        EH.LogError(Err, "modRosaMain:ConvUnitBackFromCalc")
    End Sub

    Public Sub ConvUnitForCalc(ByRef o As cROSAProjItem)
        ''''this function is called to convert the units to system C2Q 
        ''''units for M C2Q calculation
        If o Is Nothing Then Exit Sub
        ' The second argument is -1 here but 1 in ConvUnitBackFromCalc. The targets are fixed at
        ' index 1 with the labels "C", "gpm" and "psig", and a Nothing item is ignored.
        goRosa.ReCalcProjOnConvUnit(o, -1, 1, "C", cROSAMain.QtyType.TemperatureUnit, False)
        goRosa.ReCalcProjOnConvUnit(o, -1, 1, "gpm", cROSAMain.QtyType.flowunit, False)
        goRosa.ReCalcProjOnConvUnit(o, -1, 1, "psig", cROSAMain.QtyType.PressureUnit, False)
    End Sub

    ''' <summary>
    ''' The list gets the trimmed names from o1, then each non-empty o2 name that has no
    ''' case-insensitive, trimmed match in o1 is inserted at the top. Later o2 extras therefore end
    ''' up above earlier ones, and they are inserted untrimmed.
    ''' </summary>
    Sub FillListValues(ByRef cboPick As ComboBox, ByRef o1 As colDesc, Optional ByRef o2 As colDesc = Nothing)
        On Error GoTo EH
        Dim blnFound As Boolean
        Dim intI As Short
        Dim intJ As Short
        cboPick.Items.Clear()
        If Not o1 Is Nothing Then
            cboPick.Items.Clear()
            For intI = 1 To o1.Count
                cboPick.Items.Add(Trim(o1.Item(intI).RName))
            Next
        End If
        If Not o2 Is Nothing Then
            For intJ = 1 To o2.Count
                blnFound = False
                For intI = 1 To o1.Count
                    If Trim(UCase(o1.Item(intI).RName)) = Trim(UCase(o2.Item(intJ).RName)) Then
                        blnFound = True
                        Exit For
                    End If
                Next
                If Not blnFound And o2.Item(intJ).RName <> vbNullString Then
                    cboPick.Items.Insert(0, o2.Item(intJ).RName)
                End If
            Next
        End If
        Exit Sub
EH:
        EH.LogError(Err, "modRosaMain:FillListValues")
    End Sub
    ''' <summary>
    ''' When idx2 is positive it chooses the item at that 1-based position, so idx2 = 3 shows
    ''' Items(2). Otherwise it picks the first non-empty item equal to strEntry. With no match the
    ''' combo text is left as it was.
    ''' </summary>
    Sub ShwComboText(ByRef cbo As ComboBox, ByVal idx2 As Short, Optional ByVal strEntry As String = "")
        Dim I As Short
        Dim strTemp As String
        Dim intTemp As Short
        Dim blnChk As Boolean
        For I = 0 To cbo.Items.Count - 1
            strTemp = cbo.Items(I).ToString()
            intTemp = I + 1
            If intTemp > 0 And idx2 > 0 Then
                If intTemp = idx2 Then
                    blnChk = True
                    cbo.Text = strTemp
                    Exit For
                End If
            Else
                If strTemp > "" And strTemp = strEntry Then
                    blnChk = True
                    cbo.Text = strTemp
                    Exit For
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' The ID is returned unchanged as the flow unit index, narrowed to Short.
    ''' </summary>
    Function FlowIdxOnUnitSet(ByVal lngID As Integer) As Short
        ''get flow unit index  by id
        FlowIdxOnUnitSet = lngID
    End Function
    ''' <summary>
    ''' IDs 1 and 2 map to pressure index 1 and IDs 3 and 4 to index 2. Any other ID returns 0.
    ''' </summary>
    Function PressureIdxOnUnitSet(ByVal lngID As Integer) As Short
        Select Case lngID
            Case 1, 2
                PressureIdxOnUnitSet = 1
            Case 3, 4
                PressureIdxOnUnitSet = 2
        End Select
    End Function

    ''' <summary>
    ''' Maps six chemical names, matched case-insensitively, to a cation and anion pair. It then
    ''' replaces o.Descs with exactly those two entries. For an unlisted name, Cat and Anion keep
    ''' the values the caller passed in and are still written to Descs.
    ''' </summary>
    Public Function GetIonsFromChemical(ByRef o As cDesc, ByRef Cat As String, ByRef Anion As String)
        If Trim(o.RName) > "" Then
            Dim strTemp As String
            Dim intI As Short
            strTemp = UCase(Trim(o.RName))
            If strTemp = "NACL" Then
                Cat = "Na"
                Anion = "Cl"
            ElseIf strTemp = "CACL2" Then
                Cat = "Ca"
                Anion = "Cl"
            ElseIf strTemp = "CASO4" Then
                Cat = "Ca"
                Anion = "SO4"
            ElseIf strTemp = "H2SO4" Then
                Cat = "H"
                Anion = "SO4"
            ElseIf strTemp = "HCL" Then
                Cat = "H"
                Anion = "Cl"
            ElseIf strTemp = "NAOH" Then
                Cat = "Na"
                Anion = "OH"
            End If
            For intI = o.Descs.Count To 1 Step -1
                o.Descs.Remove(intI)
            Next
            o.Descs.Add(Cat)
            o.Descs.Add(Anion)
        End If
    End Function
End Module
