''' <summary>
''' Draws a process flow sketch of one pass (c1PD) or two passes (c2PD) onto a 600 by 300 bitmap and
''' saves it as img.gif in the application's startup folder. Both classes write the same file, so
''' the latest drawing replaces the earlier one. Each public Draw method clears the bitmap, stores
''' its flags and runs a base routine that places the pass boxes, labels and main lines, then runs
''' optional add-on routines. The add-ons read the box positions the base routine leaves in the
''' position fields. They also share the scratch coordinates nX1 to nY2, which every step
''' overwrites.
''' </summary>
Public Class c1PD
    ''' <summary>
    ''' pen3 outlines the boxes. pen4 draws the stream lines and gets a round anchor end cap in the
    ''' base routine, so every later line ends in a round dot.
    ''' </summary>
    Private pen3 As New Pen(Color.Black, 3)
    Private pen4 As New Pen(Color.Black, 3)
    Private br As New SolidBrush(Color.Blue)
    Private bbr As New SolidBrush(Color.Black)
    Private bigF As New Font("Arial", 18)
    Private stdF As New Font("Arial", 10)

    Private Const nFeed1Len As Integer = 50
    Private Const nFeed2Len As Integer = 100

    Private Const nPermLen As Integer = 100
    Private Const nConcLen As Integer = 50

    ''' <summary>
    ''' The box drawing uses nWidth for the width but a literal 50 for the height. The literals 45
    ''' and 25 elsewhere are half of each.
    ''' </summary>
    Private Const nWidth As Integer = 90
    Private Const nHeight As Integer = 50

    Private nXpos As Integer
    Private nYpos As Integer

    Private nX1 As Integer
    Private nY1 As Integer
    Private nX2 As Integer
    Private nY2 As Integer

    Private g As Graphics

    Private nXoffset As Integer = 10

    Private bBlend As Boolean
    Private bRecirc As Boolean
    Private bPhAdj As Boolean

    ''' <summary>
    ''' One bitmap is kept for the instance's lifetime and cleared at the start of each drawing.
    ''' </summary>
    Private bm As New Bitmap(600, 300)

    Public Sub DrawP1(ByVal bB As Boolean, ByVal bR As Boolean, ByVal nScalingType As Integer, ByVal sDosingChem As String)
        g = Graphics.FromImage(bm)
        g.Clear(Color.White)

        bBlend = bB
        bRecirc = bR
        ' Only scaling type 1 turns on the pH adjustment add-on.
        If nScalingType = 1 Then
            bPhAdj = True
        Else
            bPhAdj = False
        End If
        ' The add-ons run after P1 because they use the nXpos and nYpos values and the pen4 cap
        ' that P1 sets. Later strokes draw over earlier ones.
        P1()
        If bBlend Then AddP1Blend()
        If bRecirc Then AddP1Recirc()
        If bPhAdj Then AddP1PH(sDosingChem)

        bm.Save(System.IO.Path.Combine(Application.StartupPath, "img.gif"), System.Drawing.Imaging.ImageFormat.Gif)
    End Sub
    Private Sub P1()
        ' The centring below uses the measured size of "Pass 1", whatever label is finally drawn.
        Dim sz As SizeF = g.MeasureString("Pass 1", bigF)
        Dim sP1Label As String
        Dim rm As New System.Resources.ResourceManager("ROSA61.Strings", Me.GetType().Assembly)

        On Error GoTo EH

        ' Centres the 90 by 50 box: 600 / 2 - 45 = 255 and 300 / 2 - 25 = 125, so the box spans x
        ' 255 to 345 and y 125 to 175.
        nXpos = bm.Width / 2 - 45
        nYpos = bm.Height / 2 - 25

        Dim s As String

        g.FillRectangle(br, nXpos, nYpos, nWidth, 50)
        g.DrawRectangle(pen3, nXpos, nYpos, nWidth, 50)
        ' The diagonal runs corner to corner across the filled box.
        g.DrawLine(pen3, nXpos, nYpos, nXpos + nWidth, nYpos + 50)
        nX1 = nXpos + 45 - sz.Width / 2
        nY1 = nYpos + 25 - sz.Height / 2
        ' English and Spanish labels are fixed strings, while Chinese is looked up in the
        ' ROSA61.Strings resources. Any other language leaves the label unset.
        s = clsAppRegistry.GetReportLanguage
        If s = "en-US" Then
            sP1Label = "Pass 1"
        End If
        If s = "zh-CN" Then
            Dim sCurrentLocale As String
            sCurrentLocale = System.Globalization.CultureInfo.CurrentCulture.Name
            ' GetString looks up by the thread's UI culture, so the culture is switched to zh-CN
            ' for the lookup and afterwards set from the name of CurrentCulture.
            Threading.Thread.CurrentThread.CurrentUICulture() = New System.Globalization.CultureInfo(s)
            sP1Label = rm.GetString("Pass1")
            Threading.Thread.CurrentThread.CurrentUICulture() = New System.Globalization.CultureInfo(sCurrentLocale)
        End If
        If s = "es" Then
            sP1Label = "Paso 1"
        End If
        g.DrawString(sP1Label, bigF, bbr, nX1, nY1)

        pen4.EndCap = Drawing2D.LineCap.RoundAnchor

        ' Right-hand line from the box's right edge, x 345 to 445 at y 150, with marker 7 at x
        ' 355.
        nX1 = nXpos + nWidth
        nY1 = nYpos + 25
        nX2 = nX1 + 100
        g.DrawLine(pen4, nX1, nY1, nX2, nY1)
        Marker("7", nX1 + nXoffset, nYpos, g)


        ' Line down from the bottom centre at x 300, from y 175 to 225, with marker 5 ten pixels
        ' right of it and just below the box.
        nX1 = nXpos + 45
        nY1 = nYpos + 50
        nX2 = nX1
        nY2 = nY1 + 50
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        Marker("5", nX1 + nXoffset, nY1 + 10, g)


        ' Feed line into the box's left edge, x 155 to 255 at y 150.
        nX1 = nXpos - 100
        nY1 = nYpos + 25
        nX2 = nXpos
        nY2 = nY1
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)


        ' With blending, markers 2 and 3 sit 20 and 80 pixels along the feed line (x 175 and 235).
        ' With recirculation alone only 3 is drawn, and with neither, 2 sits at x 165.
        If bBlend Then
            Marker("2", nX1 + nXoffset * 2, nYpos, g)
            Marker("3", nX1 + nXoffset * 8, nYpos, g)
        ElseIf bRecirc And Not bBlend Then
            Marker("3", nX1 + nXoffset * 8, nYpos, g)
        ElseIf bRecirc And bBlend Then
            Marker("2", nX1 + nXoffset * 2, nYpos, g)
            Marker("3", nX1 + nXoffset * 8, nYpos, g)
        Else
            Marker("2", nX1 + nXoffset, nYpos, g)
        End If

        nX2 = nX1
        nX1 = nX1 - 50
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        Marker("1", nX1 + nXoffset, nYpos, g)

        Exit Sub
