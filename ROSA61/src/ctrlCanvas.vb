''' <summary>
''' Defines a side-feed data holder and a set of WinForms controls that draw a system diagram:
''' streams, stages, pumps, valves, degasifiers, labels and arrowheads. Most shapes take a
''' cSmartStream or cSmartStage and size and place themselves from its bounds, so that control must
''' already be positioned when the shape is built. Custom outlines come from Region clipping or from
''' Paint handlers. Clicking a stage highlights it, records the pass and stage in shared variables
''' and pushes that choice into controls found by name on the enclosing tab page.
''' </summary>
Public Class cSideFeed

    Private mvarDosing_Amt As cQty
    Private mvarPH As Double
    Private mvarDegasData As Double
    Private mvarDegasOpt As Short
    Private mvarDosing_Chem As cDesc

    ''' <summary>
    ''' Lazy getter: a Nothing field, whether never set or set to Nothing, is replaced with a new
    ''' cDesc, so this never returns Nothing; Dosing_Amt works the same way.
    ''' </summary>
    Public Property Dosing_Chem() As cDesc
        Get
            If mvarDosing_Chem Is Nothing Then
                mvarDosing_Chem = New cDesc
            End If
            Return mvarDosing_Chem
        End Get
        Set(ByVal value As cDesc)
            mvarDosing_Chem = value
        End Set
    End Property

    Public Property PH() As Double
        Get
            Return mvarPH
        End Get
        Set(ByVal value As Double)
            mvarPH = value
        End Set
    End Property

    Public Property DegasData() As Double
        Get
            Return mvarDegasData
        End Get
        Set(ByVal value As Double)
            mvarDegasData = value
        End Set
    End Property

    Public Property DegasOption() As Short
        Get
            Return mvarDegasOpt
        End Get
        Set(ByVal value As Short)
            mvarDegasOpt = value
        End Set
    End Property

    Public Property Dosing_Amt() As cQty
        Get
            If mvarDosing_Amt Is Nothing Then
                mvarDosing_Amt = New cQty
            End If
            Return mvarDosing_Amt
        End Get
        Set(ByVal value As cQty)
            mvarDosing_Amt = value
        End Set
    End Property
End Class

