' Shows a detail page in an embedded web browser, with link labels to print, set up the page and
' print, close, or open the overview page in extra windows. The constructor stores both addresses,
' Load navigates to the detail one, and each overview click adds a frmReport2 window to a list
' that Closing walks to close them all with this form. Resize keeps the browser proportional to
' the form and lines the four links up in a row below it.
Option Strict On
Option Explicit On 
Imports System.ComponentModel
Imports C1.Win.C1TrueDBGrid
Imports System.Threading.Thread
Public Class frmReport
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal sDetail As String, ByVal sOverview As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_sDetail = sDetail
        m_sOverview = sOverview
        'Add any initialization after the InitializeComponent() call
    End Sub

#Region "Global Definitions"
    Private m_sDetail As String

    Private m_sOverview As String

    ''' <summary>
    ''' Holds only the most recently opened overview window; m_OverviewForms keeps every one opened.
    ''' </summary>
    Private Form2 As frmReport2

    Private m_OverviewForms As New System.Collections.Generic.List(Of frmReport2)

    Private bFormLoaded As Boolean
#End Region

#Region "Private Methods"
    Private Sub frmReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bFormLoaded = False
        AxWebBrowser2.Navigate(m_sDetail)
        bFormLoaded = True
    End Sub

    Private Sub frmReport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        With Me
            ' The browser takes 96.8% of the form's width and 88% of its height, so a 1000x600
            ' form gives a 968x528 browser.
            AxWebBrowser2.Width = CInt(.Width * 0.968)
            AxWebBrowser2.Height = CInt(.Height * 0.88)
        End With
        Dim nTop As Integer
        Dim nLeft As Integer
        ' The links sit 10 pixels below the browser's bottom edge.
        nTop = CInt(AxWebBrowser2.Height + 10)
        ' The four widths plus 40 cover three 8-pixel gaps and 16 spare, so the row ends 16 pixels
        ' short of the browser's right edge.
        nLeft = AxWebBrowser2.Width - (lnkPrint.Width + lnkPrintSetup.Width + _
                lnkClose.Width + lnkNewWindow.Width + 40)


        lnkPrint.Top = nTop
        lnkPrintSetup.Top = nTop
        lnkClose.Top = nTop
        lnkNewWindow.Top = nTop

        lnkPrint.Left = nLeft
        lnkPrintSetup.Left = lnkPrint.Left + lnkPrint.Width + 8
        lnkClose.Left = lnkPrintSetup.Left + lnkPrintSetup.Width + 8
        lnkNewWindow.Left = lnkClose.Left + lnkClose.Width + 8

    End Sub


    Private Sub lnkNewWindow_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkNewWindow.LinkClicked
        ' Each click opens another window; earlier ones stay open and stay in the list.
        Form2 = New frmReport2(m_sOverview)
        m_OverviewForms.Add(Form2)
        Form2.Show()
    End Sub

    Private Sub lnkClose_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkClose.LinkClicked
        Me.Close()
    End Sub

    Private Sub lnkPrint_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkPrint.LinkClicked
        ' The user sees the print dialog and can cancel before anything prints.
        AxWebBrowser2.ExecWB(SHDocVw.OLECMDID.OLECMDID_PRINT, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_PROMPTUSER)
    End Sub

    Private Sub frmReport_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The list stays empty until the overview link has been clicked.
        For Each f As frmReport2 In m_OverviewForms
            f.Close()
        Next
    End Sub

    Private Sub lnkPrintSetup_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkPrintSetup.LinkClicked
        ' Page setup asks the user first; the print dialog that follows lets the user confirm or
        ' cancel the job, using the settings just chosen.
        AxWebBrowser2.ExecWB(SHDocVw.OLECMDID.OLECMDID_PAGESETUP, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_PROMPTUSER)
        AxWebBrowser2.ExecWB(SHDocVw.OLECMDID.OLECMDID_PRINT, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_PROMPTUSER)

    End Sub

#End Region

End Class