' A drawing error is shown in a message box, but DrawP1 still runs the add-ons and saves the
' image.
EH:
        MessageBox.Show(Err.Description, "P1", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    ''' <summary>
    ''' Draws the text inside a thin rectangle sized to its measured extent, truncated to whole
    ''' pixels. The g argument shadows the field, and every call here passes that same field.
    ''' </summary>
    Private Sub Marker(ByVal s As String, ByVal x As Integer, ByVal y As Integer, ByVal g As Graphics)
        Dim p As New Pen(Color.Black, 1)
        Dim b As New SolidBrush(Color.Black)

        Dim sz As SizeF = g.MeasureString(s, stdF)
        g.DrawRectangle(p, x, y, Int(sz.Width), Int(sz.Height))
        g.DrawString(s, stdF, b, x, y)
    End Sub
    Private Sub AddP1Blend()
        On Error GoTo EH
        ' Bypass loop: it rises from the feed line start at x 155 (y 150 to 100), runs right 260
        ' pixels to x 415, then drops onto the right-hand line at y 150, which spans x 345 to 445.
        nX1 = nXpos - 100
        nX2 = nX1
        nY1 = nYpos + 25
        nY2 = nY1 - 50

        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        nY1 = nY2
        nX2 = nX1 + 260
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        nX1 = nX2
        nY2 = nY1 + 50
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)

        ' Marker B sits above the box centre, and marker 8 at the end of the right-hand line,
        ' centred on y 150.
        Marker("B", nXpos + 45, nYpos - 50, g)
        Dim sz As SizeF = g.MeasureString("8", stdF)
        Marker("8", nXpos + nWidth + 100, nYpos + 25 - sz.Height / 2, g)
        Exit Sub
