Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        '
        'lblAnions
        '
        Me.lblAnions.AccessibleName = resources.GetString("lblAnions.AccessibleName")
        Me.lblAnions.Anchor = CType(resources.GetObject("lblAnions.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblAnions.AutoSize = CType(resources.GetObject("lblAnions.AutoSize"), Boolean)
        Me.lblAnions.Dock = CType(resources.GetObject("lblAnions.Dock"), System.Windows.Forms.DockStyle)
        Me.lblAnions.Enabled = CType(resources.GetObject("lblAnions.Enabled"), Boolean)
        Me.lblAnions.Font = CType(resources.GetObject("lblAnions.Font"), System.Drawing.Font)
        Me.lblAnions.ForeColor = System.Drawing.Color.Black
        Me.lblAnions.Image = CType(resources.GetObject("lblAnions.Image"), System.Drawing.Image)
        Me.lblAnions.ImageAlign = CType(resources.GetObject("lblAnions.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblAnions.ImageIndex = CType(resources.GetObject("lblAnions.ImageIndex"), Integer)
        Me.lblAnions.ImeMode = CType(resources.GetObject("lblAnions.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblAnions.Location = CType(resources.GetObject("lblAnions.Location"), System.Drawing.Point)
        Me.lblAnions.Name = "lblAnions"
        Me.lblAnions.RightToLeft = CType(resources.GetObject("lblAnions.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblAnions.Size = CType(resources.GetObject("lblAnions.Size"), System.Drawing.Size)
        Me.lblAnions.TabIndex = CType(resources.GetObject("lblAnions.TabIndex"), Integer)
        Me.lblAnions.Text = resources.GetString("lblAnions.Text")
        Me.lblAnions.TextAlign = CType(resources.GetObject("lblAnions.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblAnions.Visible = CType(resources.GetObject("lblAnions.Visible"), Boolean)
        '
        'lblCations
        '
        Me.lblCations.AccessibleDescription = resources.GetString("lblCations.AccessibleDescription")
        Me.lblCations.AccessibleName = resources.GetString("lblCations.AccessibleName")
        Me.lblCations.Anchor = CType(resources.GetObject("lblCations.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblCations.AutoSize = CType(resources.GetObject("lblCations.AutoSize"), Boolean)
        Me.lblCations.Dock = CType(resources.GetObject("lblCations.Dock"), System.Windows.Forms.DockStyle)
        Me.lblCations.Enabled = CType(resources.GetObject("lblCations.Enabled"), Boolean)
        Me.lblCations.Font = CType(resources.GetObject("lblCations.Font"), System.Drawing.Font)
        Me.lblCations.ForeColor = System.Drawing.Color.Black
        Me.lblCations.Image = CType(resources.GetObject("lblCations.Image"), System.Drawing.Image)
        Me.lblCations.ImageAlign = CType(resources.GetObject("lblCations.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblCations.ImageIndex = CType(resources.GetObject("lblCations.ImageIndex"), Integer)
        Me.lblCations.ImeMode = CType(resources.GetObject("lblCations.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblCations.Location = CType(resources.GetObject("lblCations.Location"), System.Drawing.Point)
        Me.lblCations.Name = "lblCations"
        Me.lblCations.RightToLeft = CType(resources.GetObject("lblCations.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblCations.Size = CType(resources.GetObject("lblCations.Size"), System.Drawing.Size)
        Me.lblCations.TabIndex = CType(resources.GetObject("lblCations.TabIndex"), Integer)
        Me.lblCations.Text = resources.GetString("lblCations.Text")
        Me.lblCations.TextAlign = CType(resources.GetObject("lblCations.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblCations.Visible = CType(resources.GetObject("lblCations.Visible"), Boolean)
        '
        'lblSysTempUnit
        '
        Me.lblSysTempUnit.AccessibleDescription = resources.GetString("lblSysTempUnit.AccessibleDescription")
        Me.lblSysTempUnit.AccessibleName = resources.GetString("lblSysTempUnit.AccessibleName")
        Me.lblSysTempUnit.Anchor = CType(resources.GetObject("lblSysTempUnit.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblSysTempUnit.AutoSize = CType(resources.GetObject("lblSysTempUnit.AutoSize"), Boolean)
        Me.lblSysTempUnit.Dock = CType(resources.GetObject("lblSysTempUnit.Dock"), System.Windows.Forms.DockStyle)
        Me.lblSysTempUnit.Enabled = CType(resources.GetObject("lblSysTempUnit.Enabled"), Boolean)
        Me.lblSysTempUnit.Font = CType(resources.GetObject("lblSysTempUnit.Font"), System.Drawing.Font)
        Me.lblSysTempUnit.ForeColor = System.Drawing.Color.Black
        Me.lblSysTempUnit.Image = CType(resources.GetObject("lblSysTempUnit.Image"), System.Drawing.Image)
        Me.lblSysTempUnit.ImageAlign = CType(resources.GetObject("lblSysTempUnit.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblSysTempUnit.ImageIndex = CType(resources.GetObject("lblSysTempUnit.ImageIndex"), Integer)
        Me.lblSysTempUnit.ImeMode = CType(resources.GetObject("lblSysTempUnit.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblSysTempUnit.Location = CType(resources.GetObject("lblSysTempUnit.Location"), System.Drawing.Point)
        Me.lblSysTempUnit.Name = "lblSysTempUnit"
        Me.lblSysTempUnit.RightToLeft = CType(resources.GetObject("lblSysTempUnit.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblSysTempUnit.Size = CType(resources.GetObject("lblSysTempUnit.Size"), System.Drawing.Size)
        Me.lblSysTempUnit.TabIndex = CType(resources.GetObject("lblSysTempUnit.TabIndex"), Integer)
        Me.lblSysTempUnit.Text = resources.GetString("lblSysTempUnit.Text")
        Me.lblSysTempUnit.TextAlign = CType(resources.GetObject("lblSysTempUnit.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblSysTempUnit.Visible = CType(resources.GetObject("lblSysTempUnit.Visible"), Boolean)
        '
        'lblSystemPh
        '
        Me.lblSystemPh.AccessibleDescription = resources.GetString("lblSystemPh.AccessibleDescription")
        Me.lblSystemPh.AccessibleName = resources.GetString("lblSystemPh.AccessibleName")
        Me.lblSystemPh.Anchor = CType(resources.GetObject("lblSystemPh.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblSystemPh.AutoSize = CType(resources.GetObject("lblSystemPh.AutoSize"), Boolean)
        Me.lblSystemPh.Dock = CType(resources.GetObject("lblSystemPh.Dock"), System.Windows.Forms.DockStyle)
        Me.lblSystemPh.Enabled = CType(resources.GetObject("lblSystemPh.Enabled"), Boolean)
        Me.lblSystemPh.Font = CType(resources.GetObject("lblSystemPh.Font"), System.Drawing.Font)
        Me.lblSystemPh.ForeColor = System.Drawing.Color.Black
        Me.lblSystemPh.Image = CType(resources.GetObject("lblSystemPh.Image"), System.Drawing.Image)
        Me.lblSystemPh.ImageAlign = CType(resources.GetObject("lblSystemPh.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblSystemPh.ImageIndex = CType(resources.GetObject("lblSystemPh.ImageIndex"), Integer)
        Me.lblSystemPh.ImeMode = CType(resources.GetObject("lblSystemPh.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblSystemPh.Location = CType(resources.GetObject("lblSystemPh.Location"), System.Drawing.Point)
        Me.lblSystemPh.Name = "lblSystemPh"
        Me.lblSystemPh.RightToLeft = CType(resources.GetObject("lblSystemPh.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblSystemPh.Size = CType(resources.GetObject("lblSystemPh.Size"), System.Drawing.Size)
        Me.lblSystemPh.TabIndex = CType(resources.GetObject("lblSystemPh.TabIndex"), Integer)
        Me.lblSystemPh.Text = resources.GetString("lblSystemPh.Text")
        Me.lblSystemPh.TextAlign = CType(resources.GetObject("lblSystemPh.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblSystemPh.Visible = CType(resources.GetObject("lblSystemPh.Visible"), Boolean)
        '
        'lblSystemTemp
        '
        Me.lblSystemTemp.AccessibleDescription = resources.GetString("lblSystemTemp.AccessibleDescription")
        Me.lblSystemTemp.AccessibleName = resources.GetString("lblSystemTemp.AccessibleName")
        Me.lblSystemTemp.Anchor = CType(resources.GetObject("lblSystemTemp.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblSystemTemp.AutoSize = CType(resources.GetObject("lblSystemTemp.AutoSize"), Boolean)
        Me.lblSystemTemp.Dock = CType(resources.GetObject("lblSystemTemp.Dock"), System.Windows.Forms.DockStyle)
        Me.lblSystemTemp.Enabled = CType(resources.GetObject("lblSystemTemp.Enabled"), Boolean)
        Me.lblSystemTemp.Font = CType(resources.GetObject("lblSystemTemp.Font"), System.Drawing.Font)
        Me.lblSystemTemp.ForeColor = System.Drawing.Color.Black
        Me.lblSystemTemp.Image = CType(resources.GetObject("lblSystemTemp.Image"), System.Drawing.Image)
        Me.lblSystemTemp.ImageAlign = CType(resources.GetObject("lblSystemTemp.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblSystemTemp.ImageIndex = CType(resources.GetObject("lblSystemTemp.ImageIndex"), Integer)
        Me.lblSystemTemp.ImeMode = CType(resources.GetObject("lblSystemTemp.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblSystemTemp.Location = CType(resources.GetObject("lblSystemTemp.Location"), System.Drawing.Point)
        Me.lblSystemTemp.Name = "lblSystemTemp"
        Me.lblSystemTemp.RightToLeft = CType(resources.GetObject("lblSystemTemp.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblSystemTemp.Size = CType(resources.GetObject("lblSystemTemp.Size"), System.Drawing.Size)
        Me.lblSystemTemp.TabIndex = CType(resources.GetObject("lblSystemTemp.TabIndex"), Integer)
        Me.lblSystemTemp.Text = resources.GetString("lblSystemTemp.Text")
        Me.lblSystemTemp.TextAlign = CType(resources.GetObject("lblSystemTemp.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblSystemTemp.Visible = CType(resources.GetObject("lblSystemTemp.Visible"), Boolean)
        '
        'lblFeedPctUnit
        '
        Me.lblFeedPctUnit.AccessibleDescription = resources.GetString("lblFeedPctUnit.AccessibleDescription")
        Me.lblFeedPctUnit.AccessibleName = resources.GetString("lblFeedPctUnit.AccessibleName")
        Me.lblFeedPctUnit.Anchor = CType(resources.GetObject("lblFeedPctUnit.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblFeedPctUnit.AutoSize = CType(resources.GetObject("lblFeedPctUnit.AutoSize"), Boolean)
        Me.lblFeedPctUnit.Dock = CType(resources.GetObject("lblFeedPctUnit.Dock"), System.Windows.Forms.DockStyle)
        Me.lblFeedPctUnit.Enabled = CType(resources.GetObject("lblFeedPctUnit.Enabled"), Boolean)
        Me.lblFeedPctUnit.Font = CType(resources.GetObject("lblFeedPctUnit.Font"), System.Drawing.Font)
        Me.lblFeedPctUnit.ForeColor = System.Drawing.Color.Black
        Me.lblFeedPctUnit.Image = CType(resources.GetObject("lblFeedPctUnit.Image"), System.Drawing.Image)
        Me.lblFeedPctUnit.ImageAlign = CType(resources.GetObject("lblFeedPctUnit.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblFeedPctUnit.ImageIndex = CType(resources.GetObject("lblFeedPctUnit.ImageIndex"), Integer)
        Me.lblFeedPctUnit.ImeMode = CType(resources.GetObject("lblFeedPctUnit.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblFeedPctUnit.Location = CType(resources.GetObject("lblFeedPctUnit.Location"), System.Drawing.Point)
        Me.lblFeedPctUnit.Name = "lblFeedPctUnit"
        Me.lblFeedPctUnit.RightToLeft = CType(resources.GetObject("lblFeedPctUnit.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblFeedPctUnit.Size = CType(resources.GetObject("lblFeedPctUnit.Size"), System.Drawing.Size)
        Me.lblFeedPctUnit.TabIndex = CType(resources.GetObject("lblFeedPctUnit.TabIndex"), Integer)
        Me.lblFeedPctUnit.Text = resources.GetString("lblFeedPctUnit.Text")
        Me.lblFeedPctUnit.TextAlign = CType(resources.GetObject("lblFeedPctUnit.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblFeedPctUnit.Visible = CType(resources.GetObject("lblFeedPctUnit.Visible"), Boolean)
        '
        'txtFeedPct
        '
        Me.txtFeedPct.AcceptsReturn = True
        Me.txtFeedPct.AcceptsTab = True
        Me.txtFeedPct.AccessibleDescription = resources.GetString("txtFeedPct.AccessibleDescription")
        Me.txtFeedPct.AccessibleName = resources.GetString("txtFeedPct.AccessibleName")
        Me.txtFeedPct.Anchor = CType(resources.GetObject("txtFeedPct.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtFeedPct.AutoSize = CType(resources.GetObject("txtFeedPct.AutoSize"), Boolean)
        Me.txtFeedPct.BackgroundImage = CType(resources.GetObject("txtFeedPct.BackgroundImage"), System.Drawing.Image)
        Me.txtFeedPct.Dock = CType(resources.GetObject("txtFeedPct.Dock"), System.Windows.Forms.DockStyle)
        Me.txtFeedPct.Enabled = CType(resources.GetObject("txtFeedPct.Enabled"), Boolean)
        Me.txtFeedPct.Font = CType(resources.GetObject("txtFeedPct.Font"), System.Drawing.Font)
        Me.txtFeedPct.ImeMode = CType(resources.GetObject("txtFeedPct.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtFeedPct.Location = CType(resources.GetObject("txtFeedPct.Location"), System.Drawing.Point)
        Me.txtFeedPct.MaxLength = CType(resources.GetObject("txtFeedPct.MaxLength"), Integer)
        Me.txtFeedPct.Multiline = CType(resources.GetObject("txtFeedPct.Multiline"), Boolean)
        Me.txtFeedPct.Name = "txtFeedPct"
        Me.txtFeedPct.PasswordChar = CType(resources.GetObject("txtFeedPct.PasswordChar"), Char)
        Me.txtFeedPct.RightToLeft = CType(resources.GetObject("txtFeedPct.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtFeedPct.ScrollBars = CType(resources.GetObject("txtFeedPct.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtFeedPct.Size = CType(resources.GetObject("txtFeedPct.Size"), System.Drawing.Size)
        Me.txtFeedPct.TabIndex = CType(resources.GetObject("txtFeedPct.TabIndex"), Integer)
        Me.txtFeedPct.Text = resources.GetString("txtFeedPct.Text")
        Me.txtFeedPct.TextAlign = CType(resources.GetObject("txtFeedPct.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtFeedPct.Visible = CType(resources.GetObject("txtFeedPct.Visible"), Boolean)
        Me.txtFeedPct.WordWrap = CType(resources.GetObject("txtFeedPct.WordWrap"), Boolean)
        '
        'cboFeedNo
        '
        Me.cboFeedNo.AccessibleDescription = resources.GetString("cboFeedNo.AccessibleDescription")
        Me.cboFeedNo.AccessibleName = resources.GetString("cboFeedNo.AccessibleName")
        Me.cboFeedNo.Anchor = CType(resources.GetObject("cboFeedNo.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cboFeedNo.BackgroundImage = CType(resources.GetObject("cboFeedNo.BackgroundImage"), System.Drawing.Image)
        Me.cboFeedNo.Dock = CType(resources.GetObject("cboFeedNo.Dock"), System.Windows.Forms.DockStyle)
        Me.cboFeedNo.Enabled = CType(resources.GetObject("cboFeedNo.Enabled"), Boolean)
        Me.cboFeedNo.Font = CType(resources.GetObject("cboFeedNo.Font"), System.Drawing.Font)
        Me.cboFeedNo.ImeMode = CType(resources.GetObject("cboFeedNo.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cboFeedNo.IntegralHeight = CType(resources.GetObject("cboFeedNo.IntegralHeight"), Boolean)
        Me.cboFeedNo.ItemHeight = CType(resources.GetObject("cboFeedNo.ItemHeight"), Integer)
        Me.cboFeedNo.Location = CType(resources.GetObject("cboFeedNo.Location"), System.Drawing.Point)
        Me.cboFeedNo.MaxDropDownItems = CType(resources.GetObject("cboFeedNo.MaxDropDownItems"), Integer)
        Me.cboFeedNo.MaxLength = CType(resources.GetObject("cboFeedNo.MaxLength"), Integer)
        Me.cboFeedNo.Name = "cboFeedNo"
        Me.cboFeedNo.RightToLeft = CType(resources.GetObject("cboFeedNo.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cboFeedNo.Size = CType(resources.GetObject("cboFeedNo.Size"), System.Drawing.Size)
        Me.cboFeedNo.TabIndex = CType(resources.GetObject("cboFeedNo.TabIndex"), Integer)
        Me.cboFeedNo.Text = resources.GetString("cboFeedNo.Text")
        Me.cboFeedNo.Visible = CType(resources.GetObject("cboFeedNo.Visible"), Boolean)
        '
        'udFeedStreams
        '
        Me.udFeedStreams.AccessibleDescription = resources.GetString("udFeedStreams.AccessibleDescription")
        Me.udFeedStreams.AccessibleName = resources.GetString("udFeedStreams.AccessibleName")
        Me.udFeedStreams.Anchor = CType(resources.GetObject("udFeedStreams.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.udFeedStreams.Dock = CType(resources.GetObject("udFeedStreams.Dock"), System.Windows.Forms.DockStyle)
        Me.udFeedStreams.Enabled = CType(resources.GetObject("udFeedStreams.Enabled"), Boolean)
        Me.udFeedStreams.Font = CType(resources.GetObject("udFeedStreams.Font"), System.Drawing.Font)
        Me.udFeedStreams.ImeMode = CType(resources.GetObject("udFeedStreams.ImeMode"), System.Windows.Forms.ImeMode)
        Me.udFeedStreams.Location = CType(resources.GetObject("udFeedStreams.Location"), System.Drawing.Point)
        Me.udFeedStreams.Maximum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.udFeedStreams.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udFeedStreams.Name = "udFeedStreams"
        Me.udFeedStreams.RightToLeft = CType(resources.GetObject("udFeedStreams.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.udFeedStreams.Size = CType(resources.GetObject("udFeedStreams.Size"), System.Drawing.Size)
        Me.udFeedStreams.TabIndex = CType(resources.GetObject("udFeedStreams.TabIndex"), Integer)
        Me.udFeedStreams.TextAlign = CType(resources.GetObject("udFeedStreams.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.udFeedStreams.ThousandsSeparator = CType(resources.GetObject("udFeedStreams.ThousandsSeparator"), Boolean)
        Me.udFeedStreams.UpDownAlign = CType(resources.GetObject("udFeedStreams.UpDownAlign"), System.Windows.Forms.LeftRightAlignment)
        Me.udFeedStreams.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.udFeedStreams.Visible = CType(resources.GetObject("udFeedStreams.Visible"), Boolean)
        '
        'lblFeedPct
        '
        Me.lblFeedPct.AccessibleDescription = resources.GetString("lblFeedPct.AccessibleDescription")
        Me.lblFeedPct.AccessibleName = resources.GetString("lblFeedPct.AccessibleName")
        Me.lblFeedPct.Anchor = CType(resources.GetObject("lblFeedPct.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblFeedPct.AutoSize = CType(resources.GetObject("lblFeedPct.AutoSize"), Boolean)
        Me.lblFeedPct.Dock = CType(resources.GetObject("lblFeedPct.Dock"), System.Windows.Forms.DockStyle)
        Me.lblFeedPct.Enabled = CType(resources.GetObject("lblFeedPct.Enabled"), Boolean)
        Me.lblFeedPct.Font = CType(resources.GetObject("lblFeedPct.Font"), System.Drawing.Font)
        Me.lblFeedPct.ForeColor = System.Drawing.Color.Black
        Me.lblFeedPct.Image = CType(resources.GetObject("lblFeedPct.Image"), System.Drawing.Image)
        Me.lblFeedPct.ImageAlign = CType(resources.GetObject("lblFeedPct.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblFeedPct.ImageIndex = CType(resources.GetObject("lblFeedPct.ImageIndex"), Integer)
        Me.lblFeedPct.ImeMode = CType(resources.GetObject("lblFeedPct.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblFeedPct.Location = CType(resources.GetObject("lblFeedPct.Location"), System.Drawing.Point)
        Me.lblFeedPct.Name = "lblFeedPct"
        Me.lblFeedPct.RightToLeft = CType(resources.GetObject("lblFeedPct.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblFeedPct.Size = CType(resources.GetObject("lblFeedPct.Size"), System.Drawing.Size)
        Me.lblFeedPct.TabIndex = CType(resources.GetObject("lblFeedPct.TabIndex"), Integer)
        Me.lblFeedPct.Text = resources.GetString("lblFeedPct.Text")
        Me.lblFeedPct.TextAlign = CType(resources.GetObject("lblFeedPct.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblFeedPct.Visible = CType(resources.GetObject("lblFeedPct.Visible"), Boolean)
        '
        'lblFNo
        '
        Me.lblFNo.AccessibleDescription = resources.GetString("lblFNo.AccessibleDescription")
        Me.lblFNo.AccessibleName = resources.GetString("lblFNo.AccessibleName")
        Me.lblFNo.Anchor = CType(resources.GetObject("lblFNo.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblFNo.AutoSize = CType(resources.GetObject("lblFNo.AutoSize"), Boolean)
        Me.lblFNo.Dock = CType(resources.GetObject("lblFNo.Dock"), System.Windows.Forms.DockStyle)
        Me.lblFNo.Enabled = CType(resources.GetObject("lblFNo.Enabled"), Boolean)
        Me.lblFNo.Font = CType(resources.GetObject("lblFNo.Font"), System.Drawing.Font)
        Me.lblFNo.ForeColor = System.Drawing.Color.Black
        Me.lblFNo.Image = CType(resources.GetObject("lblFNo.Image"), System.Drawing.Image)
        Me.lblFNo.ImageAlign = CType(resources.GetObject("lblFNo.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblFNo.ImageIndex = CType(resources.GetObject("lblFNo.ImageIndex"), Integer)
        Me.lblFNo.ImeMode = CType(resources.GetObject("lblFNo.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblFNo.Location = CType(resources.GetObject("lblFNo.Location"), System.Drawing.Point)
        Me.lblFNo.Name = "lblFNo"
        Me.lblFNo.RightToLeft = CType(resources.GetObject("lblFNo.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblFNo.Size = CType(resources.GetObject("lblFNo.Size"), System.Drawing.Size)
        Me.lblFNo.TabIndex = CType(resources.GetObject("lblFNo.TabIndex"), Integer)
        Me.lblFNo.Text = resources.GetString("lblFNo.Text")
        Me.lblFNo.TextAlign = CType(resources.GetObject("lblFNo.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblFNo.Visible = CType(resources.GetObject("lblFNo.Visible"), Boolean)
        '
        'lblNFS
        '
        Me.lblNFS.AccessibleDescription = resources.GetString("lblNFS.AccessibleDescription")
        Me.lblNFS.AccessibleName = resources.GetString("lblNFS.AccessibleName")
        Me.lblNFS.Anchor = CType(resources.GetObject("lblNFS.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblNFS.AutoSize = CType(resources.GetObject("lblNFS.AutoSize"), Boolean)
        Me.lblNFS.Dock = CType(resources.GetObject("lblNFS.Dock"), System.Windows.Forms.DockStyle)
        Me.lblNFS.Enabled = CType(resources.GetObject("lblNFS.Enabled"), Boolean)
        Me.lblNFS.Font = CType(resources.GetObject("lblNFS.Font"), System.Drawing.Font)
        Me.lblNFS.ForeColor = System.Drawing.Color.Black
        Me.lblNFS.Image = CType(resources.GetObject("lblNFS.Image"), System.Drawing.Image)
        Me.lblNFS.ImageAlign = CType(resources.GetObject("lblNFS.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblNFS.ImageIndex = CType(resources.GetObject("lblNFS.ImageIndex"), Integer)
        Me.lblNFS.ImeMode = CType(resources.GetObject("lblNFS.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblNFS.Location = CType(resources.GetObject("lblNFS.Location"), System.Drawing.Point)
        Me.lblNFS.Name = "lblNFS"
        Me.lblNFS.RightToLeft = CType(resources.GetObject("lblNFS.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblNFS.Size = CType(resources.GetObject("lblNFS.Size"), System.Drawing.Size)
        Me.lblNFS.TabIndex = CType(resources.GetObject("lblNFS.TabIndex"), Integer)
        Me.lblNFS.Text = resources.GetString("lblNFS.Text")
        Me.lblNFS.TextAlign = CType(resources.GetObject("lblNFS.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblNFS.Visible = CType(resources.GetObject("lblNFS.Visible"), Boolean)
        '
        'lblTDSUnit
        '
        Me.lblTDSUnit.AccessibleDescription = resources.GetString("lblTDSUnit.AccessibleDescription")
        Me.lblTDSUnit.AccessibleName = resources.GetString("lblTDSUnit.AccessibleName")
        Me.lblTDSUnit.Anchor = CType(resources.GetObject("lblTDSUnit.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblTDSUnit.AutoSize = CType(resources.GetObject("lblTDSUnit.AutoSize"), Boolean)
        Me.lblTDSUnit.Dock = CType(resources.GetObject("lblTDSUnit.Dock"), System.Windows.Forms.DockStyle)
        Me.lblTDSUnit.Enabled = CType(resources.GetObject("lblTDSUnit.Enabled"), Boolean)
        Me.lblTDSUnit.Font = CType(resources.GetObject("lblTDSUnit.Font"), System.Drawing.Font)
        Me.lblTDSUnit.Image = CType(resources.GetObject("lblTDSUnit.Image"), System.Drawing.Image)
        Me.lblTDSUnit.ImageAlign = CType(resources.GetObject("lblTDSUnit.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblTDSUnit.ImageIndex = CType(resources.GetObject("lblTDSUnit.ImageIndex"), Integer)
        Me.lblTDSUnit.ImeMode = CType(resources.GetObject("lblTDSUnit.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblTDSUnit.Location = CType(resources.GetObject("lblTDSUnit.Location"), System.Drawing.Point)
        Me.lblTDSUnit.Name = "lblTDSUnit"
        Me.lblTDSUnit.RightToLeft = CType(resources.GetObject("lblTDSUnit.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblTDSUnit.Size = CType(resources.GetObject("lblTDSUnit.Size"), System.Drawing.Size)
        Me.lblTDSUnit.TabIndex = CType(resources.GetObject("lblTDSUnit.TabIndex"), Integer)
        Me.lblTDSUnit.Text = resources.GetString("lblTDSUnit.Text")
        Me.lblTDSUnit.TextAlign = CType(resources.GetObject("lblTDSUnit.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblTDSUnit.Visible = CType(resources.GetObject("lblTDSUnit.Visible"), Boolean)
        '
        'txtFeedTDS
        '
        Me.txtFeedTDS.AcceptsReturn = True
        Me.txtFeedTDS.AccessibleDescription = resources.GetString("txtFeedTDS.AccessibleDescription")
        Me.txtFeedTDS.AccessibleName = resources.GetString("txtFeedTDS.AccessibleName")
        Me.txtFeedTDS.Anchor = CType(resources.GetObject("txtFeedTDS.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtFeedTDS.AutoSize = CType(resources.GetObject("txtFeedTDS.AutoSize"), Boolean)
        Me.txtFeedTDS.BackgroundImage = CType(resources.GetObject("txtFeedTDS.BackgroundImage"), System.Drawing.Image)
        Me.txtFeedTDS.Dock = CType(resources.GetObject("txtFeedTDS.Dock"), System.Windows.Forms.DockStyle)
        Me.txtFeedTDS.Enabled = CType(resources.GetObject("txtFeedTDS.Enabled"), Boolean)
        Me.txtFeedTDS.Font = CType(resources.GetObject("txtFeedTDS.Font"), System.Drawing.Font)
        Me.txtFeedTDS.ImeMode = CType(resources.GetObject("txtFeedTDS.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtFeedTDS.Location = CType(resources.GetObject("txtFeedTDS.Location"), System.Drawing.Point)
        Me.txtFeedTDS.MaxLength = CType(resources.GetObject("txtFeedTDS.MaxLength"), Integer)
        Me.txtFeedTDS.Multiline = CType(resources.GetObject("txtFeedTDS.Multiline"), Boolean)
        Me.txtFeedTDS.Name = "txtFeedTDS"
        Me.txtFeedTDS.PasswordChar = CType(resources.GetObject("txtFeedTDS.PasswordChar"), Char)
        Me.txtFeedTDS.RightToLeft = CType(resources.GetObject("txtFeedTDS.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtFeedTDS.ScrollBars = CType(resources.GetObject("txtFeedTDS.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtFeedTDS.Size = CType(resources.GetObject("txtFeedTDS.Size"), System.Drawing.Size)
        Me.txtFeedTDS.TabIndex = CType(resources.GetObject("txtFeedTDS.TabIndex"), Integer)
        Me.txtFeedTDS.Text = resources.GetString("txtFeedTDS.Text")
        Me.txtFeedTDS.TextAlign = CType(resources.GetObject("txtFeedTDS.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtFeedTDS.Visible = CType(resources.GetObject("txtFeedTDS.Visible"), Boolean)
        Me.txtFeedTDS.WordWrap = CType(resources.GetObject("txtFeedTDS.WordWrap"), Boolean)
        '
        'lblTDS
        '
        Me.lblTDS.AccessibleDescription = resources.GetString("lblTDS.AccessibleDescription")
        Me.lblTDS.AccessibleName = resources.GetString("lblTDS.AccessibleName")
        Me.lblTDS.Anchor = CType(resources.GetObject("lblTDS.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblTDS.AutoSize = CType(resources.GetObject("lblTDS.AutoSize"), Boolean)
        Me.lblTDS.Dock = CType(resources.GetObject("lblTDS.Dock"), System.Windows.Forms.DockStyle)
        Me.lblTDS.Enabled = CType(resources.GetObject("lblTDS.Enabled"), Boolean)
        Me.lblTDS.Font = CType(resources.GetObject("lblTDS.Font"), System.Drawing.Font)
        Me.lblTDS.Image = CType(resources.GetObject("lblTDS.Image"), System.Drawing.Image)
        Me.lblTDS.ImageAlign = CType(resources.GetObject("lblTDS.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblTDS.ImageIndex = CType(resources.GetObject("lblTDS.ImageIndex"), Integer)
        Me.lblTDS.ImeMode = CType(resources.GetObject("lblTDS.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblTDS.Location = CType(resources.GetObject("lblTDS.Location"), System.Drawing.Point)
        Me.lblTDS.Name = "lblTDS"
        Me.lblTDS.RightToLeft = CType(resources.GetObject("lblTDS.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblTDS.Size = CType(resources.GetObject("lblTDS.Size"), System.Drawing.Size)
        Me.lblTDS.TabIndex = CType(resources.GetObject("lblTDS.TabIndex"), Integer)
        Me.lblTDS.Text = resources.GetString("lblTDS.Text")
        Me.lblTDS.TextAlign = CType(resources.GetObject("lblTDS.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblTDS.Visible = CType(resources.GetObject("lblTDS.Visible"), Boolean)
        '
        'cboWater
        '
        Me.cboWater.AccessibleDescription = resources.GetString("cboWater.AccessibleDescription")
        Me.cboWater.AccessibleName = resources.GetString("cboWater.AccessibleName")
        Me.cboWater.Anchor = CType(resources.GetObject("cboWater.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cboWater.BackgroundImage = CType(resources.GetObject("cboWater.BackgroundImage"), System.Drawing.Image)
        Me.cboWater.Dock = CType(resources.GetObject("cboWater.Dock"), System.Windows.Forms.DockStyle)
        Me.cboWater.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWater.Enabled = CType(resources.GetObject("cboWater.Enabled"), Boolean)
        Me.cboWater.Font = CType(resources.GetObject("cboWater.Font"), System.Drawing.Font)
        Me.cboWater.ImeMode = CType(resources.GetObject("cboWater.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cboWater.IntegralHeight = CType(resources.GetObject("cboWater.IntegralHeight"), Boolean)
        Me.cboWater.ItemHeight = CType(resources.GetObject("cboWater.ItemHeight"), Integer)
        Me.cboWater.Location = CType(resources.GetObject("cboWater.Location"), System.Drawing.Point)
        Me.cboWater.MaxDropDownItems = CType(resources.GetObject("cboWater.MaxDropDownItems"), Integer)
        Me.cboWater.MaxLength = CType(resources.GetObject("cboWater.MaxLength"), Integer)
        Me.cboWater.Name = "cboWater"
        Me.cboWater.RightToLeft = CType(resources.GetObject("cboWater.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cboWater.Size = CType(resources.GetObject("cboWater.Size"), System.Drawing.Size)
        Me.cboWater.TabIndex = CType(resources.GetObject("cboWater.TabIndex"), Integer)
        Me.cboWater.Text = resources.GetString("cboWater.Text")
        Me.cboWater.Visible = CType(resources.GetObject("cboWater.Visible"), Boolean)
        '
        'lblWaterType
        '
        Me.lblWaterType.AccessibleDescription = resources.GetString("lblWaterType.AccessibleDescription")
        Me.lblWaterType.AccessibleName = resources.GetString("lblWaterType.AccessibleName")
        Me.lblWaterType.Anchor = CType(resources.GetObject("lblWaterType.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblWaterType.AutoSize = CType(resources.GetObject("lblWaterType.AutoSize"), Boolean)
        Me.lblWaterType.Dock = CType(resources.GetObject("lblWaterType.Dock"), System.Windows.Forms.DockStyle)
        Me.lblWaterType.Enabled = CType(resources.GetObject("lblWaterType.Enabled"), Boolean)
        Me.lblWaterType.Font = CType(resources.GetObject("lblWaterType.Font"), System.Drawing.Font)
        Me.lblWaterType.Image = CType(resources.GetObject("lblWaterType.Image"), System.Drawing.Image)
        Me.lblWaterType.ImageAlign = CType(resources.GetObject("lblWaterType.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblWaterType.ImageIndex = CType(resources.GetObject("lblWaterType.ImageIndex"), Integer)
        Me.lblWaterType.ImeMode = CType(resources.GetObject("lblWaterType.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblWaterType.Location = CType(resources.GetObject("lblWaterType.Location"), System.Drawing.Point)
        Me.lblWaterType.Name = "lblWaterType"
        Me.lblWaterType.RightToLeft = CType(resources.GetObject("lblWaterType.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblWaterType.Size = CType(resources.GetObject("lblWaterType.Size"), System.Drawing.Size)
        Me.lblWaterType.TabIndex = CType(resources.GetObject("lblWaterType.TabIndex"), Integer)
        Me.lblWaterType.Text = resources.GetString("lblWaterType.Text")
        Me.lblWaterType.TextAlign = CType(resources.GetObject("lblWaterType.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblWaterType.Visible = CType(resources.GetObject("lblWaterType.Visible"), Boolean)
        '
        'TabPage3
        '
        Me.TabPage3.AccessibleDescription = resources.GetString("TabPage3.AccessibleDescription")
        Me.TabPage3.AccessibleName = resources.GetString("TabPage3.AccessibleName")
        Me.TabPage3.Anchor = CType(resources.GetObject("TabPage3.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TabPage3.AutoScroll = CType(resources.GetObject("TabPage3.AutoScroll"), Boolean)
        Me.TabPage3.AutoScrollMargin = CType(resources.GetObject("TabPage3.AutoScrollMargin"), System.Drawing.Size)
        Me.TabPage3.AutoScrollMinSize = CType(resources.GetObject("TabPage3.AutoScrollMinSize"), System.Drawing.Size)
        Me.TabPage3.BackColor = System.Drawing.Color.FromArgb(CType(192, Byte), CType(255, Byte), CType(192, Byte))
        Me.TabPage3.BackgroundImage = CType(resources.GetObject("TabPage3.BackgroundImage"), System.Drawing.Image)
        Me.TabPage3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TabPage3.Controls.Add(Me.TDBGridScaling)
        Me.TabPage3.Controls.Add(Me.txtScaleInfo)
        Me.TabPage3.Controls.Add(Me.fraUserAdj)
        Me.TabPage3.Controls.Add(Me.GroupBox9)
        Me.TabPage3.Controls.Add(Me.grpScalingOpts)
        Me.TabPage3.Dock = CType(resources.GetObject("TabPage3.Dock"), System.Windows.Forms.DockStyle)
        Me.TabPage3.Enabled = CType(resources.GetObject("TabPage3.Enabled"), Boolean)
        Me.TabPage3.Font = CType(resources.GetObject("TabPage3.Font"), System.Drawing.Font)
        Me.TabPage3.ImageIndex = CType(resources.GetObject("TabPage3.ImageIndex"), Integer)
        Me.TabPage3.ImeMode = CType(resources.GetObject("TabPage3.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TabPage3.Location = CType(resources.GetObject("TabPage3.Location"), System.Drawing.Point)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.RightToLeft = CType(resources.GetObject("TabPage3.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TabPage3.Size = CType(resources.GetObject("TabPage3.Size"), System.Drawing.Size)
        Me.TabPage3.TabIndex = CType(resources.GetObject("TabPage3.TabIndex"), Integer)
        Me.TabPage3.Text = resources.GetString("TabPage3.Text")
        Me.TabPage3.ToolTipText = resources.GetString("TabPage3.ToolTipText")
        Me.TabPage3.Visible = CType(resources.GetObject("TabPage3.Visible"), Boolean)
        '
        'TDBGridScaling
        '
        Me.TDBGridScaling.AccessibleDescription = resources.GetString("TDBGridScaling.AccessibleDescription")
        Me.TDBGridScaling.AccessibleName = resources.GetString("TDBGridScaling.AccessibleName")
        Me.TDBGridScaling.AllowAddNew = CType(resources.GetObject("TDBGridScaling.AllowAddNew"), Boolean)
        Me.TDBGridScaling.AllowArrows = CType(resources.GetObject("TDBGridScaling.AllowArrows"), Boolean)
        Me.TDBGridScaling.AllowColMove = CType(resources.GetObject("TDBGridScaling.AllowColMove"), Boolean)
        Me.TDBGridScaling.AllowColSelect = CType(resources.GetObject("TDBGridScaling.AllowColSelect"), Boolean)
        Me.TDBGridScaling.AllowDelete = CType(resources.GetObject("TDBGridScaling.AllowDelete"), Boolean)
        Me.TDBGridScaling.AllowDrag = CType(resources.GetObject("TDBGridScaling.AllowDrag"), Boolean)
        Me.TDBGridScaling.AllowFilter = CType(resources.GetObject("TDBGridScaling.AllowFilter"), Boolean)
        Me.TDBGridScaling.AllowHorizontalSplit = CType(resources.GetObject("TDBGridScaling.AllowHorizontalSplit"), Boolean)
        Me.TDBGridScaling.AllowRowSelect = CType(resources.GetObject("TDBGridScaling.AllowRowSelect"), Boolean)
        Me.TDBGridScaling.AllowSort = CType(resources.GetObject("TDBGridScaling.AllowSort"), Boolean)
        Me.TDBGridScaling.AllowUpdate = CType(resources.GetObject("TDBGridScaling.AllowUpdate"), Boolean)
        Me.TDBGridScaling.AllowUpdateOnBlur = CType(resources.GetObject("TDBGridScaling.AllowUpdateOnBlur"), Boolean)
        Me.TDBGridScaling.AllowVerticalSplit = CType(resources.GetObject("TDBGridScaling.AllowVerticalSplit"), Boolean)
    End Sub

End Class
