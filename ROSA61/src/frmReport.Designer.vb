Option Strict On
Option Explicit On 
Partial Class frmReport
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

    Friend WithEvents AxWebBrowser1 As AxSHDocVw.AxWebBrowser
    Friend WithEvents lnkOverview As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkNewWindow As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkClose As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkPrint As System.Windows.Forms.LinkLabel
    Friend WithEvents AxWebBrowser2 As AxSHDocVw.AxWebBrowser
    Friend WithEvents lnkPrintSetup As System.Windows.Forms.LinkLabel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmReport))
        Me.lnkNewWindow = New System.Windows.Forms.LinkLabel()
        Me.lnkClose = New System.Windows.Forms.LinkLabel()
        Me.lnkPrint = New System.Windows.Forms.LinkLabel()
        Me.AxWebBrowser2 = New AxSHDocVw.AxWebBrowser()
        Me.lnkPrintSetup = New System.Windows.Forms.LinkLabel()
        CType(Me.AxWebBrowser2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lnkNewWindow
        '
        Me.lnkNewWindow.AccessibleDescription = resources.GetString("lnkNewWindow.AccessibleDescription")
        Me.lnkNewWindow.AccessibleName = resources.GetString("lnkNewWindow.AccessibleName")
        Me.lnkNewWindow.Anchor = CType(resources.GetObject("lnkNewWindow.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lnkNewWindow.AutoSize = CType(resources.GetObject("lnkNewWindow.AutoSize"), Boolean)
        Me.lnkNewWindow.Dock = CType(resources.GetObject("lnkNewWindow.Dock"), System.Windows.Forms.DockStyle)
        Me.lnkNewWindow.Enabled = CType(resources.GetObject("lnkNewWindow.Enabled"), Boolean)
        Me.lnkNewWindow.Font = CType(resources.GetObject("lnkNewWindow.Font"), System.Drawing.Font)
        Me.lnkNewWindow.Image = CType(resources.GetObject("lnkNewWindow.Image"), System.Drawing.Image)
        Me.lnkNewWindow.ImageAlign = CType(resources.GetObject("lnkNewWindow.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lnkNewWindow.ImageIndex = CType(resources.GetObject("lnkNewWindow.ImageIndex"), Integer)
        Me.lnkNewWindow.ImeMode = CType(resources.GetObject("lnkNewWindow.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lnkNewWindow.LinkArea = CType(resources.GetObject("lnkNewWindow.LinkArea"), System.Windows.Forms.LinkArea)
        Me.lnkNewWindow.Location = CType(resources.GetObject("lnkNewWindow.Location"), System.Drawing.Point)
        Me.lnkNewWindow.Name = "lnkNewWindow"
        Me.lnkNewWindow.RightToLeft = CType(resources.GetObject("lnkNewWindow.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lnkNewWindow.Size = CType(resources.GetObject("lnkNewWindow.Size"), System.Drawing.Size)
        Me.lnkNewWindow.TabIndex = CType(resources.GetObject("lnkNewWindow.TabIndex"), Integer)
        Me.lnkNewWindow.TabStop = True
        Me.lnkNewWindow.Text = resources.GetString("lnkNewWindow.Text")
        Me.lnkNewWindow.TextAlign = CType(resources.GetObject("lnkNewWindow.TextAlign"), System.Drawing.ContentAlignment)
        Me.lnkNewWindow.Visible = CType(resources.GetObject("lnkNewWindow.Visible"), Boolean)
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
        'AxWebBrowser2
        '
        Me.AxWebBrowser2.AccessibleDescription = resources.GetString("AxWebBrowser2.AccessibleDescription")
        Me.AxWebBrowser2.AccessibleName = resources.GetString("AxWebBrowser2.AccessibleName")
        Me.AxWebBrowser2.Anchor = CType(resources.GetObject("AxWebBrowser2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AxWebBrowser2.BackgroundImage = CType(resources.GetObject("AxWebBrowser2.BackgroundImage"), System.Drawing.Image)
        Me.AxWebBrowser2.Dock = CType(resources.GetObject("AxWebBrowser2.Dock"), System.Windows.Forms.DockStyle)
        Me.AxWebBrowser2.Enabled = CType(resources.GetObject("AxWebBrowser2.Enabled"), Boolean)
        Me.AxWebBrowser2.Font = CType(resources.GetObject("AxWebBrowser2.Font"), System.Drawing.Font)
        Me.AxWebBrowser2.ImeMode = CType(resources.GetObject("AxWebBrowser2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.AxWebBrowser2.Location = CType(resources.GetObject("AxWebBrowser2.Location"), System.Drawing.Point)
        Me.AxWebBrowser2.OcxState = CType(resources.GetObject("AxWebBrowser2.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxWebBrowser2.RightToLeft = CType(resources.GetObject("AxWebBrowser2.RightToLeft"), Boolean)
        Me.AxWebBrowser2.Size = CType(resources.GetObject("AxWebBrowser2.Size"), System.Drawing.Size)
        Me.AxWebBrowser2.TabIndex = CType(resources.GetObject("AxWebBrowser2.TabIndex"), Integer)
        Me.AxWebBrowser2.Text = resources.GetString("AxWebBrowser2.Text")
        Me.AxWebBrowser2.Visible = CType(resources.GetObject("AxWebBrowser2.Visible"), Boolean)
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
        'frmReport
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
        Me.Controls.Add(Me.AxWebBrowser2)
        Me.Controls.Add(Me.lnkPrint)
        Me.Controls.Add(Me.lnkClose)
        Me.Controls.Add(Me.lnkNewWindow)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "frmReport"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.AxWebBrowser2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
