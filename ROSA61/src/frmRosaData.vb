Partial Public Class frmRosaData

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmRosaData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        chkSpecialElements.Checked = cState.bSpecialElements
        chkHysteresis.Checked = cState.bHysteresisMode
        chkNewValues.Checked = cState.bUseNewValues
        If cState.dHysteresisMaxTemp > 0 Then nudMaxTemp.Value = CDec(cState.dHysteresisMaxTemp)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The callers read these after the dialog closes; Cancel leaves them as they were.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        cState.bSpecialElements = chkSpecialElements.Checked
        cState.bHysteresisMode = chkHysteresis.Checked
        cState.bUseNewValues = chkNewValues.Checked
        cState.dHysteresisMaxTemp = CDbl(nudMaxTemp.Value)
        Me.Close()
    End Sub
End Class
