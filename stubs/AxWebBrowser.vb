' Stands in for the WebBrowser ActiveX control (AxSHDocVw.AxWebBrowser and the SHDocVw values that
' ExecWB takes). There is no browser engine here: Navigate shows the text of the page in a read-only
' box, and print and page setup are accepted with no printer.

Imports System.Text.RegularExpressions

Namespace Global.SHDocVw

    Public Enum OLECMDID
        OLECMDID_PRINT = 6
        OLECMDID_PAGESETUP = 8
    End Enum

    Public Enum OLECMDEXECOPT
        OLECMDEXECOPT_PROMPTUSER = 1
        OLECMDEXECOPT_DONTPROMPTUSER = 2
    End Enum

End Namespace

Namespace Global.AxSHDocVw

    Public Class AxWebBrowser
        Inherits UserControl
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly mPage As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill}

        Public Property OcxState As AxHost.State
        Public Property ContainingControl As ContainerControl
        Public Shadows Property RightToLeft As Boolean

        Public Sub New()
            Controls.Add(mPage)
        End Sub

        ' Shows the page's text without its markup, a tab between table cells and a line per row or
        ' paragraph; a missing file shows an empty page.
        Public Sub Navigate(ByVal URL As String)
            Dim opt As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
            If System.IO.File.Exists(URL) Then
                Dim sPage As String = Regex.Replace(System.IO.File.ReadAllText(URL), "<head.*?</head>|<style.*?</style>|<script.*?</script>", "", opt)
                sPage = Regex.Replace(Regex.Replace(sPage, "\s+", " "), "</t[dh]>", vbTab, opt)
                sPage = Regex.Replace(sPage, "<br[^>]*>|</tr>|</p>|</h\d>|</div>|</table>|</caption>", vbCrLf, opt)
                mPage.Text = System.Net.WebUtility.HtmlDecode(Regex.Replace(sPage, "<[^>]*>", ""))
            Else
                mPage.Text = ""
            End If
        End Sub

        Public Sub ExecWB(ByVal cmdID As SHDocVw.OLECMDID, ByVal cmdexecopt As SHDocVw.OLECMDEXECOPT)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
