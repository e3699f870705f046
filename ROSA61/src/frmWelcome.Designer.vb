Partial Public Class frmWelcome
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents chkShowWelcome As System.Windows.Forms.CheckBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblWelcome = New System.Windows.Forms.Label()
        Me.chkShowWelcome = New System.Windows.Forms.CheckBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblWelcome
        '
        Me.lblWelcome.Location = New System.Drawing.Point(16, 16)
        Me.lblWelcome.Name = "lblWelcome"
        Me.lblWelcome.Size = New System.Drawing.Size(400, 56)
        Me.lblWelcome.TabIndex = 2
        Me.lblWelcome.Text = "Welcome. Start a new project or open a saved one from the File menu. Your name, com" & _
        "pany and units are set under Options, User Data."
        '
        'chkShowWelcome
        '
        Me.chkShowWelcome.Checked = True
        Me.chkShowWelcome.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowWelcome.Location = New System.Drawing.Point(16, 80)
        Me.chkShowWelcome.Name = "chkShowWelcome"
        Me.chkShowWelcome.Size = New System.Drawing.Size(280, 24)
        Me.chkShowWelcome.TabIndex = 1
        Me.chkShowWelcome.Text = "Show this screen at startup"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(336, 80)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 23)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        '
        'frmWelcome
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(432, 120)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.chkShowWelcome)
        Me.Controls.Add(Me.lblWelcome)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWelcome"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Welcome"
        Me.ResumeLayout(False)

    End Sub

End Class