Public Class cArrowhead
    Inherits Control

    Dim nTargetCenter As Short
    Dim nEndpoint As Short
    Dim sDirection As String        'A string - "R","D","L"

    Public Sub New(ByVal s As cSmartStream, ByVal sDir As String)
        sDirection = sDir
        ' R and L centre on the stream's vertical middle, D on its horizontal middle; R uses the
        ' right edge, L the left edge and D the bottom edge. Any other string leaves both values
        ' at 0. Example: Top 100 and Height 5 give 102.5, which conversion to Short rounds to
        ' even, 102.
        Select Case sDir
            Case "R"
                nTargetCenter = s.Top + s.Height / 2
                nEndpoint = s.Left + s.Width
            Case "D"
                nTargetCenter = s.Left + s.Width / 2
                nEndpoint = s.Top + s.Height
            Case "L"
                nTargetCenter = s.Top + s.Height / 2
                nEndpoint = s.Left
        End Select
        'Color it
        Me.BackColor = s.BackColor
    End Sub


    ''' <summary>
    ''' Geometry is applied only here, not in the constructor, so the arrowhead has no size or place
    ''' until this is called; it becomes a 10 by 10 box clipped to a triangle pointing in
    ''' sDirection.
    ''' </summary>
    Public Sub AddArrowhead()
        Dim p1, p2, p3, p4 As Point
        Dim oPoints(4) As Point

        Me.Width = 10
        Me.Height = 10
        ' R sits just past the stream's right edge, L so its right side meets the stream's left
        ' edge, and D just below the bottom edge, each centred on nTargetCenter: centre 102 gives
        ' Top 102 - 5 = 97.
        If sDirection = "R" Then
            p1 = New Point(10, 5)
            p2 = New Point(0, 0)
            p3 = New Point(0, 10)
            p4 = New Point(10, 5)
            Me.Left = nEndpoint
            Me.Top = nTargetCenter - Me.Height / 2
        End If
        If sDirection = "D" Then
            p1 = New Point(0, 0)
            p2 = New Point(5, 10)
            p3 = New Point(10, 0)
            p4 = New Point(0, 0)
            Me.Top = nEndpoint
            Me.Left = nTargetCenter - Me.Width / 2
        End If
        If sDirection = "L" Then
            p1 = New Point(0, 5)
            p2 = New Point(10, 10)
            p3 = New Point(10, 0)
            p4 = New Point(0, 5)
            Me.Left = nEndpoint - Me.Width
            Me.Top = nTargetCenter - Me.Height / 2
        End If
        oPoints(0) = p1
        oPoints(1) = p2
        oPoints(2) = p3
        oPoints(3) = p4

        ' The polygon becomes the control's Region, so only the triangle is drawn and receives
        ' mouse input.
        Dim oPath As New System.Drawing.Drawing2D.GraphicsPath
        oPath.AddPolygon(oPoints)
        Me.Region = New Region(oPath)

    End Sub
End Class

Public Class cSmartDegas
    Inherits Control

    Dim myTT As New ToolTip

    ''' <summary>
    ''' Sized from the stream thickness, four times its height wide and three times tall, centred
    ''' vertically on it at position nLeft: stream Top 100 and Height 6 give a 24 by 18 box with Top
    ''' 100 + 3 - 9 = 94.
    ''' </summary>
    Sub New(ByVal S As cSmartStream, ByVal nLeft As Short)
        'note that Sub New() always called with new object, not object.New()
        Me.Width = S.Height * 4
        Me.Height = S.Height * 3
        Me.Top = S.Top + S.Height / 2 - Me.Height / 2
        Me.Left = nLeft
        Me.Name = "Degasifier"
        myTT.SetToolTip(Me, "Degasifier reduces CO2 levels in water.")
        Me.BackColor = Color.OrangeRed
    End Sub
End Class

Public Class cSmartLabel
    Inherits Label

    Dim myTT As New ToolTip

    Sub New(ByVal s As String, ByVal nLeft As Short, ByVal nTop As Short, ByVal sTT As String)
        'note that Sub New() always called with new object, not object.New()
        Me.Top = nTop
        Me.Left = nLeft
        Me.Text = s
        myTT.SetToolTip(Me, sTT)
        Me.AutoSize = True
    End Sub
End Class