EH:
        MessageBox.Show(Err.Description, "AddP1Blend", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    Private Sub AddP1Recirc()
        ' Vertical return line at x 209 (255 - 50 + 4), rising from y 225 to the feed line at y
        ' 150.
        nX1 = nXpos - 50 + 4
        nX2 = nX1
        nY1 = nYpos + 50 + 50
        nY2 = nY1 - 50 - 25
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)

        Dim sz As SizeF = g.MeasureString("8", stdF)

        ' nY2 becomes 225, the level where the line down from the box ends. Marker 4 is placed one
        ' and a half text heights above it.
        nY1 = nYpos + 25
        nY2 = nY1 + 25 + 50
        Marker("4", nX1 + nXoffset, nY2 - sz.Height * 1.5, g)

        ' Horizontal line at y 225 from x 209 to 329, crossing the bottom of the line down from
        ' the box at x 300. Marker 6 ends it.
        nX2 = nX1 + 120
        nY1 = nY2
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        Marker("6", nX2, nY2 - sz.Height / 2, g)

    End Sub
    Private Sub AddP1PH(ByVal s As String)
        ' Vertical line at x 135 (255 - 150 + 30), from y 75 down to the feed line at y 150, with
        ' the chemical name boxed and centred just above its top.
        nX1 = nXpos - 50 - 100 + 30
        nY1 = nYpos - 50
        nX2 = nX1
        nY2 = nY1 + 75

        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        Dim sz As SizeF = g.MeasureString(s, stdF)
        Marker(s, nX1 - sz.Width / 2, nY1 - sz.Height, g)
    End Sub
