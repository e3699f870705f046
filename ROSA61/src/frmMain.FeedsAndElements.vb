' Handles the feed water and membrane element choices on the main form for the current case,
' `oProject.Item(cState.nCurrentCase)`. Choosing a water type writes its name and ID to the case's
' `WaterFed`, the system and pass-1 feed streams and every stream in `WaterFeeds`. It then reloads
' the element list through `FillElementTypes`, and for IDs 7 and 8 it rechecks each pass-1 stage's
' product with `DisplayProduct`, which may reassign products through `AssignElements`. The
' feed-stream spinner adds or removes one stream per call: `AddWater2Feeds`, `RecalcFeedPct` and
' `FillFeeds` run first, then the mixture, TDS and temperature are recalculated. Handlers do
' nothing until `bFormLoaded` is set, and each routine logs any runtime error through
' `EH.LogError`.
Option Strict Off
Option Explicit On

Imports RosaCalcEngine

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Late-bound `SelectedItem.Text` and `.Value` work only because `Option Strict` is off, and an
    ''' item without them raises into `ErrHand`.
    ''' </summary>
    Private Sub cboWater_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboWater.SelectedIndexChanged
        If Not bFormLoaded Then
            Exit Sub
        End If
        If cboWater.SelectedItem Is Nothing Then
            Exit Sub
        End If

        On Error GoTo ErrHand
        Dim strWaterName As String
        Dim lngWID As Long
        Dim varStIndex As Short
        Dim intP As Short
        ' The focus is forced back to pass 1, stage 1 because the new water type is written to
        ' pass 1's feed stream and that pass's stages are rechecked below.
        cState.nCurrentPass = 1 : cState.nCurrentStage = 1
        cState.sCurrentActiveStage = "P1S1"

        strWaterName = cboWater.SelectedItem.Text
        oProject.Item(cState.nCurrentCase).WaterFed.Water_Type = strWaterName
        lngWID = cboWater.SelectedItem.Value
        ' An ID outside the `Short` range overflows in `CShort` and jumps to `ErrHand`, so any
        ' assignments already made stay in place.
        oProject.Item(cState.nCurrentCase).WaterFed.WaterType_ID = CShort(lngWID)
        oProject.Item(cState.nCurrentCase).RO_System.feed_stream.WaterType_ID = CShort(lngWID)
        oProject.Item(cState.nCurrentCase).RO_System.Passes(1).feed_stream.WaterType_ID = CShort(lngWID)
        ' the water type under the water grid is changed too, starting with the current feed stream;
        ' the entire column is changed when a single water type is changed.
        If cState.nCurrentFeed = 0 Then
            cState.nCurrentFeed = 1
        End If
        ' Whatever this block writes, the loop that follows sets the same name and ID on every
        ' stream, so the final state does not depend on this test.
        If oProject.Item(cState.nCurrentCase).WaterFeeds.Count > 0 And _
            oProject.Item(cState.nCurrentCase).WaterFeeds.Count <= cState.nCurrentFeed Then
            oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).Water_Type = strWaterName
            oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).WaterType_ID = CShort(lngWID)
        End If
        ' `WaterFeeds` is 1-based, and an empty collection skips the loop.
        For varStIndex = 1 To oProject.Item(cState.nCurrentCase).WaterFeeds.Count
            oProject.Item(cState.nCurrentCase).WaterFeeds(varStIndex).Water_Type = strWaterName
            oProject.Item(cState.nCurrentCase).WaterFeeds(varStIndex).WaterType_ID = CShort(lngWID)
        Next
        ' `WaterFed` was just given `strWaterName` and `lngWID`, so these copies carry the same
        ' values as the direct writes to the pass-1 stream.
        oProject.Item(cState.nCurrentCase).RO_System.feed_stream.Water_Type = oProject.Item(cState.nCurrentCase).WaterFed.Water_Type
        oProject.Item(cState.nCurrentCase).RO_System.feed_stream.WaterType_ID = oProject.Item(cState.nCurrentCase).WaterFed.WaterType_ID
        oProject.Item(cState.nCurrentCase).RO_System.Passes(1).feed_stream.Water_Type = strWaterName
        oProject.Item(cState.nCurrentCase).RO_System.Passes(1).feed_stream.WaterType_ID = CShort(lngWID)

        ' With `bSpecialElements` set, the element list and the current products are left
        ' untouched.
        If Not cState.bSpecialElements Then
            Call FillElementTypes(CShort(lngWID), "cboWater")
            ' The recheck is skipped while a file is opening or a case is changing, so stored
            ' element choices are not replaced during loading. Passing `False` to `DisplayProduct`
            ' suppresses its warning box.
            If (lngWID = 7 Or lngWID = 8) And Not bFileOpening And Not bCaseChanging Then
                'Ethanol or Methanol selected; cleaning elements must be selected
                For intP = 1 To oProject.Item(cState.nCurrentCase).RO_System.Passes(1).Stages.Count
                    DisplayProduct(oProject.Item(cState.nCurrentCase).RO_System.Passes(1), intP, strWaterName, False)
                Next
            End If

        End If

        Exit Sub
