Partial Public Class frmWelcome

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saved on every close, the window's X included. frmMain sets its Welcome Screen menu check
    ''' from bShowWelcome when it loads.
    ''' </summary>
    Private Sub frmWelcome_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        bShowWelcome = chkShowWelcome.Checked
        clsAppRegistry.SetShowWelcome(CStr(bShowWelcome))
    End Sub
End Class
