Partial Public Class frmFolders

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Reports go to the default folder or else to cState.sCurrentTargetFolder, which opening or
    ''' saving a project sets to that project's folder; so the form offers just these two.
    ''' </summary>
    Private Sub frmFolders_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtDefaultFolder.Text = cState.sDefaultFolder
        chkOpenInput.Checked = cState.bOpenInputFilesInDefaultFolder
        chkSaveInput.Checked = cState.bSaveInputFilesInDefaultFolder
        rbOutputDefault.Checked = cState.bSaveOutputFilesInDefaultFolder
        rbOutputSame.Checked = Not cState.bSaveOutputFilesInDefaultFolder
        lblTargetFolder.Text = cState.sCurrentTargetFolder
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim dlg As New FolderBrowserDialog

        dlg.SelectedPath = txtDefaultFolder.Text
        If dlg.ShowDialog = DialogResult.OK Then txtDefaultFolder.Text = dlg.SelectedPath
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Written in the section clsAppRegistry.GetUserValues reads; the flags as "True"/"False".
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        cState.sDefaultFolder = txtDefaultFolder.Text
        cState.bOpenInputFilesInDefaultFolder = chkOpenInput.Checked
        cState.bSaveInputFilesInDefaultFolder = chkSaveInput.Checked
        cState.bSaveOutputFilesInDefaultFolder = rbOutputDefault.Checked
        cState.bSaveOutputFilesInSameAsInputFileFolder = rbOutputSame.Checked
        cState.bSaveOutputFilesInSpecifiedFolder = False
        ' Until a project is opened or saved there is no project folder; reports then go to the
        ' default folder.
        If cState.sCurrentTargetFolder = "" Then cState.sCurrentTargetFolder = cState.sDefaultFolder

        SaveSetting("ROSA7", "UserInfo", "DefaultFolder", cState.sDefaultFolder)
        SaveSetting("ROSA7", "UserInfo", "CurrentTargetFolder", cState.sCurrentTargetFolder)
        SaveSetting("ROSA7", "UserInfo", "OpenInputFileSetting", CStr(cState.bOpenInputFilesInDefaultFolder))
        SaveSetting("ROSA7", "UserInfo", "SaveInputFileSetting", CStr(cState.bSaveInputFilesInDefaultFolder))
        SaveSetting("ROSA7", "UserInfo", "SaveOutputDefaultFileSetting", CStr(cState.bSaveOutputFilesInDefaultFolder))
        SaveSetting("ROSA7", "UserInfo", "SaveOutputSameFileSetting", CStr(cState.bSaveOutputFilesInSameAsInputFileFolder))
        SaveSetting("ROSA7", "UserInfo", "SaveOutputSpecFileSetting", CStr(cState.bSaveOutputFilesInSpecifiedFolder))
        Me.Close()
    End Sub
End Class