ErrHand:
        EH.LogError(Err, "frmMain:cboWater_SelectedIndexChanged")
    End Sub



    ''' <summary>
    ''' A water ID of 0 or below falls back to the general product list `goElementProd`. Any other
    ''' ID first loads the product guide for that ID and the case's small-commercial flag into
    ''' `goGLEleProd`, fills the combo from it, and then stores that water's element recovery limit
    ''' in `gdblGLEleRecovery`.
    ''' </summary>
    Private Sub FillElementTypes(ByVal WaterID As Short, ByVal sFrom As String)
        On Error GoTo ErrHand

        If WaterID <= 0 Then
            Call FillListValues(cboElements, goElementProd, Nothing)
        Else
            ' `goGLEleProd` must be loaded before `FillListValues` reads it on the next line.
            goGLEleProd = goRosa.GetProdGuideXML(WaterID, oProject.Item(cState.nCurrentCase).SmallCommercial, goConfigDB)
            Call FillListValues(cboElements, goGLEleProd, Nothing)
            gdblGLEleRecovery = goRosa.GetEleRecoveryLimitXML(oProject.Item(cState.nCurrentCase).SmallCommercial, WaterID, goConfigDB, "frmMain:FillElementTypes")
        End If
        Exit Sub
ErrHand:
        EH.LogError(Err, "frmMain:FillElementTypes")
    End Sub


    ''' <summary>
    ''' Compares the product of the first element in the stage's first pressure vessel with the
    ''' combo's item texts. When it is found, only the combo text is synced. When it is missing, the
    ''' first listed product is assigned and shown.
    ''' </summary>
    Private Sub DisplayProduct(ByRef o As cSystemPass, ByVal lngStage As Integer, ByVal strName As String, ByVal shwWarning As Boolean)
        On Error GoTo ErrHand

        Dim strMsg As String
        Dim iX As Short
        Dim O2 As cStage
        Dim bFound As Boolean

        O2 = o.Stages.Item(lngStage)
        If O2.PressureVessels.Item(1).Elements.Count > 0 Then
            bFound = False
            For iX = 0 To cboElements.Items.Count - 1
                ' `GetItemText` gives the displayed string of each item, so the match is against
                ' visible text.
                If StrComp(CType(cboElements.GetItemText(cboElements.Items.Item(iX)), String), O2.PressureVessels.Item(1).Elements.Item(1).ProdName) = 0 Then
                    bFound = True
                    Exit For
                End If
            Next iX
            If bFound Then
                ' This second comparison ignores case and surrounding spaces, so `Text` is
                ' rewritten only when it really differs.
                If StrComp(Trim(UCase(cboElements.Text)), Trim(UCase(O2.PressureVessels.Item(1).Elements.Item(1).ProdName))) <> 0 Then
                    cboElements.Text = O2.PressureVessels.Item(1).Elements.Item(1).ProdName
                End If
            Else
                If shwWarning Then
                    strMsg = "The element product you used earlier: " & O2.PressureVessels.Item(1).Elements.Item(1).ProdName


                    strMsg = strMsg & " can not be used for the water type: " & strName & "."
                    strMsg = strMsg & vbCrLf & vbCrLf & "System has selected first available product ("


                    ' An empty list makes `Items.Item(0)` raise here or at the assignment below,
                    ' and `ErrHand` logs it with no product reassigned.
                    strMsg = strMsg & cboElements.Items.Item(0) & "). "
                    strMsg = strMsg & "You are recommended to choose one from the list in configuration tab after this. "
                    MsgBox(strMsg, MsgBoxStyle.Information, "Choose Elements")
                End If

                ' `strName` is passed `ByVal`, so reusing it for the product name does not change
                ' the caller's water name.
                strName = cboElements.GetItemText(cboElements.Items.Item(0))
                ' When `bSameElement` returns `True`, every stage of the pass gets the first
                ' product. Otherwise only stage `lngStage` is changed.
                If bSameElement(o, "DisplayProduct") Then
                    For iX = 1 To o.Stages.Count
                        AssignElements(o.Stages.Item(iX), strName, "DisplayProduct", o.fouling_factor)
                    Next
                Else
                    AssignElements(o.Stages.Item(lngStage), strName, "DisplayProduct", o.fouling_factor)
                End If
                cboElements.Text = cboElements.GetItemText(cboElements.Items.Item(0))
            End If ' bfound
        ElseIf StrComp(O2.PressureVessels.Item(1).Elements.Element.ProdName, "") > 0 Then 'apply this element name only if it is a valid result from element data load
            cboElements.Text = O2.PressureVessels.Item(1).Elements.Element.ProdName
        End If
        O2 = Nothing

        Exit Sub
ErrHand:
        EH.LogError(Err, "frmMain:DisplayProduct")
    End Sub

    ''' <summary>
    ''' Only the first pressure vessel's elements are renamed. Element 1 loads its data from a
    ''' store, `clsAppDB` for names starting with `*` and XML for the rest. Each later element is
    ''' then copied from element 1, so element 1 must be loaded before the others. A `Nothing` name
    ''' leaves the stage untouched.
    ''' </summary>
    Private Sub AssignElements(ByRef oStage As cStage, ByVal prodName As String, ByVal sFrom As String, ByVal foul As Double)
        On Error GoTo ErrHand
        Dim varElIndex As Short
        If prodName Is Nothing Then
            Exit Sub
        End If

        For varElIndex = 1 To oStage.PressureVessels.Item(1).Elements.Count
            oStage.PressureVessels.Item(1).Elements.Item(varElIndex).ProdName = prodName
            If varElIndex = 1 Then
                If prodName.StartsWith("*") Then
                    Call clsAppDB.AssignElementDataAccess(oStage.PressureVessels.Item(1).Elements.Item(varElIndex))
                Else
                    Call AssignElementDataXML(oStage.PressureVessels.Item(1).Elements.Item(varElIndex))
                End If
            Else
                Call CpElements("AssignElements", oStage.PressureVessels.Item(1).Elements.Item(1), oStage.PressureVessels.Item(1).Elements.Item(varElIndex), False)
            End If
            ' Only a fouling factor in (0, 2] is applied. For example, 0 or 2.5 keeps each
            ' membrane's existing value.
            If foul > 0 And foul <= 2 Then
                oStage.PressureVessels.Item(1).Elements.Item(varElIndex).Membrane.fouling_factor = foul
            End If

        Next

        Exit Sub
ErrHand:
        EH.LogError(Err, "frmMain:AssignElements")
    End Sub

    ''' <summary>
    ''' Both `Click` and `ValueChanged` call here, so a single change can run `UpdateFeedStreams`
    ''' twice. On the second call the spinner already equals the stream count, and neither branch
    ''' runs.
    ''' </summary>
    Private Sub udFeedStreams_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles udFeedStreams.Click, udFeedStreams.ValueChanged
        If Not bFormLoaded Then
            Exit Sub
        End If
        Call UpdateFeedStreams()
    End Sub

    ''' <summary>
    ''' At most one stream is added or removed per call, the difference between the spinner and
    ''' `WaterFeeds.Count` being checked only once.
    ''' </summary>
    Private Sub UpdateFeedStreams()
        On Error GoTo ErrHand
        Dim intStream As Short
        Dim intMsg As Integer
        Dim strFraction As Object
        Dim sngFraction As Double
        Dim LatestStr As Short
        Dim dblTotalIons As Double
        Dim dblCurrentTDS As Double
        PrintLine(LogFile, "frmMain:UpdateFeedStreams")
        LatestStr = oProject.Item(cState.nCurrentCase).WaterFeeds.Count
        If udFeedStreams.Value > LatestStr Then
            ' Style 4 is Yes/No and 6 is the Yes result. Answering No resets the spinner to the
            ' stream count.
            intMsg = MsgBox("Do you want to add another feed to the system?", 4, "ADD WATER")
            If intMsg = 6 Then
                ' CInt(Nothing) is 0, so the loop runs at least once. It repeats until the entry
                ' lies in (0, 100]. A non-numeric entry, including a cancelled prompt, leaves
                ' without adding a stream and puts the spinner back to the stream count.
                While IsNothing(strFraction) Or (CInt(strFraction) > 100 Or CInt(strFraction) <= 0)
                    strFraction = InputBox("Enter feed percentage.", "NEW FEED", 10)
                    If Not IsNumeric(strFraction) Then
                        udFeedStreams.Value = LatestStr
                        Exit Sub
                    End If
                    ' The loop test uses `CInt`, which rounds: 0.4 rounds to 0 and prompts again,
                    ' and 100.4 rounds to 100 and passes, giving a fraction of 1.004. For example,
                    ' an entry of 25 gives 0.25.
                    sngFraction = CDbl(strFraction) / 100
                End While
                PrintLine(LogFile, "ADDING A NEW FEED STREAM:")

                ' The answer is kept in `intMsg` because the copy needs the new stream's index,
                ' which exists only after `AddWater2Feeds` returns.
                intMsg = MsgBox("Carry ion concentration over?", 4, "WATER CONCENTRATION")
                ' The water name is the trimmed text after `:` in the water combo.
                LatestStr = AddWater2Feeds(Trim(TextAfterDelimiter(cboWater.Text, ":")), sngFraction)
                If intMsg = 6 Then
                    ' when a new stream is added with carry-over checked, the elements and flows of the current
                    ' stream are carried over into the new stream as well as the water type.
                    oProject.Item(cState.nCurrentCase).CpWaterData(oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed), oProject.Item(cState.nCurrentCase).WaterFeeds(LatestStr), False)
                End If
                ' `FeedNum` is reset to the stream's position in the collection, replacing the
                ' max-plus-one number `AddWater2Feeds` assigned.
                oProject.Item(cState.nCurrentCase).WaterFeeds(LatestStr).FeedNum = LatestStr
                'the changed fraction must be accounted for on the other streams
                RecalcFeedPct(CDbl(sngFraction * 100), LatestStr)
            Else
                udFeedStreams.Value = LatestStr
                Exit Sub
            End If
            ' The mixture must be recalculated before the TDS sum, the pH-independent totals and
            ' the display read it.
            Call FillFeeds(oProject.Item(cState.nCurrentCase).WaterFeeds)
            oProject.Item(cState.nCurrentCase).CalWaterMixture("udFeedStreams_ValueChanged")
            DisplayConcSum()
            dblTotalIons = LoadTotalIons()
            dblCurrentTDS = FeedsTDSSum()
            Call ShowFeedTDS("UpdateFeedStreams", dblCurrentTDS)
            oProject.Item(cState.nCurrentCase).WaterFed.TDS.Value = dblCurrentTDS
            oProject.Item(cState.nCurrentCase).WaterFed.IonStrength = 0
            Call CalcMixTemp(oProject.Item(cState.nCurrentCase))
            Call DisplayFeedingData(True, "frmMain:UpdateFeedStreams")
            ' The combo is 0-based, so the new last stream at index `LatestStr` is item `LatestStr
            ' - 1`.
            cboFeedNo.SelectedIndex = LatestStr - 1
        ElseIf udFeedStreams.Value < LatestStr Then
            ' The last stream is always the one removed, and its fraction is added to the new last
            ' stream so the total stays the same. For example, 0.5, 0.3, 0.2 becomes 0.5, 0.5.
            PrintLine(LogFile, "REMOVING FEED STREAM " & CStr(LatestStr))
            LatestStr = LatestStr - 1
            intStream = oProject.Item(cState.nCurrentCase).WaterFeeds.Count
            sngFraction = oProject.Item(cState.nCurrentCase).WaterFeeds(intStream).Feeding_Fraction
            oProject.Item(cState.nCurrentCase).WaterFeeds.Remove(intStream)
            intStream = oProject.Item(cState.nCurrentCase).WaterFeeds.Count
            oProject.Item(cState.nCurrentCase).WaterFeeds(intStream).Feeding_Fraction = oProject.Item(cState.nCurrentCase).WaterFeeds(intStream).Feeding_Fraction + sngFraction

            Call FillFeeds(oProject.Item(cState.nCurrentCase).WaterFeeds)
            ' The current feed is pulled back in range when it pointed at the removed stream.
            If cState.nCurrentFeed > intStream Then
                cState.nCurrentFeed = intStream
            End If
            cboFeedNo.Text = CType(oProject.Item(cState.nCurrentCase).WaterFeeds(cState.nCurrentFeed).FeedNum, String)
            oProject.Item(cState.nCurrentCase).CalWaterMixture("udFeeds")
            DisplayConcSum()
            dblTotalIons = LoadTotalIons()
            dblCurrentTDS = FeedsTDSSum()
            Call ShowFeedTDS("UpdateFeedStreams", dblCurrentTDS)
            oProject.Item(cState.nCurrentCase).WaterFed.TDS.Value = dblCurrentTDS
            oProject.Item(cState.nCurrentCase).WaterFed.IonStrength = 0
            Call CalcMixTemp(oProject.Item(cState.nCurrentCase))
            Call UpdateFeedPH()

        End If
        Exit Sub
