' Stands in for the server that receives the error manager's uploads: frmErrorMgr.SendFile posts
' Rosa61.log with WebClient.UploadFile to http://upload.example/RosaUpload/frmMain.aspx. This
' receiver listens on port 80 under /RosaUpload/ and keeps each file posted there in a folder:
'   UploadReceiver.exe [folder]      (by default the folder "uploads" beside this program)
' For a try, point upload.example at this machine in /etc/hosts (see the README).

Imports System.IO
Imports System.Net
Imports System.Text

Public Module Receiver

    Public Const PREFIX As String = "http://+:80/RosaUpload/"

    Public Sub Main(ByVal args() As String)
        Dim sFolder As String = If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "uploads"))
        Start(sFolder)
        Console.WriteLine("Listening on " & PREFIX & ", storing the uploads in " & sFolder & ". Ctrl+C ends.")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Starts listening; each upload is answered on a thread of its own until the listener stops.
    ''' </summary>
    Public Function Start(ByVal sFolder As String) As HttpListener
        Directory.CreateDirectory(sFolder)
        Dim oListener As New HttpListener
        oListener.Prefixes.Add(PREFIX)
        oListener.Start()
        Dim oThread As New Threading.Thread(Sub()
                                                Do While oListener.IsListening
                                                    Try
                                                        Store(oListener.GetContext(), sFolder)
                                                    Catch ex As Exception
                                                        Console.WriteLine(ex.Message)
                                                    End Try
                                                Loop
                                            End Sub)
        oThread.IsBackground = True
        oThread.Start()
        Return oListener
    End Function

    ''' <summary>
    ''' Keeps the file of a form upload (the one part WebClient.UploadFile sends: headers, a blank
    ''' line, the file, then the closing boundary), or else the whole body, as &lt;time&gt;.log.
    ''' </summary>
    Private Sub Store(ByVal oContext As HttpListenerContext, ByVal sFolder As String)
        Dim oLatin1 As Encoding = Encoding.GetEncoding(28591)
        Dim sBody As String
        Using oBody As New StreamReader(oContext.Request.InputStream, oLatin1)
            sBody = oBody.ReadToEnd()
        End Using
        Dim sType As String = If(oContext.Request.ContentType, "")
        If sType.StartsWith("multipart/form-data") Then
            Dim sBoundary As String = vbCrLf & "--" & sType.Substring(sType.IndexOf("boundary=") + 9).Trim(""""c)
            Dim nStart As Integer = sBody.IndexOf(vbCrLf & vbCrLf) + 4
            sBody = sBody.Substring(nStart, sBody.LastIndexOf(sBoundary) - nStart)
        End If
        Dim sFile As String = Path.Combine(sFolder, DateTime.Now.ToString("yyyyMMdd-HHmmss-fffffff") & ".log")
        File.WriteAllBytes(sFile, oLatin1.GetBytes(sBody))
        Console.WriteLine("Stored " & sFile)
        oContext.Response.Close()
    End Sub

End Module