End Class
''' <summary>
''' Two-pass counterpart of c1PD, with the same pens, fonts, bitmap size, marker style and output
''' file. The pass boxes sit side by side on one row.
''' </summary>
Public Class c2PD
    Private pen3 As New Pen(Color.Black, 3)
    Private pen4 As New Pen(Color.Black, 3)
    Private br As New SolidBrush(Color.Blue)
    Private bbr As New SolidBrush(Color.Black)
    Private bigF As New Font("Arial", 18)
    Private stdF As New Font("Arial", 10)

    Private Const nFeedLen As Integer = 100
    Private Const nPermLen As Integer = 100
    Private Const nConcLen As Integer = 50
    Private Const nShadow As Integer = 3

    Private Const nWidth As Integer = 90
    Private Const nHeight As Integer = 50

    Private nXpos1 As Integer
    Private nYpos1 As Integer
    Private nXpos2 As Integer
    Private nYpos2 As Integer

    Private nX1 As Integer
    Private nY1 As Integer
    Private nX2 As Integer
    Private nY2 As Integer

    Private g As Graphics

    Private nXoffset As Integer = 10

    Private bBlend As Boolean
    Private bP1C_P1F As Boolean
    Private bP2C_P1F As Boolean
    Private bP2C_P2F As Boolean
    Private bP1PhAdj As Boolean
    Private bP2PhAdj As Boolean

    Private bm As New Bitmap(600, 300)

    ''' <summary>
    ''' The flags are stored before P2 runs because P2 reads bP2C_P1F and bBlend to choose markers.
    ''' Pass-1 pH adjustment follows scaling type 1, while pass-2 adjustment is drawn whenever
    ''' sP2DosingChem is not empty.
    ''' </summary>
    Public Sub DrawP2(ByVal bB As Boolean, ByVal bP1CP1F As Boolean, ByVal bP2CP1F As Boolean, ByVal bP2CP2F As Boolean, ByVal nScalingType As Integer, _
        ByVal sDosingChem As String, ByVal sP2DosingChem As String)
        g = Graphics.FromImage(bm)
        g.Clear(Color.White)

        bBlend = bB
        bP1C_P1F = bP1CP1F
        bP2C_P1F = bP2CP1F
        bP2C_P2F = bP2CP2F
        P2()
        If bBlend Then AddP2Blend()
        If bP1C_P1F Then AddP1C_P1F()
        If nScalingType = 1 Then
            AddP1PH(sDosingChem)
            bP1PhAdj = True
        End If
        If bP2C_P1F Then AddP2C_P1F()
        If sP2DosingChem <> "" Then
            AddP2PH(sP2DosingChem)
            bP2PhAdj = True
        End If
        If bP2C_P2F Then AddP2C_P2F()

        bm.Save(System.IO.Path.Combine(Application.StartupPath, "img.gif"), System.Drawing.Imaging.ImageFormat.Gif)
    End Sub
    Private Sub P2()
        Dim sz As SizeF = g.MeasureString("Pass 1", bigF)
        Dim sP1Label As String
        Dim sP2Label As String
        Dim rm As New System.Resources.ResourceManager("ROSA61.Strings", Me.GetType().Assembly)
        Dim sCurrentLocale As String

        On Error GoTo EH

        ' Box 1 sits at x 150 (600 / 4), y 125. Box 2 sits at x 150 * 2.4 = 360 and a fixed y of
        ' 125, so the boxes span x 150 to 240 and 360 to 450 on the same row.
        nXpos1 = bm.Width / 4
        nYpos1 = bm.Height / 2 - 25

        nXpos2 = nXpos1 * 2.4
        nYpos2 = 125
        Dim s As String
        s = clsAppRegistry.GetReportLanguage
        If s = "en-US" Then
            sP1Label = "Pass 1"
            sP2Label = "Pass 2"
        End If
        If s = "zh-CN" Then
            sCurrentLocale = System.Globalization.CultureInfo.CurrentCulture.Name
            Threading.Thread.CurrentThread.CurrentUICulture() = New System.Globalization.CultureInfo(s)
            sP1Label = rm.GetString("Pass1")
            sP2Label = rm.GetString("Pass2")
            Threading.Thread.CurrentThread.CurrentUICulture() = New System.Globalization.CultureInfo(sCurrentLocale)
        End If
        If s = "es" Then
            sP1Label = "Paso 1"
            sP2Label = "Paso 2"
        End If

        g.FillRectangle(br, nXpos1, nYpos1, nWidth, 50)
        g.DrawRectangle(pen3, nXpos1, nYpos1, nWidth, 50)
        g.DrawLine(pen3, nXpos1, nYpos1, nXpos1 + nWidth, nYpos1 + 50)
        nX1 = nXpos1 + 45 - sz.Width / 2
        nY1 = nYpos1 + 25 - sz.Height / 2
        g.DrawString(sP1Label, bigF, bbr, nX1, nY1)

        g.FillRectangle(br, nXpos2, nYpos2, nWidth, 50)
        g.DrawRectangle(pen3, nXpos2, nYpos2, nWidth, 50)
        g.DrawLine(pen3, nXpos2, nYpos2, nXpos2 + nWidth, nYpos2 + 50)
        nX1 = nXpos2 + 45 - sz.Width / 2
        nY1 = nYpos2 + 25 - sz.Height / 2
        g.DrawString(sP2Label, bigF, bbr, nX1, nY1)

        ' Feed line from x 50 to 150 at y 150. nY1 and nY2 stay at 150 for the next two horizontal
        ' lines.
        nX1 = nXpos1 - 100
        nX2 = nXpos1
        nY1 = nYpos1 + 25
        nY2 = nY1

        pen4.EndCap = Drawing2D.LineCap.RoundAnchor
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)

        ' When pass 2 returns to the pass-1 feed, markers 1, 2 and 3 sit at x 60, 95 and 130;
        ' otherwise only 1 and 3 are drawn.
        If bP2C_P1F Then
            Marker("1", nX1 + nXoffset, nYpos1, g)
            Marker("2", nX1 + nXoffset * 4.5, nYpos1, g)
            Marker("3", nX1 + nXoffset * 8, nYpos1, g)
        Else
            Marker("1", nX1 + nXoffset, nYpos1, g)
            Marker("3", nX1 + nXoffset * 8, nYpos1, g)
        End If

        ' Line between the passes, x 240 to 360 at y 150. Its markers sit at x 247, 308 (2A, only
        ' with blending) and 334.
        nX1 = nXpos1 + nWidth
        nX2 = nXpos2

        pen4.EndCap = Drawing2D.LineCap.RoundAnchor
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)

        Marker("7 or 1A", nX1 + 7, nYpos1, g)
        If bBlend Then Marker("2A", nX1 + nXoffset * 6.8, nYpos1, g)
        Marker("3A", nX1 + nXoffset * 9.4, nYpos1, g)

        ' Output line from box 2, x 450 to 550, with marker 7A at x 460.
        nX1 = nXpos2 + nWidth
        nX2 = nX1 + 100
        pen4.EndCap = Drawing2D.LineCap.RoundAnchor
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)

        Marker("7A", nX1 + nXoffset, nYpos1, g)


        nX1 = nXpos1 + 45
        nX2 = nX1
        nY1 = nYpos1 + 50
        nY2 = nY1 + 50
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        Marker("5", nX1 + nXoffset, nY1 + 10, g)

        ' The pass-2 line down runs 100 pixels to y 275, the level used by the pass-2 return
        ' lines, while the pass-1 line stops at y 225.
        nX1 = nXpos2 + 45
        nX2 = nX1
        nY1 = nYpos1 + 50
        nY2 = nY1 + 100
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        Marker("5A", nX1 + nXoffset, nY1 + 10, g)

        Exit Sub
EH:
        MessageBox.Show(Err.Description, "P2", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    Private Sub Marker(ByVal s As String, ByVal x As Integer, ByVal y As Integer, ByVal g As Graphics)
        Dim p As New Pen(Color.Black, 1)
        Dim b As New SolidBrush(Color.Black)

        Dim sz As SizeF = g.MeasureString(s, stdF)
        g.DrawRectangle(p, x, y, Int(sz.Width), Int(sz.Height))
        g.DrawString(s, stdF, b, x, y)
    End Sub
    Private Sub AddP2Blend()
        On Error GoTo EH
        ' The bypass starts midway between the boxes: 240 + (360 - 240) / 2 = 300. It rises to y
        ' 100, runs right to x 520 and drops onto the output line.
        nX1 = nXpos1 + nWidth + (nXpos2 - (nXpos1 + nWidth)) / 2
        nX2 = nX1
        nY1 = nYpos2 + 25
        nY2 = nY1 - 50

        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        nY1 = nY2
        nX2 = nX1 + 220
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        nX1 = nX2
        nY2 = nY1 + 50
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)

        Marker("B", nXpos2 + 45, nYpos2 - 50, g)
        Dim sz As SizeF = g.MeasureString("8", stdF)
        Marker("8", nXpos2 + nWidth + 100, nYpos2 + 25 - sz.Height / 2, g)
        Exit Sub
EH:
        MessageBox.Show(Err.Description, "AddP2Blend", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    Private Sub AddP1C_P1F()
        ' Pass-1 return at y 225: a stub right to x 225 carries marker 6, then a line runs left
        ' from x 195 to 117 and rises at x 117 to the feed line.
        nX1 = nXpos1 + 45
        nX2 = nX1 + 30
        nY1 = nYpos1 + 50 + 50
        nY2 = nY1
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        Dim sz As SizeF = g.MeasureString("6", stdF)
        Marker("6", nX2, nY1 - sz.Height / 2, g)

        nX2 = nXpos1 - 33
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)

        nX1 = nX2
        nX2 = nX1
        nY2 = nYpos1 + 25
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        nY1 = nYpos1 + 50 + 10
        Marker("4", nX2 + nXoffset, nY1, g)
    End Sub
    Private Sub AddP1PH(ByVal s As String)
        ' Pass-1 dosing line at x 80, from y 75 down to the feed line, with the chemical label
        ' above it.
        nX1 = nXpos1 - 70
        nY1 = nYpos1 - 50
        nX2 = nX1
        nY2 = nY1 + 75

        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        Dim sz As SizeF = g.MeasureString(s, stdF)
        Marker(s, nX1 - sz.Width / 2, nY1 - sz.Height, g)
    End Sub

    Private Sub AddP2PH(ByVal s As String)
        ' Pass-2 dosing line at x 267, rising from y 195 to the inter-pass line at y 150, with the
        ' label boxed below its lower end.
        nX1 = nXpos1 + 117
        nY1 = nYpos1 + 70
        nX2 = nX1
        nY2 = nYpos1 + 25

        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        Dim sz As SizeF = g.MeasureString(s, stdF)
        Marker(s, nX1 - sz.Width / 2, nY1, g)
    End Sub
    Private Sub AddP2C_P1F()
        ' Pass-2 return to the pass-1 feed at y 275: a stub to x 435 carries marker 6A, a line
        ' runs left to x 84, then rises to the feed line, with marker R near x 60.
        nX1 = nXpos2 + 45
        nX2 = nX1 + 30
        nY1 = nYpos1 + 50 + 100
        nY2 = nY1
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        Dim sz As SizeF = g.MeasureString("6A", stdF)
        Marker("6A", nX2, nY1 - sz.Height / 2, g)

        nX2 = nXpos1 - 66
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)

        nX1 = nX2
        nX2 = nX1
        nY2 = nYpos1 + 25
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        nX1 = nXpos1 - 100 + nXoffset
        nY1 = nYpos1 + 50 + 10
        Marker("R", nX1, nY1, g)

    End Sub
    Private Sub AddP2C_P2F()
        ' Pass-2 return to its own feed at y 225: a line runs left from x 405 to 333, then rises
        ' to the inter-pass line, with marker 4A at x 343.
        nX1 = nXpos2 + 45
        nY1 = nYpos2 + 50 + 50
        nX2 = nX1 - 72
        nY2 = nY1
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)

        nX1 = nX2
        nX2 = nX1
        nY2 = nYpos2 + 25
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        nY1 = nYpos2 + 50 + 10
        Marker("4A", nX1 + nXoffset, nY1, g)

        ' Draws the same 6A stub as AddP2C_P1F, so when both returns are on, the marker is drawn
        ' twice in one place.
        nX1 = nXpos2 + 45
        nX2 = nX1 + 30
        nY1 = nYpos1 + 50 + 100
        nY2 = nY1
        g.DrawLine(pen4, nX1, nY1, nX2, nY2)
        Dim sz As SizeF = g.MeasureString("6A", stdF)
        Marker("6A", nX2, nY1 - sz.Height / 2, g)
    End Sub
End Class
