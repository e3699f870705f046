' Stand-in for the ComponentOne grid library C1.Win.C1TrueDBGrid, which is not available here.
' It holds only the members this program calls and hands the grid work to a WinForms DataGridView:
' the bound table's rows and columns are shown, cells can be edited, and the captions, widths,
' Locked, Visible and alignment the code sets are kept per column index and applied on each binding.
Namespace Global.C1.Win.C1TrueDBGrid

    Public Enum AlignHorzEnum
        Near
        Center
        Far
    End Enum
    Public Enum CellStyleFlag
        AllCells
    End Enum
    Public Enum DirectionAfterEnterEnum
        MoveDown
    End Enum
    Public Enum MarqueeEnum
        DottedCellBorder
    End Enum
    Public Enum RowSizingEnum
        None
    End Enum
    Public Enum ExposeCellModeEnum
        Normal
    End Enum
    Public Enum FlatModeEnum
        Standard
    End Enum
    Public Enum LineStyleEnum
        Solid
    End Enum

    Public Class ColEventArgs
        Inherits EventArgs
        Private ReadOnly nCol As Integer
        Public Sub New(ByVal colIndex As Integer)
            nCol = colIndex
        End Sub
        Public ReadOnly Property ColIndex() As Integer
            Get
                Return nCol
            End Get
        End Property
    End Class

    Public Class Style
        Public Font As Font
        Friend Owner As C1DisplayColumn
        Private eAlign As AlignHorzEnum
        Public Property HorizontalAlignment() As AlignHorzEnum
            Get
                Return eAlign
            End Get
            Set(ByVal value As AlignHorzEnum)
                eAlign = value
                If Owner IsNot Nothing Then Owner.Apply()
            End Set
        End Property
    End Class

    Public Class GridLines
        Public Color As Color
        Public Style As LineStyleEnum
    End Class

    Public Class PrintInfo
        Public MaxRowHeight, PageFooterHeight, PageHeaderHeight As Integer
        Public PageFooter, PageHeader, ProgressCaption As String
        Public OwnerDrawPageFooter, OwnerDrawPageHeader, PrintHorizontalSplits, RepeatColumnFooters, RepeatColumnHeaders, RepeatGridHeader, RepeatSplitHeaders, ShowOptionsDialog, ShowProgressForm, ShowSelection, UseGridColors As Boolean
    End Class

    Public Class UIStrings
        Public Content() As String
    End Class

    Public Class PrintPreviewWinSettings
        Public AllowSizing, ToolBars As Boolean
        Public Caption As String
        Public Location As Point
        Public Size As Size
        Public ZoomFactor As Double
        Public ReadOnly UIStrings As New UIStrings
    End Class

    ''' <summary>
    ''' The settings of one column, by its index in the bound list. They serve both Columns (Caption)
    ''' and Splits(0).DisplayColumns, and outlive a new binding.
    ''' </summary>
    Public Class C1DisplayColumn
        Private ReadOnly oGrid As C1TrueDBGrid
        Private ReadOnly nIndex As Integer
        Private sCaption As String
        Private nWidth As Integer = -1
        Private bLocked As Boolean
        Private bVisible As Boolean = True
        Public ReadOnly Style As New Style

        Friend Sub New(ByVal grid As C1TrueDBGrid, ByVal index As Integer)
            oGrid = grid
            nIndex = index
            Style.Owner = Me
        End Sub

        Public Property Caption() As String
            Get
                Return sCaption
            End Get
            Set(ByVal value As String)
                sCaption = value
                Apply()
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return nWidth
            End Get
            Set(ByVal value As Integer)
                nWidth = value
                Apply()
            End Set
        End Property

        Public Property Locked() As Boolean
            Get
                Return bLocked
            End Get
            Set(ByVal value As Boolean)
                bLocked = value
                Apply()
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return bVisible
            End Get
            Set(ByVal value As Boolean)
                bVisible = value
                Apply()
            End Set
        End Property

        ''' <summary>Sizes the column once to its header and cells.</summary>
        Public Sub AutoSize()
            If nIndex >= oGrid.Grid.Columns.Count Then Exit Sub
            oGrid.Grid.AutoResizeColumn(nIndex, DataGridViewAutoSizeColumnMode.AllCells)
            nWidth = oGrid.Grid.Columns(nIndex).Width
        End Sub

        ''' <summary>Writes the settings to the DataGridView column, once that column exists.</summary>
        Friend Sub Apply()
            If nIndex >= oGrid.Grid.Columns.Count Then Exit Sub
            Dim gc As DataGridViewColumn = oGrid.Grid.Columns(nIndex)
            If sCaption IsNot Nothing Then gc.HeaderText = sCaption
            If nWidth >= 0 Then gc.Width = Math.Max(nWidth, gc.MinimumWidth)
            gc.ReadOnly = bLocked Or Not oGrid.AllowUpdate
            gc.Visible = bVisible
            gc.SortMode = IIf(oGrid.AllowSort, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
            gc.DefaultCellStyle.Alignment = Choose(Style.HorizontalAlignment + 1, DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleRight)
        End Sub
    End Class

    Public Class C1ColumnCollection
        Private ReadOnly oGrid As C1TrueDBGrid
        Private ReadOnly colItems As New List(Of C1DisplayColumn)

        Friend Sub New(ByVal grid As C1TrueDBGrid)
            oGrid = grid
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As C1DisplayColumn
            Get
                ' An index past the end adds new settings slots until that index exists, instead
                ' of raising as an index out of range in the real collection would.
                Do While colItems.Count <= index
                    colItems.Add(New C1DisplayColumn(oGrid, colItems.Count))
                Loop
                Return colItems(index)
            End Get
        End Property

        ''' <summary>A column by its name in the bound list.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As C1DisplayColumn
            Get
                Dim props As System.ComponentModel.PropertyDescriptorCollection = ListBindingHelper.GetListItemProperties(oGrid.DataSource)
                Dim i As Integer = props.IndexOf(props.Find(name, True))
                If i < 0 Then Throw New ArgumentException("No column named " & name)
                Return Item(i)
            End Get
        End Property
    End Class

    Public Class Split
        Private ReadOnly oCols As C1ColumnCollection
        Friend Sub New(ByVal cols As C1ColumnCollection)
            oCols = cols
        End Sub
        Public ReadOnly Property DisplayColumns() As C1ColumnCollection
            Get
                Return oCols
            End Get
        End Property
    End Class

    Public Class SelectedRowCollection
        Private ReadOnly oGrid As DataGridView
        Friend Sub New(ByVal grid As DataGridView)
            oGrid = grid
        End Sub
        Public Sub Add(ByVal row As Integer)
            oGrid.Rows(row).Selected = True
        End Sub
    End Class

    Public Class C1TrueDBGrid
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Friend ReadOnly Grid As New DataGridView
        Public ReadOnly Columns As C1ColumnCollection
        Public ReadOnly Splits As New List(Of Split)
        Public ReadOnly SelectedRows As SelectedRowCollection
        Public ReadOnly Images As New List(Of Image)
        Public ReadOnly RowDivider As New GridLines
        ''' <summary>
        ''' These settings are only held, and nothing in this stub prints or previews, whereas the
        ''' real grid uses them when it prints or shows a print preview.
        ''' </summary>
        Public ReadOnly PrintInfo As New PrintInfo
        Public ReadOnly PreviewInfo As New PrintPreviewWinSettings

        ' Set by the designer; AllowAddNew, AllowColMove, AllowDelete, AllowSort, AllowUpdate,
        ' BorderStyle, ColumnHeaders and RecordSelectors are handed to the DataGridView, the others are kept.
        Public AllowAddNew, AllowArrows, AllowColMove, AllowColSelect, AllowDelete, AllowDrag, AllowFilter, AllowHorizontalSplit, AllowRowSelect, AllowSort, AllowUpdate, AllowUpdateOnBlur, AllowVerticalSplit, AlternatingRows As Boolean
        Public ColumnFooters, ColumnHeaders, EditDropDown, EmptyRows, ExtendRightColumn, FetchRowStyles, FilterBar, GroupByAreaVisible, RecordSelectors, ScrollTips, ScrollTrack, SpringMode, TabAcrossSplits, WrapCellPointer As Boolean
        Public CaptionHeight, CellTipsDelay, CellTipsWidth, DefColWidth, LinesPerRow, RecordSelectorWidth, ViewCaptionWidth, ViewColumnWidth As Integer
        Public Caption, GroupByCaption, PropBag As String
        Public CollapseColor, ExpandColor, RowSubDividerColor As Color
        Public PictureAddnewRow, PictureCurrentRow, PictureFilterBar, PictureFooterRow, PictureHeaderRow, PictureModifiedRow, PictureStandardRow As Image
        Public BorderStyle As BorderStyle
        Public ChildGrid As C1TrueDBGrid
        Public ExposeCellMode As ExposeCellModeEnum
        Public FlatStyle As FlatModeEnum
        Public MarqueeStyle As MarqueeEnum
        Public DirectionAfterEnter As DirectionAfterEnterEnum
        Public AllowRowSizing As RowSizingEnum

        ''' <summary>Raised after a user's edit has changed a cell and reached the bound row.</summary>
        Public Event AfterColUpdate(ByVal sender As Object, ByVal e As ColEventArgs)

        Private oEditValue As Object

        Public Sub New()
            Columns = New C1ColumnCollection(Me)
            Splits.Add(New Split(Columns))
            SelectedRows = New SelectedRowCollection(Grid)
            Grid.Dock = DockStyle.Fill
            Controls.Add(Grid)
            AddHandler Grid.DataBindingComplete, AddressOf Grid_DataBindingComplete
            AddHandler Grid.CellBeginEdit, AddressOf Grid_CellBeginEdit
            AddHandler Grid.CellEndEdit, AddressOf Grid_CellEndEdit
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        ''' <summary>
        ''' AllowAddNew, AllowDelete, AllowColMove, ColumnHeaders, RecordSelectors and BorderStyle
        ''' reach the DataGridView only here, so changing them after EndInit has no effect, unlike
        ''' the real grid's properties, which take effect when set. AllowUpdate and AllowSort are
        ''' read again on each column Apply.
        ''' </summary>
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            Grid.AllowUserToAddRows = AllowAddNew
            Grid.AllowUserToDeleteRows = AllowDelete
            Grid.AllowUserToOrderColumns = AllowColMove
            Grid.ColumnHeadersVisible = ColumnHeaders
            Grid.RowHeadersVisible = RecordSelectors
            Grid.BorderStyle = BorderStyle
        End Sub

        Public Property DataSource() As Object
            Get
                Return Grid.DataSource
            End Get
            Set(ByVal value As Object)
                Grid.DataSource = value
                ApplyColumns()
            End Set
        End Property

        Public Property RowHeight() As Integer
            Get
                Return Grid.RowTemplate.Height
            End Get
            Set(ByVal value As Integer)
                Grid.RowTemplate.Height = value
                For Each r As DataGridViewRow In Grid.Rows
                    r.Height = value
                Next
            End Set
        End Property

        ''' <summary>The current row's index, -1 when there is none.</summary>
        Public Property Row() As Integer
            Get
                Return Grid.CurrentCellAddress.Y
            End Get
            Set(ByVal value As Integer)
                If value < 0 Or value >= Grid.Rows.Count Then Exit Property
                Dim nCol As Integer = Grid.CurrentCellAddress.X
                If nCol < 0 OrElse Not Grid.Columns(nCol).Visible Then
                    nCol = 0
                    Do Until Grid.Columns(nCol).Visible
                        nCol += 1
                    Loop
                End If
                Grid.CurrentCell = Grid(nCol, value)
            End Set
        End Property

        Public ReadOnly Property Item(ByVal row As Integer, ByVal col As Integer) As Object
            Get
                Return Grid(col, row).Value
            End Get
        End Property

        Public Sub AddCellStyle(ByVal condition As CellStyleFlag, ByVal style As Style)
            ' The condition is ignored and only the style's Font is used, for every cell; other
            ' parts of the style are dropped, where the real grid applies the whole style to the
            ' cells the condition selects.
            Grid.DefaultCellStyle.Font = style.Font
        End Sub

        Private Sub ApplyColumns()
            For i As Integer = 0 To Grid.Columns.Count - 1
                Columns(i).Apply()
            Next
        End Sub

        Private Sub Grid_DataBindingComplete(ByVal sender As Object, ByVal e As DataGridViewBindingCompleteEventArgs)
            ApplyColumns()
        End Sub

        Private Sub Grid_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs)
            oEditValue = Grid(e.ColumnIndex, e.RowIndex).Value
        End Sub

        ' The event is raised once the grid has left its edit, so a handler may reload the table.
        Private Sub Grid_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If Object.Equals(oEditValue, Grid(e.ColumnIndex, e.RowIndex).Value) Then Exit Sub
            If IsHandleCreated Then
                BeginInvoke(New Action(Of Integer)(AddressOf RaiseAfterColUpdate), e.ColumnIndex)
            Else
                RaiseAfterColUpdate(e.ColumnIndex)
            End If
        End Sub

        Private Sub RaiseAfterColUpdate(ByVal nCol As Integer)
            Grid.EndEdit()
            CType(Grid.BindingContext(Grid.DataSource, Grid.DataMember), CurrencyManager).EndCurrentEdit()
            RaiseEvent AfterColUpdate(Me, New ColEventArgs(nCol))
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Grid.Focus()
        End Sub
    End Class

End Namespace
