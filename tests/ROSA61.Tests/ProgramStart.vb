Imports System.IO
Imports System.Reflection
Imports Xunit

' The program's state lives in shared modules, so its tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program in the test host through its own Main, on a thread of its own, and waits for
''' the main window. The program reads and writes its files beside the running executable
''' (Application.StartupPath), here the test host's folder, so the data files the build puts beside
''' the tests are copied there first and what the program adds is removed at the end. Main's thread
''' stays in the main window's dialog loop; the tests run the program's code on it through Run.
''' </summary>
Public Class ProgramStart
    Implements IDisposable

    Private ReadOnly colAdded As New List(Of String)
    Public ReadOnly Form As frmMain

    Public Sub New()
        Dim sFrom As String = Path.GetDirectoryName(New Uri(GetType(ProgramStart).Assembly.CodeBase).LocalPath)
        For Each sName As String In {"ROSACFG.ROSADB", "ROSAProjectv2.xdr", "ROSACFGv2.xdr", "Rosa.bin", "logo.html", "EVATemplate.xls",
                                     "ROSADetailedEN.xslt", "ROSAOverviewEN.xslt", "ROSADetailedZH.xslt", "ROSAOverviewZH.xslt", "ROSADetailedES.xslt", "ROSAOverviewES.xslt",
                                     "temp", "MyProjects", "WaterLibrary", "Rosa61.log", "CalcEngine.Log", "ROSAResults.xml", "img.gif"}
            Dim sTo As String = Path.Combine(Application.StartupPath, sName)
            If Not File.Exists(sTo) AndAlso Not Directory.Exists(sTo) Then colAdded.Add(sTo)
            If File.Exists(Path.Combine(sFrom, sName)) Then File.Copy(Path.Combine(sFrom, sName), sTo, True)
        Next

        Dim oMain As New Threading.Thread(AddressOf RosaMain.Main)
        oMain.IsBackground = True
        oMain.SetApartmentState(Threading.ApartmentState.STA)
        oMain.Start()
        Dim dtEnd As Date = Now.AddSeconds(60)
        Do While Form Is Nothing AndAlso Now < dtEnd
            Threading.Thread.Sleep(200)
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                If TypeOf f Is frmWelcome Then f.Invoke(Sub() f.Close())
                ' The main window sets bFormLoaded at the end of its Load.
                If TypeOf f Is frmMain AndAlso CBool(GetType(frmMain).GetField("bFormLoaded", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f)) Then Form = f
            Next
        Loop
        Assert.NotNull(Form)
        Run(Sub() Application.DoEvents())
    End Sub

    ''' <summary>
    ''' Runs work on the program's thread, where its windows live.
    ''' </summary>
    Public Sub Run(ByVal oWork As Action)
        Dim oError As Exception = Nothing
        Form.Invoke(Sub()
                        Try
                            oWork()
                        Catch ex As Exception
                            oError = ex
                        End Try
                    End Sub)
        If oError IsNot Nothing Then Throw New TargetInvocationException(oError)
    End Sub

    ''' <summary>
    ''' The main window's project.
    ''' </summary>
    Public Function Project() As cROSAProject
        Return CType(GetType(frmMain).GetField("oProject", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Form), cROSAProject)
    End Function

    ''' <summary>
    ''' Calls one of the main window's own procedures, e.g. a menu's Click handler, on its thread.
    ''' </summary>
    Public Function [Call](ByVal sName As String, ParamArray aArgs() As Object) As Object
        Dim oResult As Object = Nothing
        Run(Sub() oResult = GetType(frmMain).GetMethod(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(Form, aArgs))
        Return oResult
    End Function

    ''' <summary>
    ''' Calls a procedure of the main window that shows message boxes, answers each with the given
    ''' answers in turn (then with the last one) and returns their texts.
    ''' </summary>
    Public Function CallAnswering(ByVal aAnswers() As DialogResult, ByVal sName As String, ParamArray aArgs() As Object) As List(Of String)
        Return Answering(aAnswers, Sub() GetType(frmMain).GetMethod(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(Form, aArgs))
    End Function

    ''' <summary>
    ''' Runs work on the program's thread as CallAnswering does; every modal window other than a
    ''' message box is handed to oOther on its own thread.
    ''' </summary>
    Public Function Answering(ByVal aAnswers() As DialogResult, ByVal oWork As Action, Optional ByVal oOther As Action(Of Form) = Nothing) As List(Of String)
        Dim colTexts As New List(Of String)
        Dim colSeen As New List(Of Form)
        Dim bDone As Boolean
        Dim oError As Exception = Nothing
        Form.BeginInvoke(Sub()
                             Try
                                 oWork()
                             Catch ex As Exception
                                 oError = ex
                             End Try
                             bDone = True
                         End Sub)
        Dim oText As FieldInfo = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic).GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim dtEnd As Date = Now.AddSeconds(60)
        Do Until bDone OrElse Now > dtEnd
            Threading.Thread.Sleep(100)
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                If f.Visible AndAlso f.Modal AndAlso f IsNot Form AndAlso Not colSeen.Contains(f) Then
                    colSeen.Add(f)
                    If f.GetType() Is oText.DeclaringType Then
                        colTexts.Add(CStr(oText.GetValue(f)))
                        Dim nAnswer As DialogResult = aAnswers(Math.Min(colTexts.Count, aAnswers.Length) - 1)
                        f.BeginInvoke(Sub() f.DialogResult = nAnswer)
                    ElseIf oOther IsNot Nothing Then
                        f.BeginInvoke(Sub()
                                          Try
                                              oOther(f)
                                          Catch ex As Exception
                                              oError = ex
                                          End Try
                                      End Sub)
                    End If
                End If
            Next
        Loop
        If oError IsNot Nothing Then Throw oError
        Assert.True(bDone, "still running after the message boxes: " & String.Join(" | ", colTexts))
        Return colTexts
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each sPath As String In colAdded
            If Directory.Exists(sPath) Then Directory.Delete(sPath, True) Else File.Delete(sPath)
        Next
    End Sub

End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramStart)
End Class

<Collection("Program")>
Public Class StartTests

    Private ReadOnly oStart As ProgramStart

    Public Sub New(ByVal oFixture As ProgramStart)
        oStart = oFixture
    End Sub

    <Fact>
    Public Sub StartLoadsTheCataloguesWithNoError()
        Assert.Equal(0, EH.colMsg.Count)
        Assert.Equal(goConfigDB.SelectNodes("/dataroot/qry_Product_Desc_Export").Count, goElementProd.Count)
        Assert.Equal(goConfigDB.SelectNodes("/dataroot/XREF_WATER_TYPE").Count, goWaterType.Count)
        Assert.Equal(goConfigDB.SelectNodes("/dataroot/XREF_SPARE_SALTS").Count, goSpareSalts.Count)
        Assert.Equal(goConfigDB.SelectNodes("/dataroot/qry_Unit_Set").Count, goUnitSets.Count)
        Assert.True(goFlowUnit.Count > 0 AndAlso goPUnit.Count > 0)
        Assert.True(oStart.Form.cboElements.Items.Count > 0)
        Assert.Contains("frmMain_Load completed.", File.ReadAllText(Path.Combine(Application.StartupPath, "Rosa61.log")))
    End Sub

End Class
