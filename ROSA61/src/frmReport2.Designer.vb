Partial Class frmReport2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents AxWebBrowser1 As AxSHDocVw.AxWebBrowser
    Friend WithEvents lnkClose As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkPrint As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkPrintSetup As System.Windows.Forms.LinkLabel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmReport2))
        Me.AxWebBrowser1 = New AxSHDocVw.AxWebBrowser
        Me.lnkClose = New System.Windows.Forms.LinkLabel
        Me.lnkPrint = New System.Windows.Forms.LinkLabel
        Me.lnkPrintSetup = New System.Windows.Forms.LinkLabel
        CType(Me.AxWebBrowser1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AxWebBrowser1
        '
        Me.AxWebBrowser1.AccessibleDescription = resources.GetString("AxWebBrowser1.AccessibleDescription")
        Me.AxWebBrowser1.AccessibleName = resources.GetString("AxWebBrowser1.AccessibleName")
        Me.AxWebBrowser1.Anchor = CType(resources.GetObject("AxWebBrowser1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AxWebBrowser1.BackgroundImage = CType(resources.GetObject("AxWebBrowser1.BackgroundImage"), System.Drawing.Image)
        Me.AxWebBrowser1.Dock = CType(resources.GetObject("AxWebBrowser1.Dock"), System.Windows.Forms.DockStyle)
        Me.AxWebBrowser1.Enabled = CType(resources.GetObject("AxWebBrowser1.Enabled"), Boolean)
        Me.AxWebBrowser1.Font = CType(resources.GetObject("AxWebBrowser1.Font"), System.Drawing.Font)
        Me.AxWebBrowser1.ImeMode = CType(resources.GetObject("AxWebBrowser1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.AxWebBrowser1.Location = CType(resources.GetObject("AxWebBrowser1.Location"), System.Drawing.Point)
        Me.AxWebBrowser1.OcxState = CType(resources.GetObject("AxWebBrowser1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxWebBrowser1.RightToLeft = CType(resources.GetObject("AxWebBrowser1.RightToLeft"), Boolean)
        Me.AxWebBrowser1.Size = CType(resources.GetObject("AxWebBrowser1.Size"), System.Drawing.Size)
        Me.AxWebBrowser1.TabIndex = CType(resources.GetObject("AxWebBrowser1.TabIndex"), Integer)
        Me.AxWebBrowser1.Text = resources.GetString("AxWebBrowser1.Text")
        Me.AxWebBrowser1.Visible = CType(resources.GetObject("AxWebBrowser1.Visible"), Boolean)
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
        'lnkPrint
        '
        Me.lnkPrint.AccessibleDescription = resources.GetString("lnkPrint.AccessibleDescription")
        Me.lnkPrint.AccessibleName = resources.GetString("lnkPrint.AccessibleName")
        Me.lnkPrint.Anchor = CType(resources.GetObject("lnkPrint.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lnkPrint.AutoSize = CType(resources.GetObject("lnkPrint.AutoSize"), Boolean)
        Me.lnkPrint.Dock = CType(resources.GetObject("lnkPrint.Dock"), System.Windows.Forms.DockStyle)
        Me.lnkPrint.Enabled = CType(resources.GetObject("lnkPrint.Enabled"), Boolean)
        Me.lnkPrint.Font = CType(resources.GetObject("lnkPrint.Font"), System.Drawing.Font)
        Me.lnkPrint.Image = CType(resources.GetObject("lnkPrint.Image"), System.Drawing.Image)
        Me.lnkPrint.ImageAlign = CType(resources.GetObject("lnkPrint.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lnkPrint.ImageIndex = CType(resources.GetObject("lnkPrint.ImageIndex"), Integer)
        Me.lnkPrint.ImeMode = CType(resources.GetObject("lnkPrint.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lnkPrint.LinkArea = CType(resources.GetObject("lnkPrint.LinkArea"), System.Windows.Forms.LinkArea)
        Me.lnkPrint.Location = CType(resources.GetObject("lnkPrint.Location"), System.Drawing.Point)
        Me.lnkPrint.Name = "lnkPrint"
        Me.lnkPrint.RightToLeft = CType(resources.GetObject("lnkPrint.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lnkPrint.Size = CType(resources.GetObject("lnkPrint.Size"), System.Drawing.Size)
        Me.lnkPrint.TabIndex = CType(resources.GetObject("lnkPrint.TabIndex"), Integer)
        Me.lnkPrint.TabStop = True
        Me.lnkPrint.Text = resources.GetString("lnkPrint.Text")
        Me.lnkPrint.TextAlign = CType(resources.GetObject("lnkPrint.TextAlign"), System.Drawing.ContentAlignment)
        Me.lnkPrint.Visible = CType(resources.GetObject("lnkPrint.Visible"), Boolean)
        '
        'lnkPrintSetup
        '
        Me.lnkPrintSetup.AccessibleDescription = resources.GetString("lnkPrintSetup.AccessibleDescription")
        Me.lnkPrintSetup.AccessibleName = resources.GetString("lnkPrintSetup.AccessibleName")
        Me.lnkPrintSetup.Anchor = CType(resources.GetObject("lnkPrintSetup.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lnkPrintSetup.AutoSize = CType(resources.GetObject("lnkPrintSetup.AutoSize"), Boolean)
        Me.lnkPrintSetup.Dock = CType(resources.GetObject("lnkPrintSetup.Dock"), System.Windows.Forms.DockStyle)
        Me.lnkPrintSetup.Enabled = CType(resources.GetObject("lnkPrintSetup.Enabled"), Boolean)
        Me.lnkPrintSetup.Font = CType(resources.GetObject("lnkPrintSetup.Font"), System.Drawing.Font)
        Me.lnkPrintSetup.Image = CType(resources.GetObject("lnkPrintSetup.Image"), System.Drawing.Image)
        Me.lnkPrintSetup.ImageAlign = CType(resources.GetObject("lnkPrintSetup.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lnkPrintSetup.ImageIndex = CType(resources.GetObject("lnkPrintSetup.ImageIndex"), Integer)
        Me.lnkPrintSetup.ImeMode = CType(resources.GetObject("lnkPrintSetup.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lnkPrintSetup.LinkArea = CType(resources.GetObject("lnkPrintSetup.LinkArea"), System.Windows.Forms.LinkArea)
        Me.lnkPrintSetup.Location = CType(resources.GetObject("lnkPrintSetup.Location"), System.Drawing.Point)
        Me.lnkPrintSetup.Name = "lnkPrintSetup"
        Me.lnkPrintSetup.RightToLeft = CType(resources.GetObject("lnkPrintSetup.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lnkPrintSetup.Size = CType(resources.GetObject("lnkPrintSetup.Size"), System.Drawing.Size)
        Me.lnkPrintSetup.TabIndex = CType(resources.GetObject("lnkPrintSetup.TabIndex"), Integer)
        Me.lnkPrintSetup.TabStop = True
        Me.lnkPrintSetup.Text = resources.GetString("lnkPrintSetup.Text")
        Me.lnkPrintSetup.TextAlign = CType(resources.GetObject("lnkPrintSetup.TextAlign"), System.Drawing.ContentAlignment)
        Me.lnkPrintSetup.Visible = CType(resources.GetObject("lnkPrintSetup.Visible"), Boolean)
        '
        'frmReport2
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.Add(Me.lnkPrintSetup)
        Me.Controls.Add(Me.lnkPrint)
        Me.Controls.Add(Me.lnkClose)
        Me.Controls.Add(Me.AxWebBrowser1)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "frmReport2"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        CType(Me.AxWebBrowser1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
