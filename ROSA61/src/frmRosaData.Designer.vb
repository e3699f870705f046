Partial Public Class frmRosaData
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
    Friend WithEvents chkSpecialElements As System.Windows.Forms.CheckBox
    Friend WithEvents chkHysteresis As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nudMaxTemp As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkNewValues As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.chkSpecialElements = New System.Windows.Forms.CheckBox()
        Me.chkHysteresis = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.nudMaxTemp = New System.Windows.Forms.NumericUpDown()
        Me.chkNewValues = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.nudMaxTemp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkSpecialElements
        '
        Me.chkSpecialElements.Location = New System.Drawing.Point(16, 16)
        Me.chkSpecialElements.Name = "chkSpecialElements"
        Me.chkSpecialElements.Size = New System.Drawing.Size(296, 24)
        Me.chkSpecialElements.TabIndex = 0
        Me.chkSpecialElements.Text = "Use special elements"
        '
        'chkHysteresis
        '
        Me.chkHysteresis.Location = New System.Drawing.Point(16, 44)
        Me.chkHysteresis.Name = "chkHysteresis"
        Me.chkHysteresis.Size = New System.Drawing.Size(296, 24)
        Me.chkHysteresis.TabIndex = 1
        Me.chkHysteresis.Text = "Hysteresis run"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(34, 74)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(190, 20)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Maximum temperature (°C):"
        '
        'nudMaxTemp
        '
        Me.nudMaxTemp.DecimalPlaces = 1
        Me.nudMaxTemp.Location = New System.Drawing.Point(232, 72)
        Me.nudMaxTemp.Maximum = New Decimal(New Integer() {65, 0, 0, 0})
        Me.nudMaxTemp.Name = "nudMaxTemp"
        Me.nudMaxTemp.Size = New System.Drawing.Size(80, 20)
        Me.nudMaxTemp.TabIndex = 2
        Me.nudMaxTemp.Value = New Decimal(New Integer() {45, 0, 0, 0})
        '
        'chkNewValues
        '
        Me.chkNewValues.Location = New System.Drawing.Point(16, 100)
        Me.chkNewValues.Name = "chkNewValues"
        Me.chkNewValues.Size = New System.Drawing.Size(296, 24)
        Me.chkNewValues.TabIndex = 3
        Me.chkNewValues.Text = "Use new compaction values"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(144, 136)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(232, 136)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'frmRosaData
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(328, 172)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkNewValues)
        Me.Controls.Add(Me.nudMaxTemp)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkHysteresis)
        Me.Controls.Add(Me.chkSpecialElements)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRosaData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Special Elements"
        CType(Me.nudMaxTemp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
