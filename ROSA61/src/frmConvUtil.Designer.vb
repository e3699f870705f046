Partial Class frmConvUtil
#Region " Windows Form Designer generated code "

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

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmConvUtil))
        Me.btnDbBrowse = New System.Windows.Forms.Button
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox
        Me.lblTargetFolder = New System.Windows.Forms.Label
        Me.btnTargetBrowse = New System.Windows.Forms.Button
        Me.btnRun = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblDbPath = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lstStatus = New System.Windows.Forms.ListBox
        Me.grpProjects = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblMsg = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.grpProjects.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDbBrowse
        '
        Me.btnDbBrowse.AccessibleDescription = resources.GetString("btnDbBrowse.AccessibleDescription")
        Me.btnDbBrowse.AccessibleName = resources.GetString("btnDbBrowse.AccessibleName")
        Me.btnDbBrowse.Anchor = CType(resources.GetObject("btnDbBrowse.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnDbBrowse.BackgroundImage = CType(resources.GetObject("btnDbBrowse.BackgroundImage"), System.Drawing.Image)
        Me.btnDbBrowse.Dock = CType(resources.GetObject("btnDbBrowse.Dock"), System.Windows.Forms.DockStyle)
        Me.btnDbBrowse.Enabled = CType(resources.GetObject("btnDbBrowse.Enabled"), Boolean)
        Me.btnDbBrowse.FlatStyle = CType(resources.GetObject("btnDbBrowse.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnDbBrowse.Font = CType(resources.GetObject("btnDbBrowse.Font"), System.Drawing.Font)
        Me.btnDbBrowse.Image = CType(resources.GetObject("btnDbBrowse.Image"), System.Drawing.Image)
        Me.btnDbBrowse.ImageAlign = CType(resources.GetObject("btnDbBrowse.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnDbBrowse.ImageIndex = CType(resources.GetObject("btnDbBrowse.ImageIndex"), Integer)
        Me.btnDbBrowse.ImeMode = CType(resources.GetObject("btnDbBrowse.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnDbBrowse.Location = CType(resources.GetObject("btnDbBrowse.Location"), System.Drawing.Point)
        Me.btnDbBrowse.Name = "btnDbBrowse"
        Me.btnDbBrowse.RightToLeft = CType(resources.GetObject("btnDbBrowse.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnDbBrowse.Size = CType(resources.GetObject("btnDbBrowse.Size"), System.Drawing.Size)
        Me.btnDbBrowse.TabIndex = CType(resources.GetObject("btnDbBrowse.TabIndex"), Integer)
        Me.btnDbBrowse.Text = resources.GetString("btnDbBrowse.Text")
        Me.btnDbBrowse.TextAlign = CType(resources.GetObject("btnDbBrowse.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnDbBrowse.Visible = CType(resources.GetObject("btnDbBrowse.Visible"), Boolean)
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.AccessibleDescription = resources.GetString("CheckedListBox1.AccessibleDescription")
        Me.CheckedListBox1.AccessibleName = resources.GetString("CheckedListBox1.AccessibleName")
        Me.CheckedListBox1.Anchor = CType(resources.GetObject("CheckedListBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.CheckedListBox1.BackgroundImage = CType(resources.GetObject("CheckedListBox1.BackgroundImage"), System.Drawing.Image)
        Me.CheckedListBox1.ColumnWidth = CType(resources.GetObject("CheckedListBox1.ColumnWidth"), Integer)
        Me.CheckedListBox1.Dock = CType(resources.GetObject("CheckedListBox1.Dock"), System.Windows.Forms.DockStyle)
        Me.CheckedListBox1.Enabled = CType(resources.GetObject("CheckedListBox1.Enabled"), Boolean)
        Me.CheckedListBox1.Font = CType(resources.GetObject("CheckedListBox1.Font"), System.Drawing.Font)
        Me.CheckedListBox1.HorizontalExtent = CType(resources.GetObject("CheckedListBox1.HorizontalExtent"), Integer)
        Me.CheckedListBox1.HorizontalScrollbar = CType(resources.GetObject("CheckedListBox1.HorizontalScrollbar"), Boolean)
        Me.CheckedListBox1.ImeMode = CType(resources.GetObject("CheckedListBox1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.CheckedListBox1.IntegralHeight = CType(resources.GetObject("CheckedListBox1.IntegralHeight"), Boolean)
        Me.CheckedListBox1.Location = CType(resources.GetObject("CheckedListBox1.Location"), System.Drawing.Point)
        Me.CheckedListBox1.MultiColumn = True
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.RightToLeft = CType(resources.GetObject("CheckedListBox1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.CheckedListBox1.ScrollAlwaysVisible = CType(resources.GetObject("CheckedListBox1.ScrollAlwaysVisible"), Boolean)
        Me.CheckedListBox1.Size = CType(resources.GetObject("CheckedListBox1.Size"), System.Drawing.Size)
        Me.CheckedListBox1.TabIndex = CType(resources.GetObject("CheckedListBox1.TabIndex"), Integer)
        Me.CheckedListBox1.Visible = CType(resources.GetObject("CheckedListBox1.Visible"), Boolean)
        '
        'lblTargetFolder
        '
        Me.lblTargetFolder.AccessibleDescription = resources.GetString("lblTargetFolder.AccessibleDescription")
        Me.lblTargetFolder.AccessibleName = resources.GetString("lblTargetFolder.AccessibleName")
        Me.lblTargetFolder.Anchor = CType(resources.GetObject("lblTargetFolder.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblTargetFolder.AutoSize = CType(resources.GetObject("lblTargetFolder.AutoSize"), Boolean)
        Me.lblTargetFolder.Dock = CType(resources.GetObject("lblTargetFolder.Dock"), System.Windows.Forms.DockStyle)
        Me.lblTargetFolder.Enabled = CType(resources.GetObject("lblTargetFolder.Enabled"), Boolean)
        Me.lblTargetFolder.Font = CType(resources.GetObject("lblTargetFolder.Font"), System.Drawing.Font)
        Me.lblTargetFolder.ForeColor = System.Drawing.Color.Blue
        Me.lblTargetFolder.Image = CType(resources.GetObject("lblTargetFolder.Image"), System.Drawing.Image)
        Me.lblTargetFolder.ImageAlign = CType(resources.GetObject("lblTargetFolder.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblTargetFolder.ImageIndex = CType(resources.GetObject("lblTargetFolder.ImageIndex"), Integer)
        Me.lblTargetFolder.ImeMode = CType(resources.GetObject("lblTargetFolder.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblTargetFolder.Location = CType(resources.GetObject("lblTargetFolder.Location"), System.Drawing.Point)
        Me.lblTargetFolder.Name = "lblTargetFolder"
        Me.lblTargetFolder.RightToLeft = CType(resources.GetObject("lblTargetFolder.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblTargetFolder.Size = CType(resources.GetObject("lblTargetFolder.Size"), System.Drawing.Size)
        Me.lblTargetFolder.TabIndex = CType(resources.GetObject("lblTargetFolder.TabIndex"), Integer)
        Me.lblTargetFolder.Text = resources.GetString("lblTargetFolder.Text")
        Me.lblTargetFolder.TextAlign = CType(resources.GetObject("lblTargetFolder.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblTargetFolder.Visible = CType(resources.GetObject("lblTargetFolder.Visible"), Boolean)
        '
        'btnTargetBrowse
        '
        Me.btnTargetBrowse.AccessibleDescription = resources.GetString("btnTargetBrowse.AccessibleDescription")
        Me.btnTargetBrowse.AccessibleName = resources.GetString("btnTargetBrowse.AccessibleName")
        Me.btnTargetBrowse.Anchor = CType(resources.GetObject("btnTargetBrowse.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnTargetBrowse.BackgroundImage = CType(resources.GetObject("btnTargetBrowse.BackgroundImage"), System.Drawing.Image)
        Me.btnTargetBrowse.Dock = CType(resources.GetObject("btnTargetBrowse.Dock"), System.Windows.Forms.DockStyle)
        Me.btnTargetBrowse.Enabled = CType(resources.GetObject("btnTargetBrowse.Enabled"), Boolean)
        Me.btnTargetBrowse.FlatStyle = CType(resources.GetObject("btnTargetBrowse.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnTargetBrowse.Font = CType(resources.GetObject("btnTargetBrowse.Font"), System.Drawing.Font)
        Me.btnTargetBrowse.Image = CType(resources.GetObject("btnTargetBrowse.Image"), System.Drawing.Image)
        Me.btnTargetBrowse.ImageAlign = CType(resources.GetObject("btnTargetBrowse.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnTargetBrowse.ImageIndex = CType(resources.GetObject("btnTargetBrowse.ImageIndex"), Integer)
        Me.btnTargetBrowse.ImeMode = CType(resources.GetObject("btnTargetBrowse.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnTargetBrowse.Location = CType(resources.GetObject("btnTargetBrowse.Location"), System.Drawing.Point)
        Me.btnTargetBrowse.Name = "btnTargetBrowse"
        Me.btnTargetBrowse.RightToLeft = CType(resources.GetObject("btnTargetBrowse.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnTargetBrowse.Size = CType(resources.GetObject("btnTargetBrowse.Size"), System.Drawing.Size)
        Me.btnTargetBrowse.TabIndex = CType(resources.GetObject("btnTargetBrowse.TabIndex"), Integer)
        Me.btnTargetBrowse.Text = resources.GetString("btnTargetBrowse.Text")
        Me.btnTargetBrowse.TextAlign = CType(resources.GetObject("btnTargetBrowse.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnTargetBrowse.Visible = CType(resources.GetObject("btnTargetBrowse.Visible"), Boolean)
        '
        'btnRun
        '
        Me.btnRun.AccessibleDescription = resources.GetString("btnRun.AccessibleDescription")
        Me.btnRun.AccessibleName = resources.GetString("btnRun.AccessibleName")
        Me.btnRun.Anchor = CType(resources.GetObject("btnRun.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnRun.BackgroundImage = CType(resources.GetObject("btnRun.BackgroundImage"), System.Drawing.Image)
        Me.btnRun.Dock = CType(resources.GetObject("btnRun.Dock"), System.Windows.Forms.DockStyle)
        Me.btnRun.Enabled = CType(resources.GetObject("btnRun.Enabled"), Boolean)
        Me.btnRun.FlatStyle = CType(resources.GetObject("btnRun.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnRun.Font = CType(resources.GetObject("btnRun.Font"), System.Drawing.Font)
        Me.btnRun.Image = CType(resources.GetObject("btnRun.Image"), System.Drawing.Image)
        Me.btnRun.ImageAlign = CType(resources.GetObject("btnRun.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnRun.ImageIndex = CType(resources.GetObject("btnRun.ImageIndex"), Integer)
        Me.btnRun.ImeMode = CType(resources.GetObject("btnRun.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnRun.Location = CType(resources.GetObject("btnRun.Location"), System.Drawing.Point)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.RightToLeft = CType(resources.GetObject("btnRun.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnRun.Size = CType(resources.GetObject("btnRun.Size"), System.Drawing.Size)
        Me.btnRun.TabIndex = CType(resources.GetObject("btnRun.TabIndex"), Integer)
        Me.btnRun.Text = resources.GetString("btnRun.Text")
        Me.btnRun.TextAlign = CType(resources.GetObject("btnRun.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnRun.Visible = CType(resources.GetObject("btnRun.Visible"), Boolean)
        '
        'btnExit
        '
        Me.btnExit.AccessibleDescription = resources.GetString("btnExit.AccessibleDescription")
        Me.btnExit.AccessibleName = resources.GetString("btnExit.AccessibleName")
        Me.btnExit.Anchor = CType(resources.GetObject("btnExit.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnExit.BackgroundImage = CType(resources.GetObject("btnExit.BackgroundImage"), System.Drawing.Image)
        Me.btnExit.Dock = CType(resources.GetObject("btnExit.Dock"), System.Windows.Forms.DockStyle)
        Me.btnExit.Enabled = CType(resources.GetObject("btnExit.Enabled"), Boolean)
        Me.btnExit.FlatStyle = CType(resources.GetObject("btnExit.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnExit.Font = CType(resources.GetObject("btnExit.Font"), System.Drawing.Font)
        Me.btnExit.Image = CType(resources.GetObject("btnExit.Image"), System.Drawing.Image)
        Me.btnExit.ImageAlign = CType(resources.GetObject("btnExit.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnExit.ImageIndex = CType(resources.GetObject("btnExit.ImageIndex"), Integer)
        Me.btnExit.ImeMode = CType(resources.GetObject("btnExit.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnExit.Location = CType(resources.GetObject("btnExit.Location"), System.Drawing.Point)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.RightToLeft = CType(resources.GetObject("btnExit.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnExit.Size = CType(resources.GetObject("btnExit.Size"), System.Drawing.Size)
        Me.btnExit.TabIndex = CType(resources.GetObject("btnExit.TabIndex"), Integer)
        Me.btnExit.Text = resources.GetString("btnExit.Text")
        Me.btnExit.TextAlign = CType(resources.GetObject("btnExit.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnExit.Visible = CType(resources.GetObject("btnExit.Visible"), Boolean)
        '
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = resources.GetString("GroupBox1.AccessibleDescription")
        Me.GroupBox1.AccessibleName = resources.GetString("GroupBox1.AccessibleName")
        Me.GroupBox1.Anchor = CType(resources.GetObject("GroupBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox1.Controls.Add(Me.lblDbPath)
        Me.GroupBox1.Controls.Add(Me.btnDbBrowse)
        Me.GroupBox1.Dock = CType(resources.GetObject("GroupBox1.Dock"), System.Windows.Forms.DockStyle)
        Me.GroupBox1.Enabled = CType(resources.GetObject("GroupBox1.Enabled"), Boolean)
        Me.GroupBox1.Font = CType(resources.GetObject("GroupBox1.Font"), System.Drawing.Font)
        Me.GroupBox1.ImeMode = CType(resources.GetObject("GroupBox1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.GroupBox1.Location = CType(resources.GetObject("GroupBox1.Location"), System.Drawing.Point)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = CType(resources.GetObject("GroupBox1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.GroupBox1.Size = CType(resources.GetObject("GroupBox1.Size"), System.Drawing.Size)
        Me.GroupBox1.TabIndex = CType(resources.GetObject("GroupBox1.TabIndex"), Integer)
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = resources.GetString("GroupBox1.Text")
        Me.GroupBox1.Visible = CType(resources.GetObject("GroupBox1.Visible"), Boolean)
        '
        'lblDbPath
        '
        Me.lblDbPath.AccessibleDescription = resources.GetString("lblDbPath.AccessibleDescription")
        Me.lblDbPath.AccessibleName = resources.GetString("lblDbPath.AccessibleName")
        Me.lblDbPath.Anchor = CType(resources.GetObject("lblDbPath.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblDbPath.AutoSize = CType(resources.GetObject("lblDbPath.AutoSize"), Boolean)
        Me.lblDbPath.Dock = CType(resources.GetObject("lblDbPath.Dock"), System.Windows.Forms.DockStyle)
        Me.lblDbPath.Enabled = CType(resources.GetObject("lblDbPath.Enabled"), Boolean)
        Me.lblDbPath.Font = CType(resources.GetObject("lblDbPath.Font"), System.Drawing.Font)
        Me.lblDbPath.ForeColor = System.Drawing.Color.Blue
        Me.lblDbPath.Image = CType(resources.GetObject("lblDbPath.Image"), System.Drawing.Image)
        Me.lblDbPath.ImageAlign = CType(resources.GetObject("lblDbPath.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblDbPath.ImageIndex = CType(resources.GetObject("lblDbPath.ImageIndex"), Integer)
        Me.lblDbPath.ImeMode = CType(resources.GetObject("lblDbPath.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblDbPath.Location = CType(resources.GetObject("lblDbPath.Location"), System.Drawing.Point)
        Me.lblDbPath.Name = "lblDbPath"
        Me.lblDbPath.RightToLeft = CType(resources.GetObject("lblDbPath.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblDbPath.Size = CType(resources.GetObject("lblDbPath.Size"), System.Drawing.Size)
        Me.lblDbPath.TabIndex = CType(resources.GetObject("lblDbPath.TabIndex"), Integer)
        Me.lblDbPath.Text = resources.GetString("lblDbPath.Text")
        Me.lblDbPath.TextAlign = CType(resources.GetObject("lblDbPath.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblDbPath.Visible = CType(resources.GetObject("lblDbPath.Visible"), Boolean)
        '
        'GroupBox2
        '
        Me.GroupBox2.AccessibleDescription = resources.GetString("GroupBox2.AccessibleDescription")
        Me.GroupBox2.AccessibleName = resources.GetString("GroupBox2.AccessibleName")
        Me.GroupBox2.Anchor = CType(resources.GetObject("GroupBox2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackgroundImage = CType(resources.GetObject("GroupBox2.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox2.Controls.Add(Me.lblTargetFolder)
        Me.GroupBox2.Controls.Add(Me.btnTargetBrowse)
        Me.GroupBox2.Dock = CType(resources.GetObject("GroupBox2.Dock"), System.Windows.Forms.DockStyle)
        Me.GroupBox2.Enabled = CType(resources.GetObject("GroupBox2.Enabled"), Boolean)
        Me.GroupBox2.Font = CType(resources.GetObject("GroupBox2.Font"), System.Drawing.Font)
        Me.GroupBox2.ImeMode = CType(resources.GetObject("GroupBox2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.GroupBox2.Location = CType(resources.GetObject("GroupBox2.Location"), System.Drawing.Point)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.RightToLeft = CType(resources.GetObject("GroupBox2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.GroupBox2.Size = CType(resources.GetObject("GroupBox2.Size"), System.Drawing.Size)
        Me.GroupBox2.TabIndex = CType(resources.GetObject("GroupBox2.TabIndex"), Integer)
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = resources.GetString("GroupBox2.Text")
        Me.GroupBox2.Visible = CType(resources.GetObject("GroupBox2.Visible"), Boolean)
        '
        'GroupBox3
        '
        Me.GroupBox3.AccessibleDescription = resources.GetString("GroupBox3.AccessibleDescription")
        Me.GroupBox3.AccessibleName = resources.GetString("GroupBox3.AccessibleName")
        Me.GroupBox3.Anchor = CType(resources.GetObject("GroupBox3.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.BackgroundImage = CType(resources.GetObject("GroupBox3.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox3.Controls.Add(Me.lstStatus)
        Me.GroupBox3.Dock = CType(resources.GetObject("GroupBox3.Dock"), System.Windows.Forms.DockStyle)
        Me.GroupBox3.Enabled = CType(resources.GetObject("GroupBox3.Enabled"), Boolean)
        Me.GroupBox3.Font = CType(resources.GetObject("GroupBox3.Font"), System.Drawing.Font)
        Me.GroupBox3.ImeMode = CType(resources.GetObject("GroupBox3.ImeMode"), System.Windows.Forms.ImeMode)
        Me.GroupBox3.Location = CType(resources.GetObject("GroupBox3.Location"), System.Drawing.Point)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.RightToLeft = CType(resources.GetObject("GroupBox3.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.GroupBox3.Size = CType(resources.GetObject("GroupBox3.Size"), System.Drawing.Size)
        Me.GroupBox3.TabIndex = CType(resources.GetObject("GroupBox3.TabIndex"), Integer)
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = resources.GetString("GroupBox3.Text")
        Me.GroupBox3.Visible = CType(resources.GetObject("GroupBox3.Visible"), Boolean)
        '
        'lstStatus
        '
        Me.lstStatus.AccessibleDescription = resources.GetString("lstStatus.AccessibleDescription")
        Me.lstStatus.AccessibleName = resources.GetString("lstStatus.AccessibleName")
        Me.lstStatus.Anchor = CType(resources.GetObject("lstStatus.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lstStatus.BackgroundImage = CType(resources.GetObject("lstStatus.BackgroundImage"), System.Drawing.Image)
        Me.lstStatus.ColumnWidth = CType(resources.GetObject("lstStatus.ColumnWidth"), Integer)
        Me.lstStatus.Dock = CType(resources.GetObject("lstStatus.Dock"), System.Windows.Forms.DockStyle)
        Me.lstStatus.Enabled = CType(resources.GetObject("lstStatus.Enabled"), Boolean)
        Me.lstStatus.Font = CType(resources.GetObject("lstStatus.Font"), System.Drawing.Font)
        Me.lstStatus.HorizontalExtent = CType(resources.GetObject("lstStatus.HorizontalExtent"), Integer)
        Me.lstStatus.HorizontalScrollbar = CType(resources.GetObject("lstStatus.HorizontalScrollbar"), Boolean)
        Me.lstStatus.ImeMode = CType(resources.GetObject("lstStatus.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lstStatus.IntegralHeight = CType(resources.GetObject("lstStatus.IntegralHeight"), Boolean)
        Me.lstStatus.ItemHeight = CType(resources.GetObject("lstStatus.ItemHeight"), Integer)
        Me.lstStatus.Location = CType(resources.GetObject("lstStatus.Location"), System.Drawing.Point)
        Me.lstStatus.Name = "lstStatus"
        Me.lstStatus.RightToLeft = CType(resources.GetObject("lstStatus.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lstStatus.ScrollAlwaysVisible = CType(resources.GetObject("lstStatus.ScrollAlwaysVisible"), Boolean)
        Me.lstStatus.Size = CType(resources.GetObject("lstStatus.Size"), System.Drawing.Size)
        Me.lstStatus.TabIndex = CType(resources.GetObject("lstStatus.TabIndex"), Integer)
        Me.lstStatus.Visible = CType(resources.GetObject("lstStatus.Visible"), Boolean)
        '
        'grpProjects
        '
        Me.grpProjects.AccessibleDescription = resources.GetString("grpProjects.AccessibleDescription")
        Me.grpProjects.AccessibleName = resources.GetString("grpProjects.AccessibleName")
        Me.grpProjects.Anchor = CType(resources.GetObject("grpProjects.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.grpProjects.BackgroundImage = CType(resources.GetObject("grpProjects.BackgroundImage"), System.Drawing.Image)
        Me.grpProjects.Controls.Add(Me.CheckedListBox1)
        Me.grpProjects.Dock = CType(resources.GetObject("grpProjects.Dock"), System.Windows.Forms.DockStyle)
        Me.grpProjects.Enabled = CType(resources.GetObject("grpProjects.Enabled"), Boolean)
        Me.grpProjects.Font = CType(resources.GetObject("grpProjects.Font"), System.Drawing.Font)
        Me.grpProjects.ImeMode = CType(resources.GetObject("grpProjects.ImeMode"), System.Windows.Forms.ImeMode)
        Me.grpProjects.Location = CType(resources.GetObject("grpProjects.Location"), System.Drawing.Point)
        Me.grpProjects.Name = "grpProjects"
        Me.grpProjects.RightToLeft = CType(resources.GetObject("grpProjects.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.grpProjects.Size = CType(resources.GetObject("grpProjects.Size"), System.Drawing.Size)
        Me.grpProjects.TabIndex = CType(resources.GetObject("grpProjects.TabIndex"), Integer)
        Me.grpProjects.TabStop = False
        Me.grpProjects.Text = resources.GetString("grpProjects.Text")
        Me.grpProjects.Visible = CType(resources.GetObject("grpProjects.Visible"), Boolean)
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
        'lblMsg
        '
        Me.lblMsg.AccessibleDescription = resources.GetString("lblMsg.AccessibleDescription")
        Me.lblMsg.AccessibleName = resources.GetString("lblMsg.AccessibleName")
        Me.lblMsg.Anchor = CType(resources.GetObject("lblMsg.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblMsg.AutoSize = CType(resources.GetObject("lblMsg.AutoSize"), Boolean)
        Me.lblMsg.Dock = CType(resources.GetObject("lblMsg.Dock"), System.Windows.Forms.DockStyle)
        Me.lblMsg.Enabled = CType(resources.GetObject("lblMsg.Enabled"), Boolean)
        Me.lblMsg.Font = CType(resources.GetObject("lblMsg.Font"), System.Drawing.Font)
        Me.lblMsg.Image = CType(resources.GetObject("lblMsg.Image"), System.Drawing.Image)
        Me.lblMsg.ImageAlign = CType(resources.GetObject("lblMsg.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblMsg.ImageIndex = CType(resources.GetObject("lblMsg.ImageIndex"), Integer)
        Me.lblMsg.ImeMode = CType(resources.GetObject("lblMsg.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblMsg.Location = CType(resources.GetObject("lblMsg.Location"), System.Drawing.Point)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.RightToLeft = CType(resources.GetObject("lblMsg.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblMsg.Size = CType(resources.GetObject("lblMsg.Size"), System.Drawing.Size)
        Me.lblMsg.TabIndex = CType(resources.GetObject("lblMsg.TabIndex"), Integer)
        Me.lblMsg.Text = resources.GetString("lblMsg.Text")
        Me.lblMsg.TextAlign = CType(resources.GetObject("lblMsg.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblMsg.Visible = CType(resources.GetObject("lblMsg.Visible"), Boolean)
        '
        'frmConvUtil
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.grpProjects)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnRun)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximizeBox = False
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "frmConvUtil"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.grpProjects.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lstStatus As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents btnDbBrowse As System.Windows.Forms.Button
    Friend WithEvents lblDbPath As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnTargetBrowse As System.Windows.Forms.Button
    Friend WithEvents lblTargetFolder As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents grpProjects As System.Windows.Forms.GroupBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnRun As System.Windows.Forms.Button

End Class
