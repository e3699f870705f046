Option Strict On

Option Explicit On 

Public Class frmAbout
    Inherits System.Windows.Forms.Form

    Private Sub lnkClose_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkClose.LinkClicked
        Close()
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblVersion.Text = "Version " & cState.sVersion
        lblRelDate.Text = cState.sReleaseDate
        lblDB.Text = "ConfigDB: " & cState.sConfigDB
        lblUserName.Text = "User: " & Environment.UserName()
        ' Only Windows 9x/ME (the Win32Windows platform) lacks these; there the domain, machine
        ' and culture labels keep their designer text.
        If Environment.OSVersion.Platform <> PlatformID.Win32Windows Then
            ' Domain is not available on 9X/ME
            lblDomain.Text = "Domain: " & Environment.UserDomainName
            lblMachineName.Text = "Machine: " & Environment.MachineName
            lblLanguageCode.Text = "Culture: " & System.Globalization.CultureInfo.CurrentCulture.Name
        End If
    End Sub

End Class
