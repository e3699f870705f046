Public Class frmReport2

    ''' <summary>
    ''' Path handed to the browser on Load. It is set only by the constructor.
    ''' </summary>
    Private m_sFile As String

    Public Sub New(ByVal sFile As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        m_sFile = sFile

    End Sub

    Private Sub frmReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.AxWebBrowser1.Navigate(m_sFile)
    End Sub

    Private Sub frmReport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Fractions of the outer form size, borders and title bar included. For example, an 800 x
        ' 600 form gives a 774 x 528 browser.
        Me.AxWebBrowser1.Width = CInt(Me.Width * 0.968)
        Me.AxWebBrowser1.Height = CInt(Me.Height * 0.88)
    End Sub

    Private Sub lnkClose_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkClose.LinkClicked
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lets the user pick a printer in the standard print dialog before printing.
    ''' </summary>
    Private Sub lnkPrint_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkPrint.LinkClicked
        ' SHDocVw.OLECMDID is an enumeration. Here is a list of all of them
        'OLECMDID_OPEN = 1
        'OLECMDID_NEW = 2
        'OLECMDID_SAVE = 3
        'OLECMDID_SAVEAS = 4
        'OLECMDID_SAVECOPYAS = 5
        'OLECMDID_PRINT = 6
        'OLECMDID_PRINTPREVIEW = 7
        'OLECMDID_PAGESETUP = 8
        'OLECMDID_SPELL = 9
        'OLECMDID_PROPERTIES = 10
        'OLECMDID_CUT = 11
        'OLECMDID_COPY = 12
        'OLECMDID_PASTE = 13
        'OLECMDID_PASTESPECIAL = 14
        'OLECMDID_UNDO = 15
        'OLECMDID_REDO = 16
        'OLECMDID_SELECTALL = 17
        'OLECMDID_CLEARSELECTION = 18
        'OLECMDID_ZOOM = 19
        'OLECMDID_GETZOOMRANGE = 20
        'OLECMDID_UPDATECOMMANDS = 21
        'OLECMDID_REFRESH = 22
        'OLECMDID_STOP = 23
        'OLECMDID_HIDETOOLBARS = 24
        'OLECMDID_SETPROGRESSMAX = 25
        'OLECMDID_SETPROGRESSPOS = 26
        'OLECMDID_SETPROGRESSTEXT = 27
        'OLECMDID_SETTITLE = 28
        'OLECMDID_SETDOWNLOADSTATE = 29
        'OLECMDID_STOPDOWNLOAD = 30
        Me.AxWebBrowser1.ExecWB(SHDocVw.OLECMDID.OLECMDID_PRINT, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_PROMPTUSER)
    End Sub

    Private Sub lnkPrintSetup_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkPrintSetup.LinkClicked
        ' Page setup must run first, or the print below would use the previous settings.
        Me.AxWebBrowser1.ExecWB(SHDocVw.OLECMDID.OLECMDID_PAGESETUP, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_PROMPTUSER)
        ' The print dialog lets the user confirm or cancel the job, using the page setup the user
        ' just chose.
        Me.AxWebBrowser1.ExecWB(SHDocVw.OLECMDID.OLECMDID_PRINT, SHDocVw.OLECMDEXECOPT.OLECMDEXECOPT_PROMPTUSER)
    End Sub

End Class
