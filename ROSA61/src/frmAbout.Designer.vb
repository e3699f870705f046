Partial Class frmAbout
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lnkClose As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents lblDomain As System.Windows.Forms.Label
    Friend WithEvents lblMachineName As System.Windows.Forms.Label
    Friend WithEvents lblLanguageCode As System.Windows.Forms.Label
    Friend WithEvents lblDB As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblRelDate As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAbout))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lnkClose = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblCopyright = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblRelDate = New System.Windows.Forms.Label
        Me.lblUserName = New System.Windows.Forms.Label
        Me.lblDomain = New System.Windows.Forms.Label
        Me.lblMachineName = New System.Windows.Forms.Label
        Me.lblLanguageCode = New System.Windows.Forms.Label
        Me.lblDB = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.AccessibleDescription = resources.GetString("PictureBox1.AccessibleDescription")
        Me.PictureBox1.AccessibleName = resources.GetString("PictureBox1.AccessibleName")
        Me.PictureBox1.Anchor = CType(resources.GetObject("PictureBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox1.Dock = CType(resources.GetObject("PictureBox1.Dock"), System.Windows.Forms.DockStyle)
        Me.PictureBox1.Enabled = CType(resources.GetObject("PictureBox1.Enabled"), Boolean)
        Me.PictureBox1.Font = CType(resources.GetObject("PictureBox1.Font"), System.Drawing.Font)
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.ImeMode = CType(resources.GetObject("PictureBox1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PictureBox1.Location = CType(resources.GetObject("PictureBox1.Location"), System.Drawing.Point)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.RightToLeft = CType(resources.GetObject("PictureBox1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PictureBox1.Size = CType(resources.GetObject("PictureBox1.Size"), System.Drawing.Size)
        Me.PictureBox1.SizeMode = CType(resources.GetObject("PictureBox1.SizeMode"), System.Windows.Forms.PictureBoxSizeMode)
        Me.PictureBox1.TabIndex = CType(resources.GetObject("PictureBox1.TabIndex"), Integer)
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Text = resources.GetString("PictureBox1.Text")
        Me.PictureBox1.Visible = CType(resources.GetObject("PictureBox1.Visible"), Boolean)
        '
        'lnkClose
        '
        Me.lnkClose.AccessibleDescription = resources.GetString("lnkClose.AccessibleDescription")
        Me.lnkClose.AccessibleName = resources.GetString("lnkClose.AccessibleName")
        Me.lnkClose.Anchor = CType(resources.GetObject("lnkClose.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lnkClose.AutoSize = CType(resources.GetObject("lnkClose.AutoSize"), Boolean)
        Me.lnkClose.Dock = CType(resources.GetObject("lnkClose.Dock"), System.Windows.Forms.DockStyle)
        Me.lnkClose.Enabled = CType(resources.GetObject("lnkClose.Enabled"), Boolean)
        Me.lnkClose.Font = CType(resources.GetObject("lnkClose.Font"), System.Drawing.Font)
        Me.lnkClose.Image = CType(resources.GetObject("lnkClose.Image"), System.Drawing.Image)
        Me.lnkClose.ImageAlign = CType(resources.GetObject("lnkClose.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lnkClose.ImageIndex = CType(resources.GetObject("lnkClose.ImageIndex"), Integer)
        Me.lnkClose.ImeMode = CType(resources.GetObject("lnkClose.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lnkClose.LinkArea = CType(resources.GetObject("lnkClose.LinkArea"), System.Windows.Forms.LinkArea)
        Me.lnkClose.Location = CType(resources.GetObject("lnkClose.Location"), System.Drawing.Point)
        Me.lnkClose.Name = "lnkClose"
        Me.lnkClose.RightToLeft = CType(resources.GetObject("lnkClose.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lnkClose.Size = CType(resources.GetObject("lnkClose.Size"), System.Drawing.Size)
        Me.lnkClose.TabIndex = CType(resources.GetObject("lnkClose.TabIndex"), Integer)
        Me.lnkClose.TabStop = True
        Me.lnkClose.Text = resources.GetString("lnkClose.Text")
        Me.lnkClose.TextAlign = CType(resources.GetObject("lnkClose.TextAlign"), System.Drawing.ContentAlignment)
        Me.lnkClose.Visible = CType(resources.GetObject("lnkClose.Visible"), Boolean)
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
        Me.Label1.ForeColor = System.Drawing.SystemColors.ActiveCaption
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
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaption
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
        'lblVersion
        '
        Me.lblVersion.AccessibleDescription = resources.GetString("lblVersion.AccessibleDescription")
        Me.lblVersion.AccessibleName = resources.GetString("lblVersion.AccessibleName")
        Me.lblVersion.Anchor = CType(resources.GetObject("lblVersion.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblVersion.AutoSize = CType(resources.GetObject("lblVersion.AutoSize"), Boolean)
        Me.lblVersion.Dock = CType(resources.GetObject("lblVersion.Dock"), System.Windows.Forms.DockStyle)
        Me.lblVersion.Enabled = CType(resources.GetObject("lblVersion.Enabled"), Boolean)
        Me.lblVersion.Font = CType(resources.GetObject("lblVersion.Font"), System.Drawing.Font)
        Me.lblVersion.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblVersion.Image = CType(resources.GetObject("lblVersion.Image"), System.Drawing.Image)
        Me.lblVersion.ImageAlign = CType(resources.GetObject("lblVersion.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblVersion.ImageIndex = CType(resources.GetObject("lblVersion.ImageIndex"), Integer)
        Me.lblVersion.ImeMode = CType(resources.GetObject("lblVersion.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblVersion.Location = CType(resources.GetObject("lblVersion.Location"), System.Drawing.Point)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.RightToLeft = CType(resources.GetObject("lblVersion.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblVersion.Size = CType(resources.GetObject("lblVersion.Size"), System.Drawing.Size)
        Me.lblVersion.TabIndex = CType(resources.GetObject("lblVersion.TabIndex"), Integer)
        Me.lblVersion.Text = resources.GetString("lblVersion.Text")
        Me.lblVersion.TextAlign = CType(resources.GetObject("lblVersion.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblVersion.Visible = CType(resources.GetObject("lblVersion.Visible"), Boolean)
        '
        'lblCopyright
        '
        Me.lblCopyright.AccessibleDescription = resources.GetString("lblCopyright.AccessibleDescription")
        Me.lblCopyright.AccessibleName = resources.GetString("lblCopyright.AccessibleName")
        Me.lblCopyright.Anchor = CType(resources.GetObject("lblCopyright.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblCopyright.AutoSize = CType(resources.GetObject("lblCopyright.AutoSize"), Boolean)
        Me.lblCopyright.Dock = CType(resources.GetObject("lblCopyright.Dock"), System.Windows.Forms.DockStyle)
        Me.lblCopyright.Enabled = CType(resources.GetObject("lblCopyright.Enabled"), Boolean)
        Me.lblCopyright.Font = CType(resources.GetObject("lblCopyright.Font"), System.Drawing.Font)
        Me.lblCopyright.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblCopyright.Image = CType(resources.GetObject("lblCopyright.Image"), System.Drawing.Image)
        Me.lblCopyright.ImageAlign = CType(resources.GetObject("lblCopyright.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblCopyright.ImageIndex = CType(resources.GetObject("lblCopyright.ImageIndex"), Integer)
        Me.lblCopyright.ImeMode = CType(resources.GetObject("lblCopyright.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblCopyright.Location = CType(resources.GetObject("lblCopyright.Location"), System.Drawing.Point)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.RightToLeft = CType(resources.GetObject("lblCopyright.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblCopyright.Size = CType(resources.GetObject("lblCopyright.Size"), System.Drawing.Size)
        Me.lblCopyright.TabIndex = CType(resources.GetObject("lblCopyright.TabIndex"), Integer)
        Me.lblCopyright.Text = resources.GetString("lblCopyright.Text")
        Me.lblCopyright.TextAlign = CType(resources.GetObject("lblCopyright.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblCopyright.Visible = CType(resources.GetObject("lblCopyright.Visible"), Boolean)
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = resources.GetString("Label4.AccessibleDescription")
        Me.Label4.AccessibleName = resources.GetString("Label4.AccessibleName")
        Me.Label4.Anchor = CType(resources.GetObject("Label4.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = CType(resources.GetObject("Label4.AutoSize"), Boolean)
        Me.Label4.Dock = CType(resources.GetObject("Label4.Dock"), System.Windows.Forms.DockStyle)
        Me.Label4.Enabled = CType(resources.GetObject("Label4.Enabled"), Boolean)
        Me.Label4.Font = CType(resources.GetObject("Label4.Font"), System.Drawing.Font)
        Me.Label4.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label4.Image = CType(resources.GetObject("Label4.Image"), System.Drawing.Image)
        Me.Label4.ImageAlign = CType(resources.GetObject("Label4.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label4.ImageIndex = CType(resources.GetObject("Label4.ImageIndex"), Integer)
        Me.Label4.ImeMode = CType(resources.GetObject("Label4.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label4.Location = CType(resources.GetObject("Label4.Location"), System.Drawing.Point)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = CType(resources.GetObject("Label4.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label4.Size = CType(resources.GetObject("Label4.Size"), System.Drawing.Size)
        Me.Label4.TabIndex = CType(resources.GetObject("Label4.TabIndex"), Integer)
        Me.Label4.Text = resources.GetString("Label4.Text")
        Me.Label4.TextAlign = CType(resources.GetObject("Label4.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label4.Visible = CType(resources.GetObject("Label4.Visible"), Boolean)
        '
        'lblRelDate
        '
        Me.lblRelDate.AccessibleDescription = resources.GetString("lblRelDate.AccessibleDescription")
        Me.lblRelDate.AccessibleName = resources.GetString("lblRelDate.AccessibleName")
        Me.lblRelDate.Anchor = CType(resources.GetObject("lblRelDate.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblRelDate.AutoSize = CType(resources.GetObject("lblRelDate.AutoSize"), Boolean)
        Me.lblRelDate.Dock = CType(resources.GetObject("lblRelDate.Dock"), System.Windows.Forms.DockStyle)
        Me.lblRelDate.Enabled = CType(resources.GetObject("lblRelDate.Enabled"), Boolean)
        Me.lblRelDate.Font = CType(resources.GetObject("lblRelDate.Font"), System.Drawing.Font)
        Me.lblRelDate.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblRelDate.Image = CType(resources.GetObject("lblRelDate.Image"), System.Drawing.Image)
        Me.lblRelDate.ImageAlign = CType(resources.GetObject("lblRelDate.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblRelDate.ImageIndex = CType(resources.GetObject("lblRelDate.ImageIndex"), Integer)
        Me.lblRelDate.ImeMode = CType(resources.GetObject("lblRelDate.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblRelDate.Location = CType(resources.GetObject("lblRelDate.Location"), System.Drawing.Point)
        Me.lblRelDate.Name = "lblRelDate"
        Me.lblRelDate.RightToLeft = CType(resources.GetObject("lblRelDate.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblRelDate.Size = CType(resources.GetObject("lblRelDate.Size"), System.Drawing.Size)
        Me.lblRelDate.TabIndex = CType(resources.GetObject("lblRelDate.TabIndex"), Integer)
        Me.lblRelDate.Text = resources.GetString("lblRelDate.Text")
        Me.lblRelDate.TextAlign = CType(resources.GetObject("lblRelDate.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblRelDate.Visible = CType(resources.GetObject("lblRelDate.Visible"), Boolean)
        '
        'lblUserName
        '
        Me.lblUserName.AccessibleDescription = resources.GetString("lblUserName.AccessibleDescription")
        Me.lblUserName.AccessibleName = resources.GetString("lblUserName.AccessibleName")
        Me.lblUserName.Anchor = CType(resources.GetObject("lblUserName.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblUserName.AutoSize = CType(resources.GetObject("lblUserName.AutoSize"), Boolean)
        Me.lblUserName.Dock = CType(resources.GetObject("lblUserName.Dock"), System.Windows.Forms.DockStyle)
        Me.lblUserName.Enabled = CType(resources.GetObject("lblUserName.Enabled"), Boolean)
        Me.lblUserName.Font = CType(resources.GetObject("lblUserName.Font"), System.Drawing.Font)
        Me.lblUserName.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblUserName.Image = CType(resources.GetObject("lblUserName.Image"), System.Drawing.Image)
        Me.lblUserName.ImageAlign = CType(resources.GetObject("lblUserName.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblUserName.ImageIndex = CType(resources.GetObject("lblUserName.ImageIndex"), Integer)
        Me.lblUserName.ImeMode = CType(resources.GetObject("lblUserName.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblUserName.Location = CType(resources.GetObject("lblUserName.Location"), System.Drawing.Point)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.RightToLeft = CType(resources.GetObject("lblUserName.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblUserName.Size = CType(resources.GetObject("lblUserName.Size"), System.Drawing.Size)
        Me.lblUserName.TabIndex = CType(resources.GetObject("lblUserName.TabIndex"), Integer)
        Me.lblUserName.Text = resources.GetString("lblUserName.Text")
        Me.lblUserName.TextAlign = CType(resources.GetObject("lblUserName.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblUserName.Visible = CType(resources.GetObject("lblUserName.Visible"), Boolean)
        '
        'lblDomain
        '
        Me.lblDomain.AccessibleDescription = resources.GetString("lblDomain.AccessibleDescription")
        Me.lblDomain.AccessibleName = resources.GetString("lblDomain.AccessibleName")
        Me.lblDomain.Anchor = CType(resources.GetObject("lblDomain.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblDomain.AutoSize = CType(resources.GetObject("lblDomain.AutoSize"), Boolean)
        Me.lblDomain.Dock = CType(resources.GetObject("lblDomain.Dock"), System.Windows.Forms.DockStyle)
        Me.lblDomain.Enabled = CType(resources.GetObject("lblDomain.Enabled"), Boolean)
        Me.lblDomain.Font = CType(resources.GetObject("lblDomain.Font"), System.Drawing.Font)
        Me.lblDomain.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblDomain.Image = CType(resources.GetObject("lblDomain.Image"), System.Drawing.Image)
        Me.lblDomain.ImageAlign = CType(resources.GetObject("lblDomain.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblDomain.ImageIndex = CType(resources.GetObject("lblDomain.ImageIndex"), Integer)
        Me.lblDomain.ImeMode = CType(resources.GetObject("lblDomain.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblDomain.Location = CType(resources.GetObject("lblDomain.Location"), System.Drawing.Point)
        Me.lblDomain.Name = "lblDomain"
        Me.lblDomain.RightToLeft = CType(resources.GetObject("lblDomain.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblDomain.Size = CType(resources.GetObject("lblDomain.Size"), System.Drawing.Size)
        Me.lblDomain.TabIndex = CType(resources.GetObject("lblDomain.TabIndex"), Integer)
        Me.lblDomain.Text = resources.GetString("lblDomain.Text")
        Me.lblDomain.TextAlign = CType(resources.GetObject("lblDomain.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblDomain.Visible = CType(resources.GetObject("lblDomain.Visible"), Boolean)
        '
        'lblMachineName
        '
        Me.lblMachineName.AccessibleDescription = resources.GetString("lblMachineName.AccessibleDescription")
        Me.lblMachineName.AccessibleName = resources.GetString("lblMachineName.AccessibleName")
        Me.lblMachineName.Anchor = CType(resources.GetObject("lblMachineName.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblMachineName.AutoSize = CType(resources.GetObject("lblMachineName.AutoSize"), Boolean)
        Me.lblMachineName.Dock = CType(resources.GetObject("lblMachineName.Dock"), System.Windows.Forms.DockStyle)
        Me.lblMachineName.Enabled = CType(resources.GetObject("lblMachineName.Enabled"), Boolean)
        Me.lblMachineName.Font = CType(resources.GetObject("lblMachineName.Font"), System.Drawing.Font)
        Me.lblMachineName.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblMachineName.Image = CType(resources.GetObject("lblMachineName.Image"), System.Drawing.Image)
        Me.lblMachineName.ImageAlign = CType(resources.GetObject("lblMachineName.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblMachineName.ImageIndex = CType(resources.GetObject("lblMachineName.ImageIndex"), Integer)
        Me.lblMachineName.ImeMode = CType(resources.GetObject("lblMachineName.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblMachineName.Location = CType(resources.GetObject("lblMachineName.Location"), System.Drawing.Point)
        Me.lblMachineName.Name = "lblMachineName"
        Me.lblMachineName.RightToLeft = CType(resources.GetObject("lblMachineName.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblMachineName.Size = CType(resources.GetObject("lblMachineName.Size"), System.Drawing.Size)
        Me.lblMachineName.TabIndex = CType(resources.GetObject("lblMachineName.TabIndex"), Integer)
        Me.lblMachineName.Text = resources.GetString("lblMachineName.Text")
        Me.lblMachineName.TextAlign = CType(resources.GetObject("lblMachineName.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblMachineName.Visible = CType(resources.GetObject("lblMachineName.Visible"), Boolean)
        '
        'lblLanguageCode
        '
        Me.lblLanguageCode.AccessibleDescription = resources.GetString("lblLanguageCode.AccessibleDescription")
        Me.lblLanguageCode.AccessibleName = resources.GetString("lblLanguageCode.AccessibleName")
        Me.lblLanguageCode.Anchor = CType(resources.GetObject("lblLanguageCode.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblLanguageCode.AutoSize = CType(resources.GetObject("lblLanguageCode.AutoSize"), Boolean)
        Me.lblLanguageCode.Dock = CType(resources.GetObject("lblLanguageCode.Dock"), System.Windows.Forms.DockStyle)
        Me.lblLanguageCode.Enabled = CType(resources.GetObject("lblLanguageCode.Enabled"), Boolean)
        Me.lblLanguageCode.Font = CType(resources.GetObject("lblLanguageCode.Font"), System.Drawing.Font)
        Me.lblLanguageCode.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblLanguageCode.Image = CType(resources.GetObject("lblLanguageCode.Image"), System.Drawing.Image)
        Me.lblLanguageCode.ImageAlign = CType(resources.GetObject("lblLanguageCode.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblLanguageCode.ImageIndex = CType(resources.GetObject("lblLanguageCode.ImageIndex"), Integer)
        Me.lblLanguageCode.ImeMode = CType(resources.GetObject("lblLanguageCode.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblLanguageCode.Location = CType(resources.GetObject("lblLanguageCode.Location"), System.Drawing.Point)
        Me.lblLanguageCode.Name = "lblLanguageCode"
        Me.lblLanguageCode.RightToLeft = CType(resources.GetObject("lblLanguageCode.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblLanguageCode.Size = CType(resources.GetObject("lblLanguageCode.Size"), System.Drawing.Size)
        Me.lblLanguageCode.TabIndex = CType(resources.GetObject("lblLanguageCode.TabIndex"), Integer)
        Me.lblLanguageCode.Text = resources.GetString("lblLanguageCode.Text")
        Me.lblLanguageCode.TextAlign = CType(resources.GetObject("lblLanguageCode.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblLanguageCode.Visible = CType(resources.GetObject("lblLanguageCode.Visible"), Boolean)
        '
        'lblDB
        '
        Me.lblDB.AccessibleDescription = resources.GetString("lblDB.AccessibleDescription")
        Me.lblDB.AccessibleName = resources.GetString("lblDB.AccessibleName")
        Me.lblDB.Anchor = CType(resources.GetObject("lblDB.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblDB.AutoSize = CType(resources.GetObject("lblDB.AutoSize"), Boolean)
        Me.lblDB.Dock = CType(resources.GetObject("lblDB.Dock"), System.Windows.Forms.DockStyle)
        Me.lblDB.Enabled = CType(resources.GetObject("lblDB.Enabled"), Boolean)
        Me.lblDB.Font = CType(resources.GetObject("lblDB.Font"), System.Drawing.Font)
        Me.lblDB.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblDB.Image = CType(resources.GetObject("lblDB.Image"), System.Drawing.Image)
        Me.lblDB.ImageAlign = CType(resources.GetObject("lblDB.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblDB.ImageIndex = CType(resources.GetObject("lblDB.ImageIndex"), Integer)
        Me.lblDB.ImeMode = CType(resources.GetObject("lblDB.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblDB.Location = CType(resources.GetObject("lblDB.Location"), System.Drawing.Point)
        Me.lblDB.Name = "lblDB"
        Me.lblDB.RightToLeft = CType(resources.GetObject("lblDB.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblDB.Size = CType(resources.GetObject("lblDB.Size"), System.Drawing.Size)
        Me.lblDB.TabIndex = CType(resources.GetObject("lblDB.TabIndex"), Integer)
        Me.lblDB.Text = resources.GetString("lblDB.Text")
        Me.lblDB.TextAlign = CType(resources.GetObject("lblDB.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblDB.Visible = CType(resources.GetObject("lblDB.Visible"), Boolean)
        '
        'frmAbout
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.Add(Me.lblDB)
        Me.Controls.Add(Me.lblLanguageCode)
        Me.Controls.Add(Me.lblMachineName)
        Me.Controls.Add(Me.lblDomain)
        Me.Controls.Add(Me.lblUserName)
        Me.Controls.Add(Me.lblRelDate)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblCopyright)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lnkClose)
        Me.Controls.Add(Me.PictureBox1)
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
        Me.Name = "frmAbout"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.ResumeLayout(False)

    End Sub

End Class