Public Class cSmartPump
    Inherits Control

    Dim myTT As New ToolTip
    ''' <summary>
    ''' Pump diameter in pixels, used for the width, the height, the left offset and the clip
    ''' ellipse.
    ''' </summary>
    Dim sngDiameter As Single = CSng(12)
    Dim sStage As String

    ''' <summary>
    ''' Places the pump two diameters (24 pixels) left of the stage and centres it vertically, and
    ''' the ellipse region clips the square control to a circle: stage Top 50 and Height 40 give Top
    ''' 50 + 20 - 6 = 64.
    ''' </summary>
    Sub New(ByVal S As cSmartStage, ByVal str As String)
        'note that Sub New() always called with new object, not object.New()
        Me.BackColor = Color.Green
        Me.Left = S.Left - sngDiameter * 2
        Me.Width = sngDiameter   'relying on control's tendency to leave pump in circular shape
        Me.Height = sngDiameter
        Me.Top = S.Top + S.Height / 2 - sngDiameter / 2

        Dim PumpRegion As New System.Drawing.Drawing2D.GraphicsPath
        PumpRegion.AddEllipse(0, 0, sngDiameter, sngDiameter)
        Me.Region = New Region(PumpRegion)

        myTT.SetToolTip(Me, str)
        sStage = S.Name

    End Sub
End Class

Public Class cSmartStage
    Inherits Control

    Dim myTT As New ToolTip
    Public bActive As Boolean
    Public sngBackPressure, sngPumpPressure As Single
    Public nElements, nPVs As Short
    Public sElement, sBaseProduct As String
    Public sUnit As String

    Sub New(ByVal s As String, ByVal nTop As Short, ByVal nLeft As Short, ByVal nWidth As Short, ByVal nHeight As Short, ByVal sE As String, ByVal sBaseProd As String, ByVal nE As Short, ByVal nPV As Short, ByVal sngPP As Single, ByVal sngBP As Single, ByVal sPUnit As String)
        'note that Sub New() always called with new object, not object.New()
        Me.Width = nWidth
        Me.Height = nHeight
        Me.Top = nTop
        Me.Left = nLeft
        Me.Name = s     ' eg: P1S1
        sElement = sE
        sBaseProduct = sBaseProd
        nElements = nE
        nPVs = nPV
        sngBackPressure = sngBP
        sngPumpPressure = sngPP
        sUnit = sPUnit
        Me.BackColor = rgbInActiveColor
        ' Called last because it reads the name, counts and element assigned just above.
        Call BuildTooltipInfo()
    End Sub

    ''' <summary>
    ''' Replaces the tooltip from BuildTooltipInfo with the element, the counts and both pressures,
    ''' each pressure followed by sUnit.
    ''' </summary>
    Public Sub UpdateContents()
        Dim sText As String

        sText = "Element: " & sElement & vbCrLf
        sText = sText & "Count=" & CStr(nElements) & " PV=" & CStr(nPVs) & vbCrLf
        sText = sText & "Back Pressure=" & CStr(sngBackPressure) & " " & sUnit & vbCrLf
        sText = sText & "Pump Pressure=" & CStr(sngPumpPressure) & " " & sUnit
        myTT.SetToolTip(Me, sText)
    End Sub

    ''' <summary>
    ''' Three count cases apply: one element in one vessel, several elements in one vessel, or
    ''' several vessels, where the total shown is nElements times nPVs (4 and 3 give 12). If no case
    ''' matches, for example nElements of 0 with one vessel, only the element line remains, after a
    ''' leading line break.
    ''' </summary>
    Public Sub BuildTooltipInfo()
        Dim sText As String

        ' For the zh-CN culture the same cases use strings from the ROSA61.Strings resources in
        ' place of the English text.
        If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
            Dim rsrcMgr As New System.Resources.ResourceManager("ROSA61.Strings", Me.GetType().Assembly)
            If nElements = 1 And nPVs = 1 Then
                sText = Me.Name & " - " & rsrcMgr.GetString("containsSingle")
            End If
            If nElements > 1 And nPVs = 1 Then
                sText = Me.Name & " - " & rsrcMgr.GetString("contains") & " " & CStr(nElements)
            End If
            If nPVs > 1 Then
                sText = Me.Name & " - " & rsrcMgr.GetString("contains") & " " & CStr(nElements * nPVs) & " " & rsrcMgr.GetString("elementsDist")
            End If
            sText = sText & vbCrLf & rsrcMgr.GetString("Element") & sElement
        Else
            If nElements = 1 And nPVs = 1 Then
                sText = Me.Name & " - contains a single element."
            End If
            If nElements > 1 And nPVs = 1 Then
                sText = Me.Name & " - contains " & CStr(nElements) & " elements in a single vessel."
            End If
            If nPVs > 1 Then
                sText = Me.Name & " - contains " & CStr(nElements * nPVs) & " elements, distributed among " & CStr(nPVs) & " parallel vessels."
            End If
            sText = sText & vbCrLf & "Element=" & sElement
        End If

        myTT.SetToolTip(Me, sText)
    End Sub

    'Tooltip is unique based on rectangle id and adds info to stage
    Private Sub cSmartStage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        On Error GoTo L1
        Dim i As Short
        Dim cb As ComboBox
        Dim j, iStageNum As Short
        Dim rb As RadioButton
        Dim sStr As String
        Dim frmTemp As TabPage
        Dim g As GroupBox


        'Set the active stage
        'Need to reset the active flag on ALL rectangles
        For i = 0 To Parent.Controls.Count - 1
            ' Each sibling whose name starts with P1 or P2 is recoloured as inactive before this
            ' stage is coloured active, so this stage is the only highlighted one among them.
            If Parent.Controls(i).Name.StartsWith("P1") Or Parent.Controls(i).Name.StartsWith("P2") Then
                Parent.Controls(i).BackColor = rgbInActiveColor
            End If
        Next i
        Me.BackColor = rgbActiveColor
        Me.bActive = True
        sCurrentActiveStage = Me.Name

        'NOTE: Toggles button in CompositeFactors Tab:
        '   ->Pass 1, Stage X...
        '   ->Pass 2, Stage X...
        bOkPassUpdate = True  'This prevents comboboxes from getting cleared on "RaisesComboIndexChanged"
        ' The pass comes from the name prefix, and any name not starting with P1 counts as pass 2.
        If Me.Name.StartsWith("P1") Then
            nCurrentPass = 1
        Else
            nCurrentPass = 2
        End If

        'Retrieve the stage number from the stage name...
        sStr = Me.Name
        ' The stage number is the text from the fourth character on: for P1S2 this is 2; a
        ' non-numeric tail leaves nCurrentStage unchanged.
        If IsNumeric(sStr.Substring(3)) Then
            nCurrentStage = CShort(sStr.Substring(3))
        End If

        'Look up the appropriate group box on the specified tabpage
        frmTemp = Me.Parent.Parent.Parent  'This is a TabPage
        ' Walks three parents up to the tab page, where a parent that is not a TabPage raises an
        ' error handled at L1, then checks the radio button in grpCP that matches nCurrentPass.
        For i = 0 To frmTemp.Controls.Count - 1
            If frmTemp.Controls(i).Name = "grpCP" Then
                g = frmTemp.Controls(i)
                Select Case nCurrentPass
                    Case 1
                        For j = 0 To g.Controls.Count - 1
                            If g.Controls(j).Name = "rbCurrentPass1" Then
                                rb = g.Controls(j)
                                rb.Checked = True
                                Exit For
                            End If
                        Next
                    Case 2
                        For j = 0 To g.Controls.Count - 1
                            If g.Controls(j).Name = "rbCurrentPass2" Then
                                rb = g.Controls(j)
                                rb.Checked = True
                                Exit For
                            End If
                        Next
                End Select
                Exit For
            End If      'end if CP
        Next i

        'Update Stage Configuration combo control
        'Need the grpStageConfig control
        For i = 0 To frmTemp.Controls.Count - 1
            If frmTemp.Controls(i).Name = "grpStageConfig" Then
                g = frmTemp.Controls(i)
                'Look up the stage combo box in this group
                For j = 0 To g.Controls.Count - 1
                    ' Only the last character of the name is read as the stage number: P1S3 gives
                    ' 3 and SelectedIndex 2. A non-digit gives 0, so SelectedIndex becomes -1 and
                    ' the selection clears; a number above the item count is logged instead.
                    If g.Controls(j).Name = "cboStageInPass" Then
                        cb = g.Controls(j)
                        'Must reverse lookup the index number based on the stage name
                        iStageNum = CShort(Val(Me.Name(Me.Name.Length - 1)))       'Last character of stage name is stage number
                        'Error checking on iStageNum out of range
                        If cb.Items.Count >= iStageNum Then

                            cb.SelectedIndex = iStageNum - 1    'show first/second/thrid, etc. stage combobox
                        Else
                            'The stagecombo is out of whack with the stage
                            PrintLine(RosaMain.LogFile, "Problem with stage combo.")
                            PrintLine(RosaMain.LogFile, "cbx.Items.Count=" & cb.Items.Count & " Current=" & iStageNum)
                        End If
                        Exit For
                    End If
                Next
            End If
        Next i

        'find the elements combo
        For j = 0 To g.Controls.Count - 1
            ' Selects the item in g's elements combo that exactly matches sElement;
            ' FindStringExact returns -1 when nothing matches, which clears the selection.
            If g.Controls(j).Name = "cboElements" Then
                'Get cboElements:
                cb = g.Controls(j)
                'set the elementcombo to the correct element
                cb.SelectedIndex = cb.FindStringExact(sElement)
                Exit Sub
            End If
        Next j

        Exit Sub
L1:
        ' Any runtime error in the handler, such as a failed cast or a missing control, lands here
        ' and is logged with the handler name; changes made before the error stay in effect.
        EH.LogError(Err, "cSmartStage:Click")
    End Sub

    'This routine draws the quadrants
    Private Sub cSmartStage_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim gr As Graphics

        'Creates new pens to draw outlines and line separators
        Dim pThinBlack As Pen = New Pen(System.Drawing.Color.Black, 1)
        Dim pThickBlack As Pen = New Pen(System.Drawing.Color.Black, 2)

        'Draws thick black rectangle around the control and a thin diagonal line
        gr = e.Graphics
        ' Width - 1 and Height - 1 keep the right and bottom edges of the border inside the
        ' control, and the diagonal runs from near the bottom-left to the top-right.
        gr.DrawRectangle(pThickBlack, 0, 0, Me.Width - 1, Me.Height - 1)
        gr.DrawLine(pThinBlack, 0, Me.Height - 2, Me.Width, 0)

        pThinBlack.Dispose()
        pThickBlack.Dispose()
    End Sub
End Class

Public Class cSmartStream
    Inherits Control
    Dim myTT As New ToolTip

    Sub New(ByVal s As String, ByVal nLeft As Short, ByVal nTop As Short, ByVal nWidth As Short, ByVal nHeight As Short)
        'note that Sub New() always called with new object, not object.New()
        Me.Width = nWidth
        Me.Height = nHeight
        Me.Top = nTop
        Me.Left = nLeft
        Me.Name = s
        myTT.SetToolTip(Me, Me.Name)
    End Sub
End Class

Public Class cSmartValve
    Inherits Control
    Const Vsize As Integer = 6
    Dim MyTT As New ToolTip

    Sub New(ByVal S As cSmartStream, ByVal sTT As String, ByVal sStageName As String)
        'note that Sub New() always called with new object, not object.New()
        Me.BackColor = Color.Blue
        ' Four times as wide as the stream, centred on it horizontally, 6 pixels tall, with Top
        ' two pixels below the stream top: stream Left 50 and Width 4 give Width 16 and Left 50 +
        ' 2 - 8 = 44.
        Me.Width = S.Width * 4
        Me.Left = S.Left + S.Width / 2 - Me.Width / 2
        Me.Height = Vsize
        Me.Top = S.Top + Vsize / 2 - 1
        Me.Name = sStageName + " Backpressure Valve"
        MyTT.SetToolTip(Me, sTT)
    End Sub

    Private Sub cSmartValve_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim gr As Graphics

        'Draw a box and two diagonals to make a bowtie
        Dim pThinBlack As Pen = New Pen(System.Drawing.Color.Black, 1)

        gr = e.Graphics()
        gr.DrawRectangle(pThinBlack, 0, 0, Me.Width - 1, Me.Height - 1)
        gr.DrawLine(pThinBlack, 0, Me.Height - 2, Me.Width, 0)
        gr.DrawLine(pThinBlack, 0, 0, Me.Width, Me.Height - 1)

        pThinBlack.Dispose()
    End Sub
End Class