ErrHand:
        EH.LogError(Err, "frmMain:UpdateFeedStreams")
    End Sub

    ''' <summary>
    ''' The new `FeedNum` is one above the highest existing one, so numbers 1, 2, 4 give 5, and an
    ''' empty collection gives 1. The stream is added under that number as its key. The function
    ''' returns the collection count, which the caller uses as the new stream's index, or 0 when an
    ''' error is logged.
    ''' </summary>
    Private Function AddWater2Feeds(ByVal WTyp As String, Optional ByVal dblFraction As Double = 1) As Short
        On Error GoTo ErrHand
        Dim intMaxFeed As Short
        Dim intI As Short
        Dim oWater As cWater

        For intI = 1 To oProject.Item(cState.nCurrentCase).WaterFeeds.Count
            If intMaxFeed < oProject.Item(cState.nCurrentCase).WaterFeeds.Item(intI).FeedNum Then
                intMaxFeed = oProject.Item(cState.nCurrentCase).WaterFeeds.Item(intI).FeedNum
            End If
        Next
        oWater = New cWater("frmMain:AddWater2Feeds")

        Call goRosa.GetWaterImpurityDataXML(oWater, goConfigDB)

        With oWater
            .Feeding_Fraction = CSng(dblFraction)
            .FeedNum = CShort(intMaxFeed + 1)
            .Water_Type = WTyp
            ' A non-numeric temperature entry keeps whatever temperature the impurity data load
            ' left.
            If IsNumeric(txtFeedTemp.Text) Then
                .Temperature.Value = CDbl(txtFeedTemp.Text)
            End If

            ' Combo index 0 means Celsius, and any other index is treated as Fahrenheit.
            If cboTempUnit.SelectedIndex = 0 Then
                .Temperature.Unit_Index = cROSAMain.TempUnit.Celsius
                .Temperature.Unit = "°C"
            Else
                .Temperature.Unit_Index = cROSAMain.TempUnit.Fahrenheit
                .Temperature.Unit = "°F"
            End If

        End With

        Call oProject.Item(cState.nCurrentCase).WaterFeeds.Add(oWater, CStr(oWater.FeedNum))
        AddWater2Feeds = CShort(oProject.Item(cState.nCurrentCase).WaterFeeds.Count)
        Exit Function
