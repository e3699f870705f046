Partial Public Class frmFolders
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDefaultFolder As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents chkOpenInput As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveInput As System.Windows.Forms.CheckBox
    Friend WithEvents grpOutput As System.Windows.Forms.GroupBox
    Friend WithEvents rbOutputDefault As System.Windows.Forms.RadioButton
    Friend WithEvents rbOutputSame As System.Windows.Forms.RadioButton
    Friend WithEvents lblTargetFolder As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDefaultFolder = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.chkOpenInput = New System.Windows.Forms.CheckBox()
        Me.chkSaveInput = New System.Windows.Forms.CheckBox()
        Me.grpOutput = New System.Windows.Forms.GroupBox()
        Me.rbOutputDefault = New System.Windows.Forms.RadioButton()
        Me.rbOutputSame = New System.Windows.Forms.RadioButton()
        Me.lblTargetFolder = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grpOutput.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 20)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Default folder:"
        '
        'txtDefaultFolder
        '
        Me.txtDefaultFolder.Location = New System.Drawing.Point(104, 14)
        Me.txtDefaultFolder.Name = "txtDefaultFolder"
        Me.txtDefaultFolder.ReadOnly = True
        Me.txtDefaultFolder.Size = New System.Drawing.Size(272, 20)
        Me.txtDefaultFolder.TabIndex = 0
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(384, 12)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(72, 23)
        Me.btnBrowse.TabIndex = 1
        Me.btnBrowse.Text = "Browse..."
        '
        'chkOpenInput
        '
        Me.chkOpenInput.Location = New System.Drawing.Point(16, 48)
        Me.chkOpenInput.Name = "chkOpenInput"
        Me.chkOpenInput.Size = New System.Drawing.Size(440, 24)
        Me.chkOpenInput.TabIndex = 2
        Me.chkOpenInput.Text = "Start the Open dialog in the default folder"
        '
        'chkSaveInput
        '
        Me.chkSaveInput.Location = New System.Drawing.Point(16, 72)
        Me.chkSaveInput.Name = "chkSaveInput"
        Me.chkSaveInput.Size = New System.Drawing.Size(440, 24)
        Me.chkSaveInput.TabIndex = 3
        Me.chkSaveInput.Text = "Start the Save As dialog in the default folder"
        '
        'grpOutput
        '
        Me.grpOutput.Controls.Add(Me.rbOutputDefault)
        Me.grpOutput.Controls.Add(Me.rbOutputSame)
        Me.grpOutput.Controls.Add(Me.lblTargetFolder)
        Me.grpOutput.Location = New System.Drawing.Point(16, 104)
        Me.grpOutput.Name = "grpOutput"
        Me.grpOutput.Size = New System.Drawing.Size(440, 96)
        Me.grpOutput.TabIndex = 4
        Me.grpOutput.TabStop = False
        Me.grpOutput.Text = "Write reports to"
        '
        'rbOutputDefault
        '
        Me.rbOutputDefault.Location = New System.Drawing.Point(16, 20)
        Me.rbOutputDefault.Name = "rbOutputDefault"
        Me.rbOutputDefault.Size = New System.Drawing.Size(400, 20)
        Me.rbOutputDefault.TabIndex = 0
        Me.rbOutputDefault.Text = "the default folder"
        '
        'rbOutputSame
        '
        Me.rbOutputSame.Location = New System.Drawing.Point(16, 44)
        Me.rbOutputSame.Name = "rbOutputSame"
        Me.rbOutputSame.Size = New System.Drawing.Size(400, 20)
        Me.rbOutputSame.TabIndex = 1
        Me.rbOutputSame.Text = "the folder of the project last opened or saved:"
        '
        'lblTargetFolder
        '
        Me.lblTargetFolder.Location = New System.Drawing.Point(34, 68)
        Me.lblTargetFolder.Name = "lblTargetFolder"
        Me.lblTargetFolder.Size = New System.Drawing.Size(396, 20)
        Me.lblTargetFolder.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(288, 212)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(376, 212)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        '
        'frmFolders
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(472, 248)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpOutput)
        Me.Controls.Add(Me.chkSaveInput)
        Me.Controls.Add(Me.chkOpenInput)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.txtDefaultFolder)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFolders"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Files and Folders"
        Me.grpOutput.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
