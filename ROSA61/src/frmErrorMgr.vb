' Uploads Rosa61.log from the startup folder to a web address, letting the user first append an
' email and comments to it. Both send paths call SendFile; on success they set bOn and start
' Timer1, whose first tick shows a thank-you and whose next tick closes the form.
Option Strict On
Option Explicit On 

Imports System.IO

Partial Public Class frmErrorMgr

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Set after a successful upload and cleared on the first tick, so the second tick closes the
    ''' form.
    ''' </summary>
    Private bOn As Boolean
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        lblMsg.Text = "Connecting..."
        If SendFile() Then
            bOn = True
            Timer1.Enabled = True
        End If
    End Sub

    Private Function SendFile() As Boolean

        Dim WClient As New Net.WebClient
        Dim bResult() As Byte
        Dim strDestination As String
        Dim strFile As String = Application.StartupPath & "\Rosa61.log"

        strDestination = "http://upload.example/RosaUpload/frmMain.aspx"


        ' Any upload error jumps to errLoc, which shows the error text and returns False, so the
        ' timer never starts.
        On Error GoTo errLoc

        Cursor.Current = Cursors.WaitCursor

        bResult = WClient.UploadFile(strDestination, strFile)

        Cursor.Current = Cursors.Default


        Return True

errLoc:

        lblMsg.Text = Err.Description
        Return False

    End Function

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If bOn Then
            lblMsg.Text = "Diagnostic file sent. Thank you."
            bOn = False
        Else
            Timer1.Enabled = False
            Me.Close()
        End If
    End Sub

    Private Sub btnSendComments_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendComments.Click
        AppendLogFile()
    End Sub

    Private Sub AppendLogFile()

        Dim strLogFile As String

        strLogFile = Application.StartupPath & "\Rosa61.log"

        LogFile = FreeFile()
        ' Append keeps earlier log lines, and the file is closed before SendFile uploads it.
        FileOpen(LogFile, strLogFile, OpenMode.Append)
        PrintLine(LogFile, "")
        PrintLine(LogFile, "User comments from: " & txtEmail.Text)
        PrintLine(LogFile, txtComments.Text)
        PrintLine(LogFile, "Closing logfile.")
        FileClose(LogFile)

        lblMsg.Text = "Connecting..."
        If SendFile() Then
            bOn = True
            Timer1.Enabled = True
        End If

    End Sub
End Class
