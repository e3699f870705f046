Partial Class frmSpecs
   Inherits System.Windows.Forms.Form

   'Form overrides dispose to clean up the component list.
   Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing Then
         If Not (components Is Nothing) Then
            components.Dispose()
         End If
      End If
      MyBase.Dispose(disposing)
   End Sub

   'Required by the Windows Form Designer
   Private components As System.ComponentModel.IContainer

   Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
   Friend WithEvents Label2 As System.Windows.Forms.Label
   Friend WithEvents Label3 As System.Windows.Forms.Label
   Friend WithEvents grdProd As C1.Win.C1TrueDBGrid.C1TrueDBGrid
   Friend WithEvents Label1 As System.Windows.Forms.Label
   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSpecs))
      Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
      Me.grdProd = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
      Me.Label1 = New System.Windows.Forms.Label
      Me.Label2 = New System.Windows.Forms.Label
      Me.Label3 = New System.Windows.Forms.Label
      CType(Me.grdProd, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'LinkLabel1
      '
      Me.LinkLabel1.AccessibleDescription = resources.GetString("LinkLabel1.AccessibleDescription")
      Me.LinkLabel1.AccessibleName = resources.GetString("LinkLabel1.AccessibleName")
      Me.LinkLabel1.Anchor = CType(resources.GetObject("LinkLabel1.Anchor"), System.Windows.Forms.AnchorStyles)
      Me.LinkLabel1.AutoSize = CType(resources.GetObject("LinkLabel1.AutoSize"), Boolean)
      Me.LinkLabel1.Dock = CType(resources.GetObject("LinkLabel1.Dock"), System.Windows.Forms.DockStyle)
      Me.LinkLabel1.Enabled = CType(resources.GetObject("LinkLabel1.Enabled"), Boolean)
      Me.LinkLabel1.Font = CType(resources.GetObject("LinkLabel1.Font"), System.Drawing.Font)
      Me.LinkLabel1.Image = CType(resources.GetObject("LinkLabel1.Image"), System.Drawing.Image)
      Me.LinkLabel1.ImageAlign = CType(resources.GetObject("LinkLabel1.ImageAlign"), System.Drawing.ContentAlignment)
      Me.LinkLabel1.ImageIndex = CType(resources.GetObject("LinkLabel1.ImageIndex"), Integer)
      Me.LinkLabel1.ImeMode = CType(resources.GetObject("LinkLabel1.ImeMode"), System.Windows.Forms.ImeMode)
      Me.LinkLabel1.LinkArea = CType(resources.GetObject("LinkLabel1.LinkArea"), System.Windows.Forms.LinkArea)
      Me.LinkLabel1.Location = CType(resources.GetObject("LinkLabel1.Location"), System.Drawing.Point)
      Me.LinkLabel1.Name = "LinkLabel1"
      Me.LinkLabel1.RightToLeft = CType(resources.GetObject("LinkLabel1.RightToLeft"), System.Windows.Forms.RightToLeft)
      Me.LinkLabel1.Size = CType(resources.GetObject("LinkLabel1.Size"), System.Drawing.Size)
      Me.LinkLabel1.TabIndex = CType(resources.GetObject("LinkLabel1.TabIndex"), Integer)
      Me.LinkLabel1.TabStop = True
      Me.LinkLabel1.Text = resources.GetString("LinkLabel1.Text")
      Me.LinkLabel1.TextAlign = CType(resources.GetObject("LinkLabel1.TextAlign"), System.Drawing.ContentAlignment)
      Me.LinkLabel1.Visible = CType(resources.GetObject("LinkLabel1.Visible"), Boolean)
      '
      'grdProd
      '
      Me.grdProd.AccessibleDescription = resources.GetString("grdProd.AccessibleDescription")
      Me.grdProd.AccessibleName = resources.GetString("grdProd.AccessibleName")
      Me.grdProd.AllowAddNew = CType(resources.GetObject("grdProd.AllowAddNew"), Boolean)
      Me.grdProd.AllowArrows = CType(resources.GetObject("grdProd.AllowArrows"), Boolean)
      Me.grdProd.AllowColMove = CType(resources.GetObject("grdProd.AllowColMove"), Boolean)
      Me.grdProd.AllowColSelect = CType(resources.GetObject("grdProd.AllowColSelect"), Boolean)
      Me.grdProd.AllowDelete = CType(resources.GetObject("grdProd.AllowDelete"), Boolean)
      Me.grdProd.AllowDrag = CType(resources.GetObject("grdProd.AllowDrag"), Boolean)
      Me.grdProd.AllowFilter = CType(resources.GetObject("grdProd.AllowFilter"), Boolean)
      Me.grdProd.AllowHorizontalSplit = CType(resources.GetObject("grdProd.AllowHorizontalSplit"), Boolean)
      Me.grdProd.AllowRowSelect = CType(resources.GetObject("grdProd.AllowRowSelect"), Boolean)
      Me.grdProd.AllowSort = CType(resources.GetObject("grdProd.AllowSort"), Boolean)
      Me.grdProd.AllowUpdate = CType(resources.GetObject("grdProd.AllowUpdate"), Boolean)
      Me.grdProd.AllowUpdateOnBlur = CType(resources.GetObject("grdProd.AllowUpdateOnBlur"), Boolean)
      Me.grdProd.AllowVerticalSplit = CType(resources.GetObject("grdProd.AllowVerticalSplit"), Boolean)
      Me.grdProd.AlternatingRows = CType(resources.GetObject("grdProd.AlternatingRows"), Boolean)
      Me.grdProd.Anchor = CType(resources.GetObject("grdProd.Anchor"), System.Windows.Forms.AnchorStyles)
      Me.grdProd.BackgroundImage = CType(resources.GetObject("grdProd.BackgroundImage"), System.Drawing.Image)
      Me.grdProd.BorderStyle = CType(resources.GetObject("grdProd.BorderStyle"), System.Windows.Forms.BorderStyle)
      Me.grdProd.Caption = resources.GetString("grdProd.Caption")
      Me.grdProd.CaptionHeight = CType(resources.GetObject("grdProd.CaptionHeight"), Integer)
      Me.grdProd.CellTipsDelay = CType(resources.GetObject("grdProd.CellTipsDelay"), Integer)
      Me.grdProd.CellTipsWidth = CType(resources.GetObject("grdProd.CellTipsWidth"), Integer)
      Me.grdProd.ChildGrid = CType(resources.GetObject("grdProd.ChildGrid"), C1.Win.C1TrueDBGrid.C1TrueDBGrid)
      Me.grdProd.CollapseColor = CType(resources.GetObject("grdProd.CollapseColor"), System.Drawing.Color)
      Me.grdProd.ColumnFooters = CType(resources.GetObject("grdProd.ColumnFooters"), Boolean)
      Me.grdProd.ColumnHeaders = CType(resources.GetObject("grdProd.ColumnHeaders"), Boolean)
      Me.grdProd.DefColWidth = CType(resources.GetObject("grdProd.DefColWidth"), Integer)
      Me.grdProd.Dock = CType(resources.GetObject("grdProd.Dock"), System.Windows.Forms.DockStyle)
      Me.grdProd.EditDropDown = CType(resources.GetObject("grdProd.EditDropDown"), Boolean)
      Me.grdProd.EmptyRows = CType(resources.GetObject("grdProd.EmptyRows"), Boolean)
      Me.grdProd.Enabled = CType(resources.GetObject("grdProd.Enabled"), Boolean)
      Me.grdProd.ExpandColor = CType(resources.GetObject("grdProd.ExpandColor"), System.Drawing.Color)
      Me.grdProd.ExposeCellMode = CType(resources.GetObject("grdProd.ExposeCellMode"), C1.Win.C1TrueDBGrid.ExposeCellModeEnum)
      Me.grdProd.ExtendRightColumn = CType(resources.GetObject("grdProd.ExtendRightColumn"), Boolean)
      Me.grdProd.FetchRowStyles = CType(resources.GetObject("grdProd.FetchRowStyles"), Boolean)
      Me.grdProd.FilterBar = CType(resources.GetObject("grdProd.FilterBar"), Boolean)
      Me.grdProd.FlatStyle = CType(resources.GetObject("grdProd.FlatStyle"), C1.Win.C1TrueDBGrid.FlatModeEnum)
      Me.grdProd.Font = CType(resources.GetObject("grdProd.Font"), System.Drawing.Font)
      Me.grdProd.GroupByAreaVisible = CType(resources.GetObject("grdProd.GroupByAreaVisible"), Boolean)
      Me.grdProd.GroupByCaption = resources.GetString("grdProd.GroupByCaption")
      Me.grdProd.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
      Me.grdProd.ImeMode = CType(resources.GetObject("grdProd.ImeMode"), System.Windows.Forms.ImeMode)
      Me.grdProd.LinesPerRow = CType(resources.GetObject("grdProd.LinesPerRow"), Integer)
      Me.grdProd.Location = CType(resources.GetObject("grdProd.Location"), System.Drawing.Point)
      Me.grdProd.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.DottedCellBorder
      Me.grdProd.Name = "grdProd"
      Me.grdProd.PictureAddnewRow = CType(resources.GetObject("grdProd.PictureAddnewRow"), System.Drawing.Image)
      Me.grdProd.PictureCurrentRow = CType(resources.GetObject("grdProd.PictureCurrentRow"), System.Drawing.Image)
      Me.grdProd.PictureFilterBar = CType(resources.GetObject("grdProd.PictureFilterBar"), System.Drawing.Image)
      Me.grdProd.PictureFooterRow = CType(resources.GetObject("grdProd.PictureFooterRow"), System.Drawing.Image)
      Me.grdProd.PictureHeaderRow = CType(resources.GetObject("grdProd.PictureHeaderRow"), System.Drawing.Image)
      Me.grdProd.PictureModifiedRow = CType(resources.GetObject("grdProd.PictureModifiedRow"), System.Drawing.Image)
      Me.grdProd.PictureStandardRow = CType(resources.GetObject("grdProd.PictureStandardRow"), System.Drawing.Image)
      Me.grdProd.PreviewInfo.AllowSizing = CType(resources.GetObject("grdProd.PreviewInfo.AllowSizing"), Boolean)
      Me.grdProd.PreviewInfo.Caption = resources.GetString("grdProd.PreviewInfo.Caption")
      Me.grdProd.PreviewInfo.Location = CType(resources.GetObject("grdProd.PreviewInfo.Location"), System.Drawing.Point)
      Me.grdProd.PreviewInfo.Size = CType(resources.GetObject("grdProd.PreviewInfo.Size"), System.Drawing.Size)
      Me.grdProd.PreviewInfo.ToolBars = CType(resources.GetObject("grdProd.PreviewInfo.ToolBars"), Boolean)
      Me.grdProd.PreviewInfo.UIStrings.Content = CType(resources.GetObject("grdProd.PreviewInfo.UIStrings.Content"), String())
      Me.grdProd.PreviewInfo.ZoomFactor = CType(resources.GetObject("grdProd.PreviewInfo.ZoomFactor"), Double)
      Me.grdProd.PrintInfo.MaxRowHeight = CType(resources.GetObject("grdProd.PrintInfo.MaxRowHeight"), Integer)
      Me.grdProd.PrintInfo.OwnerDrawPageFooter = CType(resources.GetObject("grdProd.PrintInfo.OwnerDrawPageFooter"), Boolean)
      Me.grdProd.PrintInfo.OwnerDrawPageHeader = CType(resources.GetObject("grdProd.PrintInfo.OwnerDrawPageHeader"), Boolean)
      Me.grdProd.PrintInfo.PageFooter = resources.GetString("grdProd.PrintInfo.PageFooter")
      Me.grdProd.PrintInfo.PageFooterHeight = CType(resources.GetObject("grdProd.PrintInfo.PageFooterHeight"), Integer)
      Me.grdProd.PrintInfo.PageHeader = resources.GetString("grdProd.PrintInfo.PageHeader")
      Me.grdProd.PrintInfo.PageHeaderHeight = CType(resources.GetObject("grdProd.PrintInfo.PageHeaderHeight"), Integer)
      Me.grdProd.PrintInfo.PrintHorizontalSplits = CType(resources.GetObject("grdProd.PrintInfo.PrintHorizontalSplits"), Boolean)
      Me.grdProd.PrintInfo.ProgressCaption = resources.GetString("grdProd.PrintInfo.ProgressCaption")
      Me.grdProd.PrintInfo.RepeatColumnFooters = CType(resources.GetObject("grdProd.PrintInfo.RepeatColumnFooters"), Boolean)
      Me.grdProd.PrintInfo.RepeatColumnHeaders = CType(resources.GetObject("grdProd.PrintInfo.RepeatColumnHeaders"), Boolean)
      Me.grdProd.PrintInfo.RepeatGridHeader = CType(resources.GetObject("grdProd.PrintInfo.RepeatGridHeader"), Boolean)
      Me.grdProd.PrintInfo.RepeatSplitHeaders = CType(resources.GetObject("grdProd.PrintInfo.RepeatSplitHeaders"), Boolean)
      Me.grdProd.PrintInfo.ShowOptionsDialog = CType(resources.GetObject("grdProd.PrintInfo.ShowOptionsDialog"), Boolean)
      Me.grdProd.PrintInfo.ShowProgressForm = CType(resources.GetObject("grdProd.PrintInfo.ShowProgressForm"), Boolean)
      Me.grdProd.PrintInfo.ShowSelection = CType(resources.GetObject("grdProd.PrintInfo.ShowSelection"), Boolean)
      Me.grdProd.PrintInfo.UseGridColors = CType(resources.GetObject("grdProd.PrintInfo.UseGridColors"), Boolean)
      Me.grdProd.RecordSelectors = CType(resources.GetObject("grdProd.RecordSelectors"), Boolean)
      Me.grdProd.RecordSelectorWidth = CType(resources.GetObject("grdProd.RecordSelectorWidth"), Integer)
      Me.grdProd.RightToLeft = CType(resources.GetObject("grdProd.RightToLeft"), System.Windows.Forms.RightToLeft)
      Me.grdProd.RowDivider.Color = CType(resources.GetObject("resource.Color"), System.Drawing.Color)
      Me.grdProd.RowDivider.Style = CType(resources.GetObject("resource.Style"), C1.Win.C1TrueDBGrid.LineStyleEnum)
      Me.grdProd.RowHeight = CType(resources.GetObject("grdProd.RowHeight"), Integer)
      Me.grdProd.RowSubDividerColor = CType(resources.GetObject("grdProd.RowSubDividerColor"), System.Drawing.Color)
      Me.grdProd.ScrollTips = CType(resources.GetObject("grdProd.ScrollTips"), Boolean)
      Me.grdProd.ScrollTrack = CType(resources.GetObject("grdProd.ScrollTrack"), Boolean)
      Me.grdProd.Size = CType(resources.GetObject("grdProd.Size"), System.Drawing.Size)
      Me.grdProd.SpringMode = CType(resources.GetObject("grdProd.SpringMode"), Boolean)
      Me.grdProd.TabAcrossSplits = CType(resources.GetObject("grdProd.TabAcrossSplits"), Boolean)
      Me.grdProd.TabIndex = CType(resources.GetObject("grdProd.TabIndex"), Integer)
      Me.grdProd.Text = resources.GetString("grdProd.Text")
      Me.grdProd.ViewCaptionWidth = CType(resources.GetObject("grdProd.ViewCaptionWidth"), Integer)
      Me.grdProd.ViewColumnWidth = CType(resources.GetObject("grdProd.ViewColumnWidth"), Integer)
      Me.grdProd.Visible = CType(resources.GetObject("grdProd.Visible"), Boolean)
      Me.grdProd.WrapCellPointer = CType(resources.GetObject("grdProd.WrapCellPointer"), Boolean)
      Me.grdProd.PropBag = resources.GetString("grdProd.PropBag")
      '
      'Label1
      '
      Me.Label1.AccessibleDescription = resources.GetString("Label1.AccessibleDescription")
      Me.Label1.AccessibleName = resources.GetString("Label1.AccessibleName")
      Me.Label1.Anchor = CType(resources.GetObject("Label1.Anchor"), System.Windows.Forms.AnchorStyles)
      Me.Label1.AutoSize = CType(resources.GetObject("Label1.AutoSize"), Boolean)
      Me.Label1.Dock = CType(resources.GetObject("Label1.Dock"), System.Windows.Forms.DockStyle)
      Me.Label1.Enabled = CType(resources.GetObject("Label1.Enabled"), Boolean)
      Me.Label1.Font = CType(resources.GetObject("Label1.Font"), System.Drawing.Font)
      Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
      Me.Label1.ImageAlign = CType(resources.GetObject("Label1.ImageAlign"), System.Drawing.ContentAlignment)
      Me.Label1.ImageIndex = CType(resources.GetObject("Label1.ImageIndex"), Integer)
      Me.Label1.ImeMode = CType(resources.GetObject("Label1.ImeMode"), System.Windows.Forms.ImeMode)
      Me.Label1.Location = CType(resources.GetObject("Label1.Location"), System.Drawing.Point)
      Me.Label1.Name = "Label1"
      Me.Label1.RightToLeft = CType(resources.GetObject("Label1.RightToLeft"), System.Windows.Forms.RightToLeft)
      Me.Label1.Size = CType(resources.GetObject("Label1.Size"), System.Drawing.Size)
      Me.Label1.TabIndex = CType(resources.GetObject("Label1.TabIndex"), Integer)
      Me.Label1.Text = resources.GetString("Label1.Text")
      Me.Label1.TextAlign = CType(resources.GetObject("Label1.TextAlign"), System.Drawing.ContentAlignment)
      Me.Label1.Visible = CType(resources.GetObject("Label1.Visible"), Boolean)
      '
      'Label2
      '
      Me.Label2.AccessibleDescription = resources.GetString("Label2.AccessibleDescription")
      Me.Label2.AccessibleName = resources.GetString("Label2.AccessibleName")
      Me.Label2.Anchor = CType(resources.GetObject("Label2.Anchor"), System.Windows.Forms.AnchorStyles)
      Me.Label2.AutoSize = CType(resources.GetObject("Label2.AutoSize"), Boolean)
      Me.Label2.Dock = CType(resources.GetObject("Label2.Dock"), System.Windows.Forms.DockStyle)
      Me.Label2.Enabled = CType(resources.GetObject("Label2.Enabled"), Boolean)
      Me.Label2.Font = CType(resources.GetObject("Label2.Font"), System.Drawing.Font)
      Me.Label2.Image = CType(resources.GetObject("Label2.Image"), System.Drawing.Image)
      Me.Label2.ImageAlign = CType(resources.GetObject("Label2.ImageAlign"), System.Drawing.ContentAlignment)
      Me.Label2.ImageIndex = CType(resources.GetObject("Label2.ImageIndex"), Integer)
      Me.Label2.ImeMode = CType(resources.GetObject("Label2.ImeMode"), System.Windows.Forms.ImeMode)
      Me.Label2.Location = CType(resources.GetObject("Label2.Location"), System.Drawing.Point)
      Me.Label2.Name = "Label2"
      Me.Label2.RightToLeft = CType(resources.GetObject("Label2.RightToLeft"), System.Windows.Forms.RightToLeft)
      Me.Label2.Size = CType(resources.GetObject("Label2.Size"), System.Drawing.Size)
      Me.Label2.TabIndex = CType(resources.GetObject("Label2.TabIndex"), Integer)
      Me.Label2.Text = resources.GetString("Label2.Text")
      Me.Label2.TextAlign = CType(resources.GetObject("Label2.TextAlign"), System.Drawing.ContentAlignment)
      Me.Label2.Visible = CType(resources.GetObject("Label2.Visible"), Boolean)
      '
      'Label3
      '
      Me.Label3.AccessibleDescription = resources.GetString("Label3.AccessibleDescription")
      Me.Label3.AccessibleName = resources.GetString("Label3.AccessibleName")
      Me.Label3.Anchor = CType(resources.GetObject("Label3.Anchor"), System.Windows.Forms.AnchorStyles)
      Me.Label3.AutoSize = CType(resources.GetObject("Label3.AutoSize"), Boolean)
      Me.Label3.Dock = CType(resources.GetObject("Label3.Dock"), System.Windows.Forms.DockStyle)
      Me.Label3.Enabled = CType(resources.GetObject("Label3.Enabled"), Boolean)
      Me.Label3.Font = CType(resources.GetObject("Label3.Font"), System.Drawing.Font)
      Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
      Me.Label3.ImageAlign = CType(resources.GetObject("Label3.ImageAlign"), System.Drawing.ContentAlignment)
      Me.Label3.ImageIndex = CType(resources.GetObject("Label3.ImageIndex"), Integer)
      Me.Label3.ImeMode = CType(resources.GetObject("Label3.ImeMode"), System.Windows.Forms.ImeMode)
      Me.Label3.Location = CType(resources.GetObject("Label3.Location"), System.Drawing.Point)
      Me.Label3.Name = "Label3"
      Me.Label3.RightToLeft = CType(resources.GetObject("Label3.RightToLeft"), System.Windows.Forms.RightToLeft)
      Me.Label3.Size = CType(resources.GetObject("Label3.Size"), System.Drawing.Size)
      Me.Label3.TabIndex = CType(resources.GetObject("Label3.TabIndex"), Integer)
      Me.Label3.Text = resources.GetString("Label3.Text")
      Me.Label3.TextAlign = CType(resources.GetObject("Label3.TextAlign"), System.Drawing.ContentAlignment)
      Me.Label3.Visible = CType(resources.GetObject("Label3.Visible"), Boolean)
      '
      'frmSpecs
      '
      Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
      Me.AccessibleName = resources.GetString("$this.AccessibleName")
      Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
      Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
      Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
      Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
      Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
      Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
      Me.Controls.Add(Me.Label3)
      Me.Controls.Add(Me.Label2)
      Me.Controls.Add(Me.Label1)
      Me.Controls.Add(Me.grdProd)
      Me.Controls.Add(Me.LinkLabel1)
      Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
      Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
      Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
      Me.MaximizeBox = False
      Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
      Me.MinimizeBox = False
      Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
      Me.Name = "frmSpecs"
      Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
      Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
      Me.Text = resources.GetString("$this.Text")
      CType(Me.grdProd, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)

   End Sub

End Class
