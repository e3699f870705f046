Public Class cDrawing

    Private m_nStages(2) As Int16 ' Array holding number of stages for each of 3 passes
    Private nTop As Int16
    Private nLeft As Int16
    Private nStageWidth As Int16
    Private nStageHeight As Int16
    Private sCurrentStageID As String ' The element name of the object selected on the map (by the user).
    Private sngTopOfP1Permeate As Single
    Private sngTopOfP2Permeate As Single
    Private Const MaxStages As Integer = 10
    Private Const StreamWidth As Integer = 4
    ''' <summary>
    ''' The P1S1 rectangle, recorded by DrawStages to place the system feed stream.
    ''' </summary>
    Private nTop1 As Int16
    Private nLeft1 As Int16
    Private nWidth1 As Int16
    Private nHeight1 As Int16
    ''' <summary>
    ''' Set by DrawFeedStream and read by AddP1Chem, AddFinalConcentrateStream and DrawBlending.
    ''' </summary>
    Private oFeedStream As cSmartStream
    Private sngPassOffset As Single
    ' Relative size of a stage symbol, by the number of stages in the pass.
    Private Dimensions() As Single = New Single(MaxStages - 1) {0.16F, 0.14F, 0.12F, 0.1F, 0.08F, 0.07F, 0.06F, 0.05F, 0.04F, 0.03F}
    Private FeedLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Holds the position from the most recent AddFinalConcentrateStream call.
    ''' </summary>
    Private pFinalConcStream As System.Drawing.Point
    Private pP2BlendOrigin As System.Drawing.Point
    Private pP2ChemPos As System.Drawing.Point
    Private sngP2ChemLine As Single
    Private sngP2FeedX As Single
    Private bBlending As Boolean
    Private dtStartTime As DateTime
    Private tsElapsedTime As TimeSpan
    Private sngSideStream As Single
    Private rm As System.Resources.ResourceManager

    Public Sub DrawSystem(ByVal P As Panel, ByVal oProject As cROSAProjItem)
        On Error GoTo L0

        rm = New System.Resources.ResourceManager("ROSA61.Strings", Me.GetType.Assembly)
        m_nStages(0) = oProject.RO_System.Passes(1).Stages.Count
        If cState.nPasses > 1 Then m_nStages(1) = oProject.RO_System.Passes(2).Stages.Count
        Dim nStages As Short = m_nStages(0)

        ' This removes the previous schematic so that a redraw starts empty.
        For iCtl As Integer = P.Controls.Count - 1 To 0 Step -1
            P.Controls(iCtl).Dispose()
        Next
        P.Controls.Clear()

        ' Blend only if there is a blend flow and blending is switched on.
        If oProject.RO_System.BlendPermeateFlow.Value > 0 And oProject.RO_System.bBlendPermeate = True Then
            bBlending = True
        Else : bBlending = False
        End If

        ' If there is a recirculation stream in pass 1, then store the value.
        If oProject.RO_System.Passes(1).SideStream > 0 Then sngSideStream = oProject.RO_System.Passes(1).SideStream

        ' Set a vertical distance to the start of the first stage.
        If cState.nPasses = 2 Then
            ' Single-pass layouts use the full height. Two passes shrink the first pass to leave
            ' room below, and blending shrinks it further. For example, a height of 500 with 3
            ' stages and two passes gives a stage height of 500*0.12*0.7 = 42.
            sngPassOffset = 0.7
            If bBlending Then sngPassOffset = 0.6
        Else : sngPassOffset = 1
        End If

        ' Using the number of stages, compute a height and width for each stage on the map.
        nStageWidth = CInt(P.Width * (Dimensions(nStages - 1)))
        nStageHeight = CInt(P.Height * (Dimensions(nStages - 1)) * sngPassOffset)

        ' Compute a Top (top) and a Left (left) for where to start displaying the RO system.
        ' The display grows to the right.
        nTop = CInt((P.Height / 2 - (nStageHeight / 2)) * sngPassOffset)
        ' For example, a width of 800 with 3 stages gives stage width 96 and left 320-72 = 248.
        nLeft = CInt((P.Width / 2.5 - (nStageWidth / 4 * (nStages))))
        nTop += nStages * 3

        ' Draw the stages of the first pass.
        ' As we add each stage, we'll draw various streams connected to the stage.
        Dim oFinalStage As cSmartStage = DrawStages(P, nTop, nLeft, nStageWidth, nStageHeight, 1, nStages, oProject.RO_System.Passes(1))

        ' Draw feed stream going into RO system.
        Dim sngLeft As Single = 0
        ' nTop1 and nHeight1 are set by DrawStages for P1S1, so the stages must be drawn before
        ' the feed stream.
        Dim sngTop As Single = nTop1 + nHeight1 / 2 - 2
        Dim sngWidth As Single = nLeft1 - 8
        Dim sngHeight As Single = sngTop + 4
        DrawFeedStream(P, sngLeft, sngTop, sngWidth, sngHeight, oProject.RO_System.feed_stream.Flow.Value, oProject.RO_System.feed_stream.Flow.Unit, oProject.RO_System.feed_stream.pH)

        ' Add the final concentrate stream for the first pass.
        AddFinalConcentrateStream(oFinalStage, P, oProject.RO_System.Passes(1))

        ' If this is a 2-pass system, then add the permeate stream from P1 feeding P2,
        ' and also add the final concentrate stream from P2.
        If cState.nPasses = 2 Then AddTwoPassPermeateStream(oFinalStage, P, oProject)

        ' Add the blending stream.
        If bBlending Then DrawBlending(P, oProject.RO_System.BlendPermeateFlow.Value, oProject.RO_System.feed_stream.Flow.Unit)

        If cState.nPasses > 1 Then
            If cState.bP2C_P2F Then ' Draw the P2 final concentrate stream to the P2 feed stream (as a replacement of recirculate).
                DrawP2C2P2F(P, oProject.RO_System.Passes(2).Stages("1").RecircleStream.Flow.Value, oProject.RO_System.Passes(2).Stages("1").RecircleStream.Flow.Unit)
            End If
        End If

        ' Add chemical for p1 scaling.
        If oProject.ScalingType = cROSAFeed.TypeScaling.Adj_pH Then AddP1Chem(P, oProject.Dosing_Chem.RName, oProject.Fed_Adjusted.pH)
        Exit Sub
L0:
        ' Errors are logged and not rethrown. Controls already added stay on the panel.
        RosaMain.EH.LogError(Err(), "cDrawing:DrawSystem")
    End Sub
    Private Sub AddP1Chem(ByVal P As Panel, ByVal sChem As String, ByVal sngPh As Single)
        Dim sngLeft As Single
        Dim sngTop As Single
        Dim sngWidth As Single
        Dim sngHeight As Single
        Dim cLbl As cSmartLabel
        Dim cStrm As cSmartStream

        ' Find left and top for displaying cSmartLabel for chemical P1 scaling.
        sngLeft = FeedLabel.Left + (FeedLabel.Width * 2)
        sngTop = FeedLabel.Top - (FeedLabel.Height * 2)
        ' Add the text to the cSmartLabel with a tool tip to give pH of the antiscalant dosage.
        cLbl = New cSmartLabel(sChem, sngLeft, sngTop, "Adjusts to pH " & sngPh)
        P.Controls.Add(cLbl)

        sngLeft = cLbl.Left + (cLbl.Width / 2)
        sngTop = cLbl.Top + cLbl.Height
        sngWidth = 1
        sngHeight = oFeedStream.Top - sngTop
        cStrm = New cSmartStream("", sngLeft, sngTop, sngWidth, sngHeight)
        cStrm.BackColor = Color.Black
        P.Controls.Add(cStrm)

    End Sub
    Private Function AddP2Chem(ByVal P As Panel, ByVal sChem As String, ByVal dPh As Double) As Integer
        Dim sngLeft As Single
        Dim sngTop As Single
        Dim sngWidth As Single
        Dim sngHeight As Single
        Dim cLbl As cSmartLabel
        Dim cStrm As cSmartStream

        ' Find left and top for displaying cSmartLabel for chemical pass 2 flow.
        sngLeft = pP2ChemPos.X
        sngTop = pP2ChemPos.Y
        ' Add the text to the cSmartLabel with a tool tip to give pH of the antiscalant dosage.
        cLbl = New cSmartLabel(sChem, sngLeft, sngTop, "Adjusts to pH " & dPh)
        P.Controls.Add(cLbl)

        sngLeft = cLbl.Left + (cLbl.Width / 2)
        sngTop = cLbl.Top + cLbl.Height
        sngWidth = 1
        ' The label top is the feed line's y minus sngP2ChemLine. Subtracting the label height
        ' makes the line end exactly at the feed line. For example, Y=200 with a line length of 42
        ' and a label height of 13 gives a line from 213 to 242.
        sngHeight = sngP2ChemLine - cLbl.Height
        cStrm = New cSmartStream("", sngLeft, sngTop, sngWidth, sngHeight)
        cStrm.BackColor = Color.Black
        P.Controls.Add(cStrm)

        ' The caller uses this width to place the degas symbol after the label.
        Return cLbl.Width

    End Function
    Private Sub DrawP2C2P2F(ByVal P As Panel, ByVal sngFlow As Single, ByVal sUnit As String)
        Dim sHint As String
        Dim sngLeft, sngTop, sngWidth, sngHeight As Single
        Dim cSStrm As cSmartStream
        Dim cAHead As cArrowhead

        sHint = "Recirculation flow=" & sngFlow & " " & sUnit

        ' The left end of the recirculation line starts at the P2 feed stream.
        sngLeft = sngP2FeedX

        sngLeft += 10
        ' Top is vertically equal to the horizontal location of P2 final concentrate stream.
        sngTop = pFinalConcStream.Y
        ' Width is the horizontal difference between the start of the P2 final concentrate
        ' stream and the left end of this line.
        sngWidth = pFinalConcStream.X - sngLeft
        sngHeight = 4

        cSStrm = New cSmartStream(sHint, sngLeft, sngTop, sngWidth, sngHeight)
        cSStrm.BackColor = cState.rgbConcStreamColor
        P.Controls.Add(cSStrm)

        cAHead = New cArrowhead(cSStrm, "L")
        cAHead.AddArrowhead()
        P.Controls.Add(cAHead)

    End Sub
    Private Sub DrawFeedStream(ByVal P As Panel, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal sngFlow As Single, ByVal sUnit As String, ByVal sngPh As Single)
        Dim sHint As String
        Dim sFeed As String
        Dim cAHead As cArrowhead

        ' Flows under 10 show two decimals and others show one. For example, 9.5 shows as "9.50"
        ' and 125 shows as "125.0".
        If sngFlow < 10 Then
            sHint = "Flow=" & sngFlow.ToString("0.00") & " " & sUnit
        Else
            sHint = "Flow=" & sngFlow.ToString("0.0") & " " & sUnit
        End If
        sHint += vbCrLf
        sHint += "pH=" & sngPh

        ' The y2 argument is not used for the height; the feed line is always 4 high.
        oFeedStream = New cSmartStream(sHint, x1, y1, x2, 4)
        oFeedStream.BackColor = cState.rgbFeedStreamColor
        P.Controls.Add(oFeedStream)

        cAHead = New cArrowhead(oFeedStream, "R")
        cAHead.AddArrowhead()
        P.Controls.Add(cAHead)

        ' Only an exact "zh-CN" culture uses the resource string. Every other culture gets
        ' English.
        If Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
            sFeed = rm.GetString("Feed")
        Else : sFeed = "Feed"
        End If
        ' This assigns the module field nTop. From here on it holds the feed label top, not the
        ' first stage top.
        nTop = oFeedStream.Top + 4
        FeedLabel = New cSmartLabel(sFeed, 1, nTop, sHint)
        P.Controls.Add(FeedLabel)
    End Sub
    Private Function DrawStages(ByVal P As Panel, ByVal nTop As Int16, ByVal nLeft As Int16, ByVal nWidth As Int16, ByVal nHeight As Int16, _
                                ByVal nPassNum As Int16, ByVal nStages As Int16, ByVal oPASS As cSystemPass) As cSmartStage
        Dim sElName As String
        Dim sHint As String
        Dim cSP As cSmartPump
        Dim oSStage As cSmartStage
        Dim i As Int16
        Dim nNumPVs As Int16 = 0
        On Error GoTo L0

        For i = 1 To nStages
            ' These names are how stages are found again in P.Controls and matched against
            ' cState.sCurrentActiveStage.
            sElName = "P" & CStr(nPassNum) & "S" & CStr(i)
            oSStage = New cSmartStage(sElName, nTop, nLeft, nWidth, nHeight, _
                                    oPASS.Stages(i).PressureVessels(1).Elements(1).ProdName, _
                                    oPASS.Stages(i).PressureVessels(1).Elements(1).sBaseProduct, _
                                    oPASS.Stages(i).PressureVessels(1).Elements.Count(), _
                                    oPASS.Stages(i).Num_PVs, CSng(oPASS.Stages(i).BoosterPump.Pressure.Value), _
                                    CSng(oPASS.Stages(i).BackPressure.Value), _
                                    oPASS.Stages(i).BackPressure.Unit)
            P.Controls.Add(oSStage)
            ' Highlights the stage whose name matches cState.sCurrentActiveStage.
            If oSStage.Name = cState.sCurrentActiveStage Then
                oSStage.BackColor = cState.rgbActiveColor
                oSStage.bActive = True
            End If

            ' If the element name is "P1S1", then store the top-left corner of the cSmartStage symbol for use later.
            ' The feed stream of the RO system goes into pass 1 stage 1.
            If sElName = "P1S1" Then
                nTop1 = nTop
                nLeft1 = nLeft
                nWidth1 = nWidth
                nHeight1 = nHeight
                ' In a 1-pass system the final permeate stream is drawn from stage 1.
                If cState.nPasses = 1 Then AddFinalPermeateStream(oSStage, P, oPASS)
            End If

            If i > 1 Then
                ' Draw the concentrate stream from the preceding stage going into this stage.
                AddConcentrateStream(oSStage, P)
                ' In a 1-pass system add the permeate stream of this stage now.
                If cState.nPasses = 1 Then AddPermeateStream(oSStage, P)
            End If

            ' A pump symbol is drawn only when the stage has a booster pressure.
            If oSStage.sngPumpPressure > 0 Then
                sHint = "Feed pressure of " & oSStage.sngPumpPressure & " " & oSStage.sUnit

                cSP = New cSmartPump(oSStage, sHint)
                P.Controls.Add(cSP)
            End If

            ' Each stage is placed one stage height higher and one stage width further right,
            ' which gives a staircase. For example, with a height of 42 and a width of 96, P1S1 at
            ' (248,169) puts P1S2 at (344,127). The last stage ends up highest.
            nTop -= nHeight
            nLeft += nWidth
        Next
        Return oSStage
L0:
        RosaMain.EH.LogError(Err(), "cDrawing:DrawStages")

    End Function
    Private Sub AddFinalConcentrateStream(ByVal oStage As cSmartStage, ByVal P As Panel, ByVal oPASS As cSystemPass)
        On Error GoTo L0
        Dim x1 As Single
        Dim y1 As Single
        Dim nWidth As Single
        Dim nHeight As Single
        Dim dCFlow As Double
        Dim sChem As String
        Dim cLbl As cSmartLabel
        Dim cStrm As cSmartStream
        Dim cAH As cArrowhead

        ' This label is only measured to offset the concentrate line above the stage. It is never
        ' added to the panel.
        Dim C As New System.Windows.Forms.Label
        C.Text = "C"
        C.AutoSize = True

        x1 = oStage.Left + (oStage.Width / 3) ' Position concentrate stream closer to the left side of the stage.
        y1 = oStage.Top - C.Height
        nWidth = 4
        If oStage.Name = "P2S1" Then
            y1 -= 8
        Else : y1 -= 4
        End If

        nHeight = oStage.Top - y1

        ' This marks the top of the vertical concentrate line, where the horizontal part runs. The
        ' recirculation lines join here.
        pFinalConcStream.X = x1
        pFinalConcStream.Y = y1

        ' Draw vertical part of the concentrate stream lines of the final stage.
        dCFlow = oPASS.Concentrate_Stream.Flow.Value
        If dCFlow < 10 Then
            sChem = "Concentrate flow=" & dCFlow.ToString("0.00") & " " & oPASS.Concentrate_Stream.Flow.Unit
        Else
            sChem = "Concentrate flow=" & dCFlow.ToString("0.0") & " " & oPASS.Concentrate_Stream.Flow.Unit
        End If

        '                  text,        left, top, width, height
        cStrm = New cSmartStream(sChem, x1, y1, nWidth, nHeight)
        cStrm.BackColor = cState.rgbConcStreamColor
        P.Controls.Add(cStrm)

        Dim sCtext As String
        If Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
            sCtext = rm.GetString("Concentrate")
        Else : sCtext = "Concentrate"
        End If
        If oStage.Name.StartsWith("P2") Then sCtext += " #2"
        cLbl = New cSmartLabel(sCtext, x1 + 4, y1 + 4, sChem)

        cLbl.AutoSize = True
        P.Controls.Add(cLbl)

        ' Draw horizontal part of the concentrate stream lines of the final stage. Add an arrow at the end.
        nWidth = P.Width - x1 - 16 ' The extra 16 for the arrowhead.
        ' The 10% cut keeps the pass-1 concentrate short of the vertical return line that rises
        ' from the right end of the pass-2 concentrate. For example, 500 becomes 450.
        If oPASS.PassNum = 1 And cState.bP2C_P1F Then nWidth -= nWidth * 0.1 ' Shorten the P1 concentrate stream.

        nHeight = 4
        cStrm = New cSmartStream(sChem, x1, y1, nWidth, nHeight)
        cStrm.BackColor = cState.rgbConcStreamColor
        P.Controls.Add(cStrm)

        ' Add the reverse side flow.
        If oPASS.PassNum = 2 And sngSideStream > 0 And cState.bP2C_P1F Then
            ' Start at the right end of the concentrate stream that we just drew.
            x1 += nWidth
            ' Go up from the concentrate stream to the top of the panel.
            nHeight = y1
            y1 = 4
            nWidth = 4
            sChem = "Recirculation flow=" & sngSideStream & " " & oPASS.feed_stream.Flow.Unit
            cStrm = New cSmartStream(sChem, x1, y1, nWidth, nHeight)
            cStrm.BackColor = cState.rgbConcStreamColor
            P.Controls.Add(cStrm)
            ' Extend the upper horizontal part of the stream to the left of the stage.
            nWidth += x1
            ' Move the left end all the way to the left.
            x1 = FeedLabel.Left + FeedLabel.Width
            ' Shorten the width just enough to stop at the system feed label.
            nWidth -= x1

            y1 = 4
            nHeight = 4
            cStrm = New cSmartStream(sChem, x1, y1, nWidth, nHeight)
            cStrm.BackColor = cState.rgbConcStreamColor
            P.Controls.Add(cStrm)

            ' Go down to the system feed stream.
            nHeight = oFeedStream.Top - y1 - 10
            nWidth = 4
            cStrm = New cSmartStream(sChem, x1, y1, nWidth, nHeight)
            cStrm.BackColor = cState.rgbConcStreamColor
            P.Controls.Add(cStrm)

            cAH = New cArrowhead(cStrm, "D")
            cAH.AddArrowhead()
            P.Controls.Add(cAH)
        Else
            ' Here cStrm is the horizontal concentrate line, so the arrow goes at its right end.
            cAH = New cArrowhead(cStrm, "R")
            cAH.AddArrowhead()
            P.Controls.Add(cAH)
        End If

        ' Add the recirc stream to the main stream for the first pass if there is one.
        If oPASS.PassNum = 1 And oPASS.Stages("1").RecircleStream.Flow.Value > 0 And cState.bP1C_P1F Then
            sChem = "Recirc flow=" & oPASS.Stages("1").RecircleStream.Flow.Value
            sChem &= " " & oPASS.Stages("1").RecircleStream.Flow.Unit
            x1 = FeedLabel.Left + FeedLabel.Width * 1.3
            y1 = pFinalConcStream.Y
            nWidth = pFinalConcStream.X - x1
            nHeight = 4
            '                  text,        left, top, width, height
            cStrm = New cSmartStream(sChem, x1, y1, nWidth, nHeight)
            cStrm.BackColor = cState.rgbConcStreamColor
            P.Controls.Add(cStrm)

            nHeight = oFeedStream.Top - y1 - 10
            nWidth = 4
            cStrm = New cSmartStream(sChem, x1, y1, nWidth, nHeight)
            cStrm.BackColor = cState.rgbConcStreamColor
            P.Controls.Add(cStrm)

            cAH = New cArrowhead(cStrm, "D")
            cAH.AddArrowhead()
            P.Controls.Add(cAH)
        End If

        Exit Sub
L0:
        RosaMain.EH.LogError(Err(), "cDrawing:AddFinalConcentrateStream")
    End Sub
    Private Sub AddConcentrateStream(ByVal oStage As cSmartStage, ByVal P As Panel)
        On Error GoTo L0
        Dim x1 As Single
        Dim y1 As Single
        Dim nWidth As Single
        Dim nHeight As Single
        Dim cStrm As cSmartStream

        ' Draw the short horizontal concentrate stream from the preceding stage
        ' to the left side of the current stage to give the appearance of input flow
        ' to the current stage.
        x1 = oStage.Left - (oStage.Width / 3 * 2)
        y1 = oStage.Top + (oStage.Height / 2) - 2
        nWidth = oStage.Width / 3 * 2
        nHeight = 4
        cStrm = New cSmartStream("", x1, y1, nWidth, nHeight)
        cStrm.BackColor = cState.rgbConcStreamColor
        P.Controls.Add(cStrm)

        ' Draw the vertical part of the concentrate stream starting at the horizontal stream line
        ' described above.
        nWidth = 4
        nHeight = oStage.Height / 2 + 2 ' Height of the vertical conc stream line.
        nHeight += 2
        cStrm = New cSmartStream("", x1, y1, nWidth, nHeight)
        cStrm.BackColor = cState.rgbConcStreamColor
        P.Controls.Add(cStrm)
        Exit Sub
L0:
        RosaMain.EH.LogError(Err(), "cDrawing:AddConcentrateStream")
    End Sub
    Private Sub AddFinalPermeateStream(ByVal oStage As cSmartStage, ByVal P As Panel, ByVal oPass As cSystemPass)
        Dim dFlow As Double
        Dim sHint As String
        Dim sPn As String
        Dim lbl As cSmartLabel
        Dim strm As cSmartStream
        Dim art As cArrowhead
        Dim left As Single
        Dim top As Single
        Dim width As Single
        Dim height As Single
        Dim valve As cSmartValve

        dFlow = oPass.permeate_stream.Flow.Value
        If dFlow < 10 Then
            sHint = "Permeate flow=" & dFlow.ToString("0.00") & " " & oPass.permeate_stream.Flow.Unit
        Else
            sHint = "Permeate flow=" & dFlow.ToString("0.0") & " " & oPass.permeate_stream.Flow.Unit
        End If
        left = oStage.Left + (oStage.Width / 3 * 2)
        '                  text,        left, top, width, height
        top = oStage.Top + oStage.Height
        width = 4
        height = oStage.Height / 2
        strm = New cSmartStream(sHint, left, top, width, height)
        strm.BackColor = cState.rgbPermStreamColor
        P.Controls.Add(strm)

        If oStage.sngBackPressure > 0 Then
            sPn = "Back pressure of " & oStage.sngBackPressure & " " & oStage.sUnit
            valve = New cSmartValve(strm, sPn, oStage.Name)
            P.Controls.Add(valve)
        End If

        ' Moving up 1 px overlaps the vertical line so the two parts join without a gap.
        top += height
        top -= 1
        width = P.Width - left - 16 ' The extra 16 for the arrowhead.
        height = 4

        ' This level is where the other stages' permeate lines and the blend line connect.
        If oStage.Name.StartsWith("P1") Then sngTopOfP1Permeate = top
        If oStage.Name.StartsWith("P2") Then sngTopOfP2Permeate = top

        '             text,        left,top, width, height
        strm = New cSmartStream(sHint, left, top, width, height)
        strm.BackColor = cState.rgbPermStreamColor
        P.Controls.Add(strm)

        ' Add the arrowhead that points to the right.
        art = New cArrowhead(strm, "R")
        art.AddArrowhead()
        P.Controls.Add(art)

        Dim sPermeateText As String
        If Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
            sPermeateText = rm.GetString("Permeate")
        Else : sPermeateText = "Permeate"
        End If
        ' This label is only measured so that the "Permeate" text ends at the arrow end. It is
        ' never added to the panel.
        Dim L1 As New System.Windows.Forms.Label
        L1.Text = sPermeateText
        L1.AutoSize = True
        lbl = New cSmartLabel(sPermeateText, left + width - L1.Width, top - L1.Height, sHint)
        P.Controls.Add(lbl)

    End Sub
    Private Sub AddTwoPassPermeateStream(ByVal oP1Stage As cSmartStage, ByVal P As Panel, ByVal oProject As cROSAProjItem)
        Dim i As Int16 ' Counters
        Dim j As Int16 ' Counters
        Dim nCount As Int16
        Dim sHint As String
        Dim strm As cSmartStream
        Dim dFlow As Single
        Dim sngStageOffset As Int16
        Dim sngR As Single ' Height of a pass-2 stage.
        Dim DegasModule As cSmartDegas
        Dim P2Stage As cSmartStage
        Dim oP2FinalStage As cSmartStage
        Dim bUseDegas As Boolean
        Dim cAH As cArrowhead
        Dim oChem As Object = oProject.RO_System.Passes(2).SideFeed.Dosing_Chem.RName
        Dim oPh As Object = oProject.RO_System.Passes(2).SideFeed.PH
        On Error GoTo L0

        ' Degassing is shown only when both DegasData and DegasOption are positive.
        If oProject.RO_System.Passes(2).SideFeed.DegasData > 0 _
                    And oProject.RO_System.Passes(2).SideFeed.DegasOption > 0 Then
            bUseDegas = True
        End If

        ' Set the number of stages in the second pass.
        If m_nStages(1) = 0 Then m_nStages(1) = 1
        nCount = m_nStages(1)

        Dim sHint2 As String = "Pass 1 permeate becomes pass 2 feed."
        dFlow = oProject.RO_System.Passes(1).permeate_stream.Flow.Value
        sHint = "Permeate flow=" & dFlow.ToString("0.0") & " " & oProject.RO_System.Passes(1).permeate_stream.Flow.Unit

        ' Draw the vertical permeate stream from the final pass-1 stage using the
        ' stage as reference coordinates.
        Dim sngX As Single = oP1Stage.Left + (oP1Stage.Width / 3 * 2)
        Dim sngY As Single = oP1Stage.Top + oP1Stage.Height
        Dim sngWidth As Single = 4
        ' Because of the staircase, the last pass-1 stage is (n-1) stage heights above stage 1.
        ' Dropping n heights minus a half reaches the level a one-pass final permeate would use.
        ' For example, H=42 and 3 stages gives 126-21 = 105.
        Dim sngHeight As Single = oP1Stage.Height * m_nStages(0) - oP1Stage.Height / 2

        strm = New cSmartStream(sHint, sngX, sngY, sngWidth, sngHeight)
        strm.BackColor = cState.rgbPermStreamColor
        P.Controls.Add(strm)
        If oP1Stage.sngBackPressure > 0 Then
            sHint2 = "Back pressure of " & oP1Stage.sngBackPressure & " " & oP1Stage.sUnit
            Dim bvalve As New cSmartValve(strm, sHint2, oP1Stage.Name)
            P.Controls.Add(bvalve)
        End If

        ' The horizontal pass1 permeate goes from the stage to the left side of the panel.
        sngWidth = sngX + 4
        sngX = (P.Width / 8) - (3 * nCount)
        sngWidth -= sngX

        ' Move down to the lower horizontal pass1 permeate.
        sngY += sngHeight
        sngY -= 1
        sngHeight = 4
        ' Assign the module-level variable the top of the pass-1 permeate line
        ' so that it can be used later by methods in this module.
        sngTopOfP1Permeate = sngY
        strm = New cSmartStream(sHint, sngX, sngY, sngWidth, sngHeight)
        strm.BackColor = cState.rgbPermStreamColor
        P.Controls.Add(strm)

        ' This is the height of one pass-2 stage. It uses the same Dimensions table and pass
        ' offset as pass 1, but indexed by the number of pass-2 stages.
        sngR = P.Height * Dimensions(nCount - 1) * sngPassOffset

        ' Add the vertical line from the horizontal p1 permeate down to the pass2 feed line.
        sngWidth = 4
        ' This leaves 1.5 pass-2 stage heights below the pass-2 feed line. With blending it is cut
        ' to 90% to make room for the blend line underneath.
        sngHeight = P.Height - sngY - (sngR * 1.5)
        If bBlending Then sngHeight *= 0.9
        sngHeight += 2

        sngP2FeedX = sngX + sngWidth
        strm = New cSmartStream(sHint, sngX, sngY, sngWidth, sngHeight)
        strm.BackColor = cState.rgbPermStreamColor
        ' DrawBlending starts its two-pass blend line at the bottom of this vertical line.
        pP2BlendOrigin.X = strm.Left
        pP2BlendOrigin.Y = strm.Top + strm.Height
        P.Controls.Add(strm)

        ' Add the horizontal pass2 feed line.
        sngY += sngHeight
        sngWidth = oP1Stage.Width
        sngHeight = 4
        sngStageOffset = sngX + 8
        ' Assign the module-level variable the top of the chemical box above the pass2 feed.
        pP2ChemPos.Y = sngY - oP1Stage.Height
        ' Assign the module-level variable the length of the chemical line.
        sngP2ChemLine = oP1Stage.Height

        strm = New cSmartStream(sHint, sngX, sngY, sngWidth, sngHeight)

        strm.BackColor = cState.rgbPermStreamColor
        P.Controls.Add(strm)

        If bUseDegas And oChem = "" Then
            ' Add the Degas symbol to the pass-2 feed stream.
            DegasModule = New cSmartDegas(strm, sngStageOffset)
            P.Controls.Add(DegasModule)
        End If

        If bUseDegas And Not (oChem = "") Then
            ' Add the Degas symbol and the chemical to the pass-2 feed stream.
            If oChem = "NaOH" Then
                DegasModule = New cSmartDegas(strm, sngStageOffset)
                pP2ChemPos.X = sngStageOffset + DegasModule.Width
                AddP2Chem(P, oChem, oPh)
            Else
                pP2ChemPos.X = sngStageOffset
                Dim ctl
                ctl = AddP2Chem(P, oChem, oPh)
                DegasModule = New cSmartDegas(strm, sngStageOffset + ctl * 0.7)
            End If

            P.Controls.Add(DegasModule)
        End If

        If Not (bUseDegas) And Not (oChem = "") Then
            ' Add the chemical to the pass-2 feed stream.
            pP2ChemPos.X = sngStageOffset ' Pos is the left side of P2 feed stream.
            AddP2Chem(P, oChem, oPh)
        End If

        cAH = New cArrowhead(strm, "R")
        cAH.AddArrowhead()
        P.Controls.Add(cAH)

        sngX = strm.Left + strm.Width + cAH.Width
        ' This centres the pass-2 stages vertically on the 4 px feed line and starts them right of
        ' its arrowhead.
        sngY = strm.Top + 2 - sngR / 2
        sngWidth = (P.Width * Dimensions(nCount - 1))
        sngHeight = sngR

        ' Add P2 stages.
        oP2FinalStage = DrawStages(P, sngY, sngX, sngWidth, _
                    sngHeight, 2, nCount, oProject.RO_System.Passes(2))

        ' Draw the final P2 permeate stream from stage P2S1.
        For i = 0 To P.Controls.Count - 1
            If P.Controls(i).Name = "P2S1" Then
                P2Stage = P.Controls(i)
                Exit For
            End If
        Next
        ' P2S1 must get its final permeate line before the other pass-2 stages get theirs, because
        ' this call sets sngTopOfP2Permeate, which AddPermeateStream uses as its end point.
        AddFinalPermeateStream(P2Stage, P, oProject.RO_System.Passes(2))

        ' Add permeate streams to the other pass-2 stages except for stage 1.
        If nCount > 1 Then
            For i = 2 To nCount
                sHint2 = "P2S" & CStr(i)
                For j = 0 To P.Controls.Count - 1
                    If P.Controls(j).Name = sHint2 Then
                        P2Stage = P.Controls(j)
                        AddPermeateStream(P2Stage, P)
                        Exit For
                    End If
                Next
            Next
        End If

        ' Draw the final concentrate stream of pass 2.
        AddFinalConcentrateStream(oP2FinalStage, P, oProject.RO_System.Passes(2))

        ' Go through each non-final pass-1 stage and add its permeate stream.
        ' The permeate stream for the final stage of the pass is drawn above.
        If m_nStages(0) > 1 Then
            For i = 1 To m_nStages(0) - 1
                sHint2 = "P1S" & CStr(i)
                For j = 0 To P.Controls.Count - 1
                    If P.Controls(j).Name = sHint2 Then
                        P2Stage = P.Controls(j)
                        AddPermeateStream(P2Stage, P)
                        Exit For
                    End If
                Next
            Next
        End If

        Exit Sub
L0:
        RosaMain.EH.LogError(Err(), "cDrawing:AddTwoPassPermeateStream")
    End Sub


    Private Sub AddPermeateStream(ByVal oStage As cSmartStage, ByVal P As Panel)
        Dim sHint As String
        Dim strm As cSmartStream
        Dim left As Single
        Dim top As Single
        Dim width As Single
        Dim height As Single
        Dim vlv As cSmartValve

        sHint = "permeate"
        left = oStage.Left + (oStage.Width / 3 * 2)
        top = oStage.Top + oStage.Height
        width = 4
        If oStage.Name.StartsWith("P1") Then
            ' The extra 2 px overlaps the horizontal permeate line. Any name not starting with
            ' "P1" uses the pass-2 level.
            height = sngTopOfP1Permeate - top + 2
        Else : height = sngTopOfP2Permeate - top + 2
        End If
        strm = New cSmartStream(sHint, left, top, width, height)
        strm.BackColor = cState.rgbPermStreamColor
        P.Controls.Add(strm)

        If oStage.sngBackPressure > 0 Then
            sHint = "Back pressure of " & oStage.sngBackPressure & " " & oStage.sUnit
            vlv = New cSmartValve(strm, sHint, oStage.Name)
            P.Controls.Add(vlv)
        End If
    End Sub

    Private Sub DrawBlending(ByVal P As Panel, ByVal dFlow As Double, ByVal sUnit As String)
        Dim lbl As cSmartLabel
        Dim strm As cSmartStream
        Dim sHint As String
        Dim sName As String
        Dim left As Single
        Dim top As Single
        Dim width As Single
        Dim height As Single
        Dim pText As System.Drawing.Point

        If dFlow < 10 Then
            sHint = "Blend flow=" & dFlow.ToString("0.00") & " " & sUnit
        Else
            sHint = "Blend flow=" & dFlow.ToString("0.0") & " " & sUnit
        End If

        If cState.nPasses = 1 Then
            left = FeedLabel.Left + FeedLabel.Width
            top = oFeedStream.Top + oFeedStream.Height
            width = 4
            ' The blend line goes 8 px below the permeate line so that its horizontal part runs
            ' just underneath it.
            height = sngTopOfP1Permeate - top + 8
        Else
            left = pP2BlendOrigin.X
            top = pP2BlendOrigin.Y
            width = 4
            height = sngTopOfP2Permeate - top + 8
        End If

        strm = New cSmartStream(sHint, left, top, width, height)
        strm.BackColor = cState.rgbPermStreamColor
        P.Controls.Add(strm)

        ' Draw the label for the blending line, just high enough so that it does not overlap
        ' the horizontal part of the blending line.
        pText.X = left + width
        ' Placing the label 16 px above the bottom keeps it off the horizontal blend line.
        pText.Y = top + height - 16
        If Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
            sName = rm.GetString("Blend")
        Else : sName = "Blend"
        End If
        lbl = New cSmartLabel(sName, pText.X, pText.Y, sName)
        P.Controls.Add(lbl)

        ' Add the horizontal line part of the blending line.
        top += height
        ' This leaves the same margin on the right as on the left.
        width = P.Width - left * 2
        height = 4

        strm = New cSmartStream(sHint, left, top, width, height)
        strm.BackColor = cState.rgbPermStreamColor
        P.Controls.Add(strm)

        ' Add the short vertical part of the blending line that joins the permeate stream.
        left += width
        If cState.nPasses = 1 Then
            top = sngTopOfP1Permeate
        Else : top = sngTopOfP2Permeate
        End If
        width = 4
        ' This runs from the permeate line top to the bottom of the blend horizontal (top+8 to
        ' top+12). For example, a permeate top of 300 gives a line from 300 to 312.
        height = 12
        strm = New cSmartStream(sHint, left, top, width, height)
        strm.BackColor = cState.rgbPermStreamColor
        P.Controls.Add(strm)
    End Sub
End Class