ErrHand:
        EH.LogError(Err, "frmMain:AddWater2Feeds")
        Exit Function
    End Function


    ''' <summary>
    ''' Rebuilds the feed-number combo as 1 to Count, and still lists `1` when there are no streams.
    ''' </summary>
    Private Sub FillFeeds(ByRef oW As colStream)
        On Error GoTo ErrHand
        Dim i As Short
        cboFeedNo.Items.Clear()
        If oW.Count > 0 Then
            For i = 1 To oW.Count
                cboFeedNo.Items.Add(CStr(i))
            Next
        Else
            cboFeedNo.Items.Add("1")
        End If
        Exit Sub
ErrHand:
        EH.LogError(Err, "frmMain:FillFeeds")
    End Sub

    ''' <summary>
    ''' Shrinks the other streams equally so the total returns to 100%, clamping each at 0, then
    ''' gives stream `intFeed` whatever remains. For example, others at 0.6 and 0.4 with a 25% entry
    ''' give leftover 25, so each loses 0.125, leaving 0.475 and 0.275, and the new stream gets
    ''' 0.25. With others at 0.9 and 0.1 and a 30% entry, the second stream clamps at 0, so the new
    ''' stream gets 0.25 rather than 0.30.
    ''' </summary>
    Private Sub RecalcFeedPct(ByVal pctEntry As Double, ByVal intFeed As Short)
        On Error GoTo ErrHand
        Dim sngPct As Double
        Dim sngLeftOvers As Double
        Dim intI As Short
        Dim sngPerFeed As Double
        Dim intLastFeedCount As Short
        For intI = 1 To oProject.Item(cState.nCurrentCase).WaterFeeds.Count
            If intI <> intFeed Then
                ' Fractions are stored as 0 to 1, so they are scaled to percent to match
                ' `pctEntry`.
                sngPct = sngPct + oProject.Item(cState.nCurrentCase).WaterFeeds(intI).Feeding_Fraction * 100
                intLastFeedCount = intLastFeedCount + 1
            End If
        Next
        ' When `intFeed` is the only stream, the loop below skips it and the division by
        ' `intLastFeedCount` is never reached.
        sngLeftOvers = sngPct + pctEntry - 100
        sngPct = 0
        For intI = 1 To oProject.Item(cState.nCurrentCase).WaterFeeds.Count
            If intI <> intFeed Then
                sngPerFeed = oProject.Item(cState.nCurrentCase).WaterFeeds(intI).Feeding_Fraction - sngLeftOvers / 100 / intLastFeedCount
                oProject.Item(cState.nCurrentCase).WaterFeeds(intI).Feeding_Fraction = CSng(IIf(sngPerFeed >= 0, sngPerFeed, 0))
                sngPct = sngPct + oProject.Item(cState.nCurrentCase).WaterFeeds(intI).Feeding_Fraction
            End If
        Next
        oProject.Item(cState.nCurrentCase).WaterFeeds(intFeed).Feeding_Fraction = CSng(1 - sngPct)

        ' The data-changed flag is raised only when the other streams actually had to be adjusted.
        If sngLeftOvers <> 0 Then
            gblnDataChanged = True
        End If
        Call CalcMixTemp(oProject.Item(cState.nCurrentCase))
        Exit Sub
