Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart9()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        '
        'cboDosingChem
        '
        Me.cboDosingChem.RightToLeft = CType(resources.GetObject("cboDosingChem.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cboDosingChem.Size = CType(resources.GetObject("cboDosingChem.Size"), System.Drawing.Size)
        Me.cboDosingChem.TabIndex = CType(resources.GetObject("cboDosingChem.TabIndex"), Integer)
        Me.cboDosingChem.Text = resources.GetString("cboDosingChem.Text")
        Me.cboDosingChem.Visible = CType(resources.GetObject("cboDosingChem.Visible"), Boolean)
        '
        'lblAdjPh
        '
        Me.lblAdjPh.AccessibleDescription = resources.GetString("lblAdjPh.AccessibleDescription")
        Me.lblAdjPh.AccessibleName = resources.GetString("lblAdjPh.AccessibleName")
        Me.lblAdjPh.Anchor = CType(resources.GetObject("lblAdjPh.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblAdjPh.AutoSize = CType(resources.GetObject("lblAdjPh.AutoSize"), Boolean)
        Me.lblAdjPh.Dock = CType(resources.GetObject("lblAdjPh.Dock"), System.Windows.Forms.DockStyle)
        Me.lblAdjPh.Enabled = CType(resources.GetObject("lblAdjPh.Enabled"), Boolean)
        Me.lblAdjPh.Font = CType(resources.GetObject("lblAdjPh.Font"), System.Drawing.Font)
        Me.lblAdjPh.Image = CType(resources.GetObject("lblAdjPh.Image"), System.Drawing.Image)
        Me.lblAdjPh.ImageAlign = CType(resources.GetObject("lblAdjPh.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblAdjPh.ImageIndex = CType(resources.GetObject("lblAdjPh.ImageIndex"), Integer)
        Me.lblAdjPh.ImeMode = CType(resources.GetObject("lblAdjPh.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblAdjPh.Location = CType(resources.GetObject("lblAdjPh.Location"), System.Drawing.Point)
        Me.lblAdjPh.Name = "lblAdjPh"
        Me.lblAdjPh.RightToLeft = CType(resources.GetObject("lblAdjPh.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblAdjPh.Size = CType(resources.GetObject("lblAdjPh.Size"), System.Drawing.Size)
        Me.lblAdjPh.TabIndex = CType(resources.GetObject("lblAdjPh.TabIndex"), Integer)
        Me.lblAdjPh.Text = resources.GetString("lblAdjPh.Text")
        Me.lblAdjPh.TextAlign = CType(resources.GetObject("lblAdjPh.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblAdjPh.Visible = CType(resources.GetObject("lblAdjPh.Visible"), Boolean)
        '
        'lblDosingChem
        '
        Me.lblDosingChem.AccessibleDescription = resources.GetString("lblDosingChem.AccessibleDescription")
        Me.lblDosingChem.AccessibleName = resources.GetString("lblDosingChem.AccessibleName")
        Me.lblDosingChem.Anchor = CType(resources.GetObject("lblDosingChem.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblDosingChem.AutoSize = CType(resources.GetObject("lblDosingChem.AutoSize"), Boolean)
        Me.lblDosingChem.Dock = CType(resources.GetObject("lblDosingChem.Dock"), System.Windows.Forms.DockStyle)
        Me.lblDosingChem.Enabled = CType(resources.GetObject("lblDosingChem.Enabled"), Boolean)
        Me.lblDosingChem.Font = CType(resources.GetObject("lblDosingChem.Font"), System.Drawing.Font)
        Me.lblDosingChem.Image = CType(resources.GetObject("lblDosingChem.Image"), System.Drawing.Image)
        Me.lblDosingChem.ImageAlign = CType(resources.GetObject("lblDosingChem.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblDosingChem.ImageIndex = CType(resources.GetObject("lblDosingChem.ImageIndex"), Integer)
        Me.lblDosingChem.ImeMode = CType(resources.GetObject("lblDosingChem.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblDosingChem.Location = CType(resources.GetObject("lblDosingChem.Location"), System.Drawing.Point)
        Me.lblDosingChem.Name = "lblDosingChem"
        Me.lblDosingChem.RightToLeft = CType(resources.GetObject("lblDosingChem.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblDosingChem.Size = CType(resources.GetObject("lblDosingChem.Size"), System.Drawing.Size)
        Me.lblDosingChem.TabIndex = CType(resources.GetObject("lblDosingChem.TabIndex"), Integer)
        Me.lblDosingChem.Text = resources.GetString("lblDosingChem.Text")
        Me.lblDosingChem.TextAlign = CType(resources.GetObject("lblDosingChem.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblDosingChem.Visible = CType(resources.GetObject("lblDosingChem.Visible"), Boolean)
        '
        'grpStageConfig
        '
        Me.grpStageConfig.AccessibleDescription = resources.GetString("grpStageConfig.AccessibleDescription")
        Me.grpStageConfig.AccessibleName = resources.GetString("grpStageConfig.AccessibleName")
        Me.grpStageConfig.Anchor = CType(resources.GetObject("grpStageConfig.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.grpStageConfig.BackgroundImage = CType(resources.GetObject("grpStageConfig.BackgroundImage"), System.Drawing.Image)
        Me.grpStageConfig.Controls.Add(Me.cboBoost)
        Me.grpStageConfig.Controls.Add(Me.txtNumElements)
        Me.grpStageConfig.Controls.Add(Me.txtNumPV)
        Me.grpStageConfig.Controls.Add(Me.lblTotalElementsInStage)
        Me.grpStageConfig.Controls.Add(Me.lblPumpPct)
        Me.grpStageConfig.Controls.Add(Me.txtPumpEff)
        Me.grpStageConfig.Controls.Add(Me.lblPumpEff)
        Me.grpStageConfig.Controls.Add(Me.cboStageInPass)
        Me.grpStageConfig.Controls.Add(Me.lblTotalElements)
        Me.grpStageConfig.Controls.Add(Me.lblNumElementsPer)
        Me.grpStageConfig.Controls.Add(Me.lblNumPressVes)
        Me.grpStageConfig.Controls.Add(Me.chkSameBackPressure)
        Me.grpStageConfig.Controls.Add(Me.chkUseSameElement)
        Me.grpStageConfig.Controls.Add(Me.btnSpecs)
        Me.grpStageConfig.Controls.Add(Me.lblBackPressUnit)
        Me.grpStageConfig.Controls.Add(Me.txtBackPress)
        Me.grpStageConfig.Controls.Add(Me.lblConfigFeedPressUnit)
        Me.grpStageConfig.Controls.Add(Me.txtFeedPress)
        Me.grpStageConfig.Controls.Add(Me.lblBackPress)
        Me.grpStageConfig.Controls.Add(Me.lblBoost)
        Me.grpStageConfig.Controls.Add(Me.lblFeedPress)
        Me.grpStageConfig.Controls.Add(Me.lblStageInPass)
        Me.grpStageConfig.Controls.Add(Me.lblProductName)
        Me.grpStageConfig.Controls.Add(Me.cboElements)
        Me.grpStageConfig.Controls.Add(Me.lblP1)
        Me.grpStageConfig.Dock = CType(resources.GetObject("grpStageConfig.Dock"), System.Windows.Forms.DockStyle)
        Me.grpStageConfig.Enabled = CType(resources.GetObject("grpStageConfig.Enabled"), Boolean)
        Me.grpStageConfig.Font = CType(resources.GetObject("grpStageConfig.Font"), System.Drawing.Font)
        Me.grpStageConfig.ImeMode = CType(resources.GetObject("grpStageConfig.ImeMode"), System.Windows.Forms.ImeMode)
        Me.grpStageConfig.Location = CType(resources.GetObject("grpStageConfig.Location"), System.Drawing.Point)
        Me.grpStageConfig.Name = "grpStageConfig"
        Me.grpStageConfig.RightToLeft = CType(resources.GetObject("grpStageConfig.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.grpStageConfig.Size = CType(resources.GetObject("grpStageConfig.Size"), System.Drawing.Size)
        Me.grpStageConfig.TabIndex = CType(resources.GetObject("grpStageConfig.TabIndex"), Integer)
        Me.grpStageConfig.TabStop = False
        Me.grpStageConfig.Text = resources.GetString("grpStageConfig.Text")
        Me.grpStageConfig.Visible = CType(resources.GetObject("grpStageConfig.Visible"), Boolean)
        '
        'cboBoost
        '
        Me.cboBoost.AccessibleDescription = resources.GetString("cboBoost.AccessibleDescription")
        Me.cboBoost.AccessibleName = resources.GetString("cboBoost.AccessibleName")
        Me.cboBoost.Anchor = CType(resources.GetObject("cboBoost.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cboBoost.BackgroundImage = CType(resources.GetObject("cboBoost.BackgroundImage"), System.Drawing.Image)
        Me.cboBoost.Dock = CType(resources.GetObject("cboBoost.Dock"), System.Windows.Forms.DockStyle)
        Me.cboBoost.Enabled = CType(resources.GetObject("cboBoost.Enabled"), Boolean)
        Me.cboBoost.Font = CType(resources.GetObject("cboBoost.Font"), System.Drawing.Font)
        Me.cboBoost.ImeMode = CType(resources.GetObject("cboBoost.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cboBoost.IntegralHeight = CType(resources.GetObject("cboBoost.IntegralHeight"), Boolean)
        Me.cboBoost.ItemHeight = CType(resources.GetObject("cboBoost.ItemHeight"), Integer)
        Me.cboBoost.Location = CType(resources.GetObject("cboBoost.Location"), System.Drawing.Point)
        Me.cboBoost.MaxDropDownItems = CType(resources.GetObject("cboBoost.MaxDropDownItems"), Integer)
        Me.cboBoost.MaxLength = CType(resources.GetObject("cboBoost.MaxLength"), Integer)
        Me.cboBoost.Name = "cboBoost"
        Me.cboBoost.RightToLeft = CType(resources.GetObject("cboBoost.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cboBoost.Size = CType(resources.GetObject("cboBoost.Size"), System.Drawing.Size)
        Me.cboBoost.TabIndex = CType(resources.GetObject("cboBoost.TabIndex"), Integer)
        Me.cboBoost.Text = resources.GetString("cboBoost.Text")
        Me.cboBoost.Visible = CType(resources.GetObject("cboBoost.Visible"), Boolean)
        '
        'txtNumElements
        '
        Me.txtNumElements.AcceptsReturn = True
        Me.txtNumElements.AcceptsTab = True
        Me.txtNumElements.AccessibleDescription = resources.GetString("txtNumElements.AccessibleDescription")
        Me.txtNumElements.AccessibleName = resources.GetString("txtNumElements.AccessibleName")
        Me.txtNumElements.Anchor = CType(resources.GetObject("txtNumElements.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtNumElements.AutoSize = CType(resources.GetObject("txtNumElements.AutoSize"), Boolean)
        Me.txtNumElements.BackgroundImage = CType(resources.GetObject("txtNumElements.BackgroundImage"), System.Drawing.Image)
        Me.txtNumElements.Dock = CType(resources.GetObject("txtNumElements.Dock"), System.Windows.Forms.DockStyle)
        Me.txtNumElements.Enabled = CType(resources.GetObject("txtNumElements.Enabled"), Boolean)
        Me.txtNumElements.Font = CType(resources.GetObject("txtNumElements.Font"), System.Drawing.Font)
        Me.txtNumElements.ImeMode = CType(resources.GetObject("txtNumElements.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtNumElements.Location = CType(resources.GetObject("txtNumElements.Location"), System.Drawing.Point)
        Me.txtNumElements.MaxLength = CType(resources.GetObject("txtNumElements.MaxLength"), Integer)
        Me.txtNumElements.Multiline = CType(resources.GetObject("txtNumElements.Multiline"), Boolean)
        Me.txtNumElements.Name = "txtNumElements"
        Me.txtNumElements.PasswordChar = CType(resources.GetObject("txtNumElements.PasswordChar"), Char)
        Me.txtNumElements.RightToLeft = CType(resources.GetObject("txtNumElements.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtNumElements.ScrollBars = CType(resources.GetObject("txtNumElements.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtNumElements.Size = CType(resources.GetObject("txtNumElements.Size"), System.Drawing.Size)
        Me.txtNumElements.TabIndex = CType(resources.GetObject("txtNumElements.TabIndex"), Integer)
        Me.txtNumElements.Text = resources.GetString("txtNumElements.Text")
        Me.txtNumElements.TextAlign = CType(resources.GetObject("txtNumElements.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtNumElements.Visible = CType(resources.GetObject("txtNumElements.Visible"), Boolean)
        Me.txtNumElements.WordWrap = CType(resources.GetObject("txtNumElements.WordWrap"), Boolean)
        '
        'txtNumPV
        '
        Me.txtNumPV.AcceptsReturn = True
        Me.txtNumPV.AcceptsTab = True
        Me.txtNumPV.AccessibleDescription = resources.GetString("txtNumPV.AccessibleDescription")
        Me.txtNumPV.AccessibleName = resources.GetString("txtNumPV.AccessibleName")
        Me.txtNumPV.Anchor = CType(resources.GetObject("txtNumPV.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtNumPV.AutoSize = CType(resources.GetObject("txtNumPV.AutoSize"), Boolean)
        Me.txtNumPV.BackgroundImage = CType(resources.GetObject("txtNumPV.BackgroundImage"), System.Drawing.Image)
        Me.txtNumPV.Dock = CType(resources.GetObject("txtNumPV.Dock"), System.Windows.Forms.DockStyle)
        Me.txtNumPV.Enabled = CType(resources.GetObject("txtNumPV.Enabled"), Boolean)
        Me.txtNumPV.Font = CType(resources.GetObject("txtNumPV.Font"), System.Drawing.Font)
        Me.txtNumPV.ImeMode = CType(resources.GetObject("txtNumPV.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtNumPV.Location = CType(resources.GetObject("txtNumPV.Location"), System.Drawing.Point)
        Me.txtNumPV.MaxLength = CType(resources.GetObject("txtNumPV.MaxLength"), Integer)
        Me.txtNumPV.Multiline = CType(resources.GetObject("txtNumPV.Multiline"), Boolean)
        Me.txtNumPV.Name = "txtNumPV"
        Me.txtNumPV.PasswordChar = CType(resources.GetObject("txtNumPV.PasswordChar"), Char)
        Me.txtNumPV.RightToLeft = CType(resources.GetObject("txtNumPV.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtNumPV.ScrollBars = CType(resources.GetObject("txtNumPV.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtNumPV.Size = CType(resources.GetObject("txtNumPV.Size"), System.Drawing.Size)
        Me.txtNumPV.TabIndex = CType(resources.GetObject("txtNumPV.TabIndex"), Integer)
        Me.txtNumPV.Text = resources.GetString("txtNumPV.Text")
        Me.txtNumPV.TextAlign = CType(resources.GetObject("txtNumPV.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtNumPV.Visible = CType(resources.GetObject("txtNumPV.Visible"), Boolean)
        Me.txtNumPV.WordWrap = CType(resources.GetObject("txtNumPV.WordWrap"), Boolean)
        '
        'lblTotalElementsInStage
        '
        Me.lblTotalElementsInStage.AccessibleDescription = resources.GetString("lblTotalElementsInStage.AccessibleDescription")
        Me.lblTotalElementsInStage.AccessibleName = resources.GetString("lblTotalElementsInStage.AccessibleName")
        Me.lblTotalElementsInStage.Anchor = CType(resources.GetObject("lblTotalElementsInStage.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblTotalElementsInStage.AutoSize = CType(resources.GetObject("lblTotalElementsInStage.AutoSize"), Boolean)
        Me.lblTotalElementsInStage.Dock = CType(resources.GetObject("lblTotalElementsInStage.Dock"), System.Windows.Forms.DockStyle)
        Me.lblTotalElementsInStage.Enabled = CType(resources.GetObject("lblTotalElementsInStage.Enabled"), Boolean)
        Me.lblTotalElementsInStage.Font = CType(resources.GetObject("lblTotalElementsInStage.Font"), System.Drawing.Font)
        Me.lblTotalElementsInStage.Image = CType(resources.GetObject("lblTotalElementsInStage.Image"), System.Drawing.Image)
        Me.lblTotalElementsInStage.ImageAlign = CType(resources.GetObject("lblTotalElementsInStage.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblTotalElementsInStage.ImageIndex = CType(resources.GetObject("lblTotalElementsInStage.ImageIndex"), Integer)
        Me.lblTotalElementsInStage.ImeMode = CType(resources.GetObject("lblTotalElementsInStage.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblTotalElementsInStage.Location = CType(resources.GetObject("lblTotalElementsInStage.Location"), System.Drawing.Point)
        Me.lblTotalElementsInStage.Name = "lblTotalElementsInStage"
        Me.lblTotalElementsInStage.RightToLeft = CType(resources.GetObject("lblTotalElementsInStage.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblTotalElementsInStage.Size = CType(resources.GetObject("lblTotalElementsInStage.Size"), System.Drawing.Size)
        Me.lblTotalElementsInStage.TabIndex = CType(resources.GetObject("lblTotalElementsInStage.TabIndex"), Integer)
        Me.lblTotalElementsInStage.Text = resources.GetString("lblTotalElementsInStage.Text")
        Me.lblTotalElementsInStage.TextAlign = CType(resources.GetObject("lblTotalElementsInStage.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblTotalElementsInStage.Visible = CType(resources.GetObject("lblTotalElementsInStage.Visible"), Boolean)
        '
        'lblPumpPct
        '
        Me.lblPumpPct.AccessibleDescription = resources.GetString("lblPumpPct.AccessibleDescription")
        Me.lblPumpPct.AccessibleName = resources.GetString("lblPumpPct.AccessibleName")
        Me.lblPumpPct.Anchor = CType(resources.GetObject("lblPumpPct.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblPumpPct.AutoSize = CType(resources.GetObject("lblPumpPct.AutoSize"), Boolean)
        Me.lblPumpPct.Dock = CType(resources.GetObject("lblPumpPct.Dock"), System.Windows.Forms.DockStyle)
        Me.lblPumpPct.Enabled = CType(resources.GetObject("lblPumpPct.Enabled"), Boolean)
        Me.lblPumpPct.Font = CType(resources.GetObject("lblPumpPct.Font"), System.Drawing.Font)
        Me.lblPumpPct.Image = CType(resources.GetObject("lblPumpPct.Image"), System.Drawing.Image)
        Me.lblPumpPct.ImageAlign = CType(resources.GetObject("lblPumpPct.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblPumpPct.ImageIndex = CType(resources.GetObject("lblPumpPct.ImageIndex"), Integer)
        Me.lblPumpPct.ImeMode = CType(resources.GetObject("lblPumpPct.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblPumpPct.Location = CType(resources.GetObject("lblPumpPct.Location"), System.Drawing.Point)
        Me.lblPumpPct.Name = "lblPumpPct"
        Me.lblPumpPct.RightToLeft = CType(resources.GetObject("lblPumpPct.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblPumpPct.Size = CType(resources.GetObject("lblPumpPct.Size"), System.Drawing.Size)
        Me.lblPumpPct.TabIndex = CType(resources.GetObject("lblPumpPct.TabIndex"), Integer)
        Me.lblPumpPct.Text = resources.GetString("lblPumpPct.Text")
        Me.lblPumpPct.TextAlign = CType(resources.GetObject("lblPumpPct.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblPumpPct.Visible = CType(resources.GetObject("lblPumpPct.Visible"), Boolean)
        '
        'txtPumpEff
        '
        Me.txtPumpEff.AccessibleDescription = resources.GetString("txtPumpEff.AccessibleDescription")
        Me.txtPumpEff.AccessibleName = resources.GetString("txtPumpEff.AccessibleName")
        Me.txtPumpEff.Anchor = CType(resources.GetObject("txtPumpEff.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtPumpEff.AutoSize = CType(resources.GetObject("txtPumpEff.AutoSize"), Boolean)
        Me.txtPumpEff.BackgroundImage = CType(resources.GetObject("txtPumpEff.BackgroundImage"), System.Drawing.Image)
        Me.txtPumpEff.Dock = CType(resources.GetObject("txtPumpEff.Dock"), System.Windows.Forms.DockStyle)
        Me.txtPumpEff.Enabled = CType(resources.GetObject("txtPumpEff.Enabled"), Boolean)
        Me.txtPumpEff.Font = CType(resources.GetObject("txtPumpEff.Font"), System.Drawing.Font)
        Me.txtPumpEff.ImeMode = CType(resources.GetObject("txtPumpEff.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtPumpEff.Location = CType(resources.GetObject("txtPumpEff.Location"), System.Drawing.Point)
        Me.txtPumpEff.MaxLength = CType(resources.GetObject("txtPumpEff.MaxLength"), Integer)
        Me.txtPumpEff.Multiline = CType(resources.GetObject("txtPumpEff.Multiline"), Boolean)
        Me.txtPumpEff.Name = "txtPumpEff"
        Me.txtPumpEff.PasswordChar = CType(resources.GetObject("txtPumpEff.PasswordChar"), Char)
        Me.txtPumpEff.RightToLeft = CType(resources.GetObject("txtPumpEff.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtPumpEff.ScrollBars = CType(resources.GetObject("txtPumpEff.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtPumpEff.Size = CType(resources.GetObject("txtPumpEff.Size"), System.Drawing.Size)
        Me.txtPumpEff.TabIndex = CType(resources.GetObject("txtPumpEff.TabIndex"), Integer)
        Me.txtPumpEff.Text = resources.GetString("txtPumpEff.Text")
        Me.txtPumpEff.TextAlign = CType(resources.GetObject("txtPumpEff.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtPumpEff.Visible = CType(resources.GetObject("txtPumpEff.Visible"), Boolean)
        Me.txtPumpEff.WordWrap = CType(resources.GetObject("txtPumpEff.WordWrap"), Boolean)
        '
        'lblPumpEff
        '
        Me.lblPumpEff.AccessibleDescription = resources.GetString("lblPumpEff.AccessibleDescription")
        Me.lblPumpEff.AccessibleName = resources.GetString("lblPumpEff.AccessibleName")
        Me.lblPumpEff.Anchor = CType(resources.GetObject("lblPumpEff.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblPumpEff.AutoSize = CType(resources.GetObject("lblPumpEff.AutoSize"), Boolean)
        Me.lblPumpEff.Dock = CType(resources.GetObject("lblPumpEff.Dock"), System.Windows.Forms.DockStyle)
        Me.lblPumpEff.Enabled = CType(resources.GetObject("lblPumpEff.Enabled"), Boolean)
        Me.lblPumpEff.Font = CType(resources.GetObject("lblPumpEff.Font"), System.Drawing.Font)
        Me.lblPumpEff.Image = CType(resources.GetObject("lblPumpEff.Image"), System.Drawing.Image)
        Me.lblPumpEff.ImageAlign = CType(resources.GetObject("lblPumpEff.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblPumpEff.ImageIndex = CType(resources.GetObject("lblPumpEff.ImageIndex"), Integer)
        Me.lblPumpEff.ImeMode = CType(resources.GetObject("lblPumpEff.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblPumpEff.Location = CType(resources.GetObject("lblPumpEff.Location"), System.Drawing.Point)
        Me.lblPumpEff.Name = "lblPumpEff"
        Me.lblPumpEff.RightToLeft = CType(resources.GetObject("lblPumpEff.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblPumpEff.Size = CType(resources.GetObject("lblPumpEff.Size"), System.Drawing.Size)
        Me.lblPumpEff.TabIndex = CType(resources.GetObject("lblPumpEff.TabIndex"), Integer)
        Me.lblPumpEff.Text = resources.GetString("lblPumpEff.Text")
        Me.lblPumpEff.TextAlign = CType(resources.GetObject("lblPumpEff.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblPumpEff.Visible = CType(resources.GetObject("lblPumpEff.Visible"), Boolean)
        '
        'cboStageInPass
        '
        Me.cboStageInPass.AccessibleDescription = resources.GetString("cboStageInPass.AccessibleDescription")
        Me.cboStageInPass.AccessibleName = resources.GetString("cboStageInPass.AccessibleName")
        Me.cboStageInPass.Anchor = CType(resources.GetObject("cboStageInPass.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cboStageInPass.BackgroundImage = CType(resources.GetObject("cboStageInPass.BackgroundImage"), System.Drawing.Image)
        Me.cboStageInPass.Dock = CType(resources.GetObject("cboStageInPass.Dock"), System.Windows.Forms.DockStyle)
        Me.cboStageInPass.Enabled = CType(resources.GetObject("cboStageInPass.Enabled"), Boolean)
        Me.cboStageInPass.Font = CType(resources.GetObject("cboStageInPass.Font"), System.Drawing.Font)
        Me.cboStageInPass.ImeMode = CType(resources.GetObject("cboStageInPass.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cboStageInPass.IntegralHeight = CType(resources.GetObject("cboStageInPass.IntegralHeight"), Boolean)
        Me.cboStageInPass.ItemHeight = CType(resources.GetObject("cboStageInPass.ItemHeight"), Integer)
        Me.cboStageInPass.Items.AddRange(New Object() {resources.GetString("cboStageInPass.Items")})
        Me.cboStageInPass.Location = CType(resources.GetObject("cboStageInPass.Location"), System.Drawing.Point)
        Me.cboStageInPass.MaxDropDownItems = CType(resources.GetObject("cboStageInPass.MaxDropDownItems"), Integer)
        Me.cboStageInPass.MaxLength = CType(resources.GetObject("cboStageInPass.MaxLength"), Integer)
        Me.cboStageInPass.Name = "cboStageInPass"
        Me.cboStageInPass.RightToLeft = CType(resources.GetObject("cboStageInPass.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cboStageInPass.Size = CType(resources.GetObject("cboStageInPass.Size"), System.Drawing.Size)
        Me.cboStageInPass.TabIndex = CType(resources.GetObject("cboStageInPass.TabIndex"), Integer)
        Me.cboStageInPass.Text = resources.GetString("cboStageInPass.Text")
        Me.cboStageInPass.Visible = CType(resources.GetObject("cboStageInPass.Visible"), Boolean)
        '
        'lblTotalElements
        '
        Me.lblTotalElements.AccessibleDescription = resources.GetString("lblTotalElements.AccessibleDescription")
        Me.lblTotalElements.AccessibleName = resources.GetString("lblTotalElements.AccessibleName")
        Me.lblTotalElements.Anchor = CType(resources.GetObject("lblTotalElements.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblTotalElements.AutoSize = CType(resources.GetObject("lblTotalElements.AutoSize"), Boolean)
        Me.lblTotalElements.Dock = CType(resources.GetObject("lblTotalElements.Dock"), System.Windows.Forms.DockStyle)
        Me.lblTotalElements.Enabled = CType(resources.GetObject("lblTotalElements.Enabled"), Boolean)
        Me.lblTotalElements.Font = CType(resources.GetObject("lblTotalElements.Font"), System.Drawing.Font)
        Me.lblTotalElements.Image = CType(resources.GetObject("lblTotalElements.Image"), System.Drawing.Image)
        Me.lblTotalElements.ImageAlign = CType(resources.GetObject("lblTotalElements.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblTotalElements.ImageIndex = CType(resources.GetObject("lblTotalElements.ImageIndex"), Integer)
        Me.lblTotalElements.ImeMode = CType(resources.GetObject("lblTotalElements.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblTotalElements.Location = CType(resources.GetObject("lblTotalElements.Location"), System.Drawing.Point)
        Me.lblTotalElements.Name = "lblTotalElements"
        Me.lblTotalElements.RightToLeft = CType(resources.GetObject("lblTotalElements.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblTotalElements.Size = CType(resources.GetObject("lblTotalElements.Size"), System.Drawing.Size)
        Me.lblTotalElements.TabIndex = CType(resources.GetObject("lblTotalElements.TabIndex"), Integer)
        Me.lblTotalElements.Text = resources.GetString("lblTotalElements.Text")
        Me.lblTotalElements.TextAlign = CType(resources.GetObject("lblTotalElements.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblTotalElements.Visible = CType(resources.GetObject("lblTotalElements.Visible"), Boolean)
        '
        'lblNumElementsPer
        '
        Me.lblNumElementsPer.AccessibleDescription = resources.GetString("lblNumElementsPer.AccessibleDescription")
        Me.lblNumElementsPer.AccessibleName = resources.GetString("lblNumElementsPer.AccessibleName")
        Me.lblNumElementsPer.Anchor = CType(resources.GetObject("lblNumElementsPer.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblNumElementsPer.AutoSize = CType(resources.GetObject("lblNumElementsPer.AutoSize"), Boolean)
        Me.lblNumElementsPer.Dock = CType(resources.GetObject("lblNumElementsPer.Dock"), System.Windows.Forms.DockStyle)
        Me.lblNumElementsPer.Enabled = CType(resources.GetObject("lblNumElementsPer.Enabled"), Boolean)
        Me.lblNumElementsPer.Font = CType(resources.GetObject("lblNumElementsPer.Font"), System.Drawing.Font)
        Me.lblNumElementsPer.Image = CType(resources.GetObject("lblNumElementsPer.Image"), System.Drawing.Image)
        Me.lblNumElementsPer.ImageAlign = CType(resources.GetObject("lblNumElementsPer.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblNumElementsPer.ImageIndex = CType(resources.GetObject("lblNumElementsPer.ImageIndex"), Integer)
        Me.lblNumElementsPer.ImeMode = CType(resources.GetObject("lblNumElementsPer.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblNumElementsPer.Location = CType(resources.GetObject("lblNumElementsPer.Location"), System.Drawing.Point)
        Me.lblNumElementsPer.Name = "lblNumElementsPer"
        Me.lblNumElementsPer.RightToLeft = CType(resources.GetObject("lblNumElementsPer.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblNumElementsPer.Size = CType(resources.GetObject("lblNumElementsPer.Size"), System.Drawing.Size)
        Me.lblNumElementsPer.TabIndex = CType(resources.GetObject("lblNumElementsPer.TabIndex"), Integer)
        Me.lblNumElementsPer.Text = resources.GetString("lblNumElementsPer.Text")
        Me.lblNumElementsPer.TextAlign = CType(resources.GetObject("lblNumElementsPer.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblNumElementsPer.Visible = CType(resources.GetObject("lblNumElementsPer.Visible"), Boolean)
        '
        'lblNumPressVes
        '
        Me.lblNumPressVes.AccessibleDescription = resources.GetString("lblNumPressVes.AccessibleDescription")
        Me.lblNumPressVes.AccessibleName = resources.GetString("lblNumPressVes.AccessibleName")
        Me.lblNumPressVes.Anchor = CType(resources.GetObject("lblNumPressVes.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblNumPressVes.AutoSize = CType(resources.GetObject("lblNumPressVes.AutoSize"), Boolean)
        Me.lblNumPressVes.Dock = CType(resources.GetObject("lblNumPressVes.Dock"), System.Windows.Forms.DockStyle)
        Me.lblNumPressVes.Enabled = CType(resources.GetObject("lblNumPressVes.Enabled"), Boolean)
        Me.lblNumPressVes.Font = CType(resources.GetObject("lblNumPressVes.Font"), System.Drawing.Font)
        Me.lblNumPressVes.Image = CType(resources.GetObject("lblNumPressVes.Image"), System.Drawing.Image)
        Me.lblNumPressVes.ImageAlign = CType(resources.GetObject("lblNumPressVes.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblNumPressVes.ImageIndex = CType(resources.GetObject("lblNumPressVes.ImageIndex"), Integer)
        Me.lblNumPressVes.ImeMode = CType(resources.GetObject("lblNumPressVes.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblNumPressVes.Location = CType(resources.GetObject("lblNumPressVes.Location"), System.Drawing.Point)
        Me.lblNumPressVes.Name = "lblNumPressVes"
        Me.lblNumPressVes.RightToLeft = CType(resources.GetObject("lblNumPressVes.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblNumPressVes.Size = CType(resources.GetObject("lblNumPressVes.Size"), System.Drawing.Size)
        Me.lblNumPressVes.TabIndex = CType(resources.GetObject("lblNumPressVes.TabIndex"), Integer)
        Me.lblNumPressVes.Text = resources.GetString("lblNumPressVes.Text")
        Me.lblNumPressVes.TextAlign = CType(resources.GetObject("lblNumPressVes.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblNumPressVes.Visible = CType(resources.GetObject("lblNumPressVes.Visible"), Boolean)
        '
        'chkSameBackPressure
        '
        Me.chkSameBackPressure.AccessibleDescription = resources.GetString("chkSameBackPressure.AccessibleDescription")
        Me.chkSameBackPressure.AccessibleName = resources.GetString("chkSameBackPressure.AccessibleName")
        Me.chkSameBackPressure.Anchor = CType(resources.GetObject("chkSameBackPressure.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.chkSameBackPressure.Appearance = CType(resources.GetObject("chkSameBackPressure.Appearance"), System.Windows.Forms.Appearance)
        Me.chkSameBackPressure.BackgroundImage = CType(resources.GetObject("chkSameBackPressure.BackgroundImage"), System.Drawing.Image)
        Me.chkSameBackPressure.CheckAlign = CType(resources.GetObject("chkSameBackPressure.CheckAlign"), System.Drawing.ContentAlignment)
        Me.chkSameBackPressure.Checked = True
        Me.chkSameBackPressure.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSameBackPressure.Dock = CType(resources.GetObject("chkSameBackPressure.Dock"), System.Windows.Forms.DockStyle)
        Me.chkSameBackPressure.Enabled = CType(resources.GetObject("chkSameBackPressure.Enabled"), Boolean)
        Me.chkSameBackPressure.FlatStyle = CType(resources.GetObject("chkSameBackPressure.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.chkSameBackPressure.Font = CType(resources.GetObject("chkSameBackPressure.Font"), System.Drawing.Font)
        Me.chkSameBackPressure.Image = CType(resources.GetObject("chkSameBackPressure.Image"), System.Drawing.Image)
        Me.chkSameBackPressure.ImageAlign = CType(resources.GetObject("chkSameBackPressure.ImageAlign"), System.Drawing.ContentAlignment)
        Me.chkSameBackPressure.ImageIndex = CType(resources.GetObject("chkSameBackPressure.ImageIndex"), Integer)
        Me.chkSameBackPressure.ImeMode = CType(resources.GetObject("chkSameBackPressure.ImeMode"), System.Windows.Forms.ImeMode)
        Me.chkSameBackPressure.Location = CType(resources.GetObject("chkSameBackPressure.Location"), System.Drawing.Point)
        Me.chkSameBackPressure.Name = "chkSameBackPressure"
        Me.chkSameBackPressure.RightToLeft = CType(resources.GetObject("chkSameBackPressure.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.chkSameBackPressure.Size = CType(resources.GetObject("chkSameBackPressure.Size"), System.Drawing.Size)
        Me.chkSameBackPressure.TabIndex = CType(resources.GetObject("chkSameBackPressure.TabIndex"), Integer)
        Me.chkSameBackPressure.Text = resources.GetString("chkSameBackPressure.Text")
        Me.chkSameBackPressure.TextAlign = CType(resources.GetObject("chkSameBackPressure.TextAlign"), System.Drawing.ContentAlignment)
        Me.chkSameBackPressure.Visible = CType(resources.GetObject("chkSameBackPressure.Visible"), Boolean)
        '
        'chkUseSameElement
        '
        Me.chkUseSameElement.AccessibleDescription = resources.GetString("chkUseSameElement.AccessibleDescription")
        Me.chkUseSameElement.AccessibleName = resources.GetString("chkUseSameElement.AccessibleName")
        Me.chkUseSameElement.Anchor = CType(resources.GetObject("chkUseSameElement.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.chkUseSameElement.Appearance = CType(resources.GetObject("chkUseSameElement.Appearance"), System.Windows.Forms.Appearance)
        Me.chkUseSameElement.BackgroundImage = CType(resources.GetObject("chkUseSameElement.BackgroundImage"), System.Drawing.Image)
        Me.chkUseSameElement.CheckAlign = CType(resources.GetObject("chkUseSameElement.CheckAlign"), System.Drawing.ContentAlignment)
        Me.chkUseSameElement.Checked = True
        Me.chkUseSameElement.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseSameElement.Dock = CType(resources.GetObject("chkUseSameElement.Dock"), System.Windows.Forms.DockStyle)
        Me.chkUseSameElement.Enabled = CType(resources.GetObject("chkUseSameElement.Enabled"), Boolean)
        Me.chkUseSameElement.FlatStyle = CType(resources.GetObject("chkUseSameElement.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.chkUseSameElement.Font = CType(resources.GetObject("chkUseSameElement.Font"), System.Drawing.Font)
        Me.chkUseSameElement.Image = CType(resources.GetObject("chkUseSameElement.Image"), System.Drawing.Image)
        Me.chkUseSameElement.ImageAlign = CType(resources.GetObject("chkUseSameElement.ImageAlign"), System.Drawing.ContentAlignment)
        Me.chkUseSameElement.ImageIndex = CType(resources.GetObject("chkUseSameElement.ImageIndex"), Integer)
        Me.chkUseSameElement.ImeMode = CType(resources.GetObject("chkUseSameElement.ImeMode"), System.Windows.Forms.ImeMode)
        Me.chkUseSameElement.Location = CType(resources.GetObject("chkUseSameElement.Location"), System.Drawing.Point)
        Me.chkUseSameElement.Name = "chkUseSameElement"
        Me.chkUseSameElement.RightToLeft = CType(resources.GetObject("chkUseSameElement.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.chkUseSameElement.Size = CType(resources.GetObject("chkUseSameElement.Size"), System.Drawing.Size)
        Me.chkUseSameElement.TabIndex = CType(resources.GetObject("chkUseSameElement.TabIndex"), Integer)
        Me.chkUseSameElement.Text = resources.GetString("chkUseSameElement.Text")
        Me.chkUseSameElement.TextAlign = CType(resources.GetObject("chkUseSameElement.TextAlign"), System.Drawing.ContentAlignment)
        Me.chkUseSameElement.Visible = CType(resources.GetObject("chkUseSameElement.Visible"), Boolean)
        '
        'btnSpecs
        '
        Me.btnSpecs.AccessibleDescription = resources.GetString("btnSpecs.AccessibleDescription")
        Me.btnSpecs.AccessibleName = resources.GetString("btnSpecs.AccessibleName")
        Me.btnSpecs.Anchor = CType(resources.GetObject("btnSpecs.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnSpecs.BackgroundImage = CType(resources.GetObject("btnSpecs.BackgroundImage"), System.Drawing.Image)
        Me.btnSpecs.Dock = CType(resources.GetObject("btnSpecs.Dock"), System.Windows.Forms.DockStyle)
        Me.btnSpecs.Enabled = CType(resources.GetObject("btnSpecs.Enabled"), Boolean)
        Me.btnSpecs.FlatStyle = CType(resources.GetObject("btnSpecs.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnSpecs.Font = CType(resources.GetObject("btnSpecs.Font"), System.Drawing.Font)
        Me.btnSpecs.Image = CType(resources.GetObject("btnSpecs.Image"), System.Drawing.Image)
        Me.btnSpecs.ImageAlign = CType(resources.GetObject("btnSpecs.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnSpecs.ImageIndex = CType(resources.GetObject("btnSpecs.ImageIndex"), Integer)
        Me.btnSpecs.ImeMode = CType(resources.GetObject("btnSpecs.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnSpecs.Location = CType(resources.GetObject("btnSpecs.Location"), System.Drawing.Point)
        Me.btnSpecs.Name = "btnSpecs"
        Me.btnSpecs.RightToLeft = CType(resources.GetObject("btnSpecs.RightToLeft"), System.Windows.Forms.RightToLeft)
    End Sub

End Class