ErrHand:
        EH.LogError(Err, "frmMain:RecalcFeedPct")
    End Sub

    ''' <summary>
    ''' Steps the current pass's stage count toward `intNum` one stage at a time. It removes from
    ''' the end with `RmStageinPass`, or adds with `AddStage2Pass` using the selected element. A
    ''' non-empty message stops the loop and is shown, and stages already changed stay changed.
    ''' </summary>
    Private Sub AddRemoveStage(ByVal intNum As Short)
        'can not remoove stage with data, add stage will remove  the readings, all stages must sit still at front side
        On Error GoTo ErrHand

        Dim intStages As Short
        intStages = oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).Stages.Count
        Dim sMsg As String
        Dim sESelect As String
        If intNum < intStages Then
            Do
                sMsg = RmStageinPass(oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass), intStages)
                intStages = oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).Stages.Count
            Loop While intNum < intStages AndAlso StrComp(sMsg, "") = 0
            If StrComp(sMsg, "") = 0 Then
                ' Keeps the current stage within the new count, and never at 0.
                If cState.nCurrentStage > intStages Then
                    cState.nCurrentStage = intStages
                End If
                If cState.nCurrentStage = 0 Then
                    cState.nCurrentStage = 1
                End If
                FillStages(oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).Stages.Count, "AddRemoveStage")
                Call CalcPassFlux(oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass), True, "frmMain.AddRemoveStage")
            Else
                MsgBox(sMsg, 0, "CONFIGURATION")
            End If
        ElseIf intNum > intStages Then
            sESelect = Trim(cboElements.Text)
            Do
                sMsg = AddStage2Pass(oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass), sESelect)
                intStages = oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).Stages.Count
            Loop While intNum > intStages AndAlso StrComp(sMsg, "") = 0
            If StrComp(Trim(sMsg), "") = 0 Then
                FillStages(oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).Stages.Count, "AddRemoveStage")
                Call CalcPassFlux(oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass), True, "frmMain.AddRemoveStage")
            Else
                MsgBox(sMsg, 0, "CONFIGURATION")
            End If
        End If

        cState.nStagesInCurrentPass = oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(cState.nCurrentPass).Stages.Count
        ' The active stage becomes the last stage of the pass. For example, pass 1 with three
        ' stages gives `P1S3`.
        cState.sCurrentActiveStage = "P" & CStr(cState.nCurrentPass) & "S" & CStr(cState.nStagesInCurrentPass)

        cboStageInPass.SelectedIndex = cState.nStagesInCurrentPass - 1

        Call DrawConfiguration("frmMain:AddRemoveStage")
        Exit Sub
ErrHand:
        EH.LogError(Err, "frmMain:AddRemoveStage")
    End Sub

End Class
