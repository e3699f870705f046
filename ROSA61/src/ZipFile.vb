' Stores project and configuration XML documents as zip archives and reads them back, using a temp
' subfolder of the application's startup folder for extraction. Loading opens the archive as a
' read stream and checks every entry path against that folder. It then unzips, loads the extracted
' ROSAfile.xml into the caller's XmlDocument and deletes the extracted file. Saving follows the
' same temp-file route in reverse. CreateProject loads a template archive through LoadProject, and
' CreateCFG stamps and increments a version counter kept in CFGversion.xml.
Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.IO
Imports System.Xml.Schema
Imports System.Windows.Forms.Application
Imports Dart.PowerTCP.Zip

Friend Class ZipFile

    Private mvarXMLFile As String = StartupPath & "\ROSAfile.xml"
    Private mvarBaseArray As Object
    ''' <summary>
    ''' XDR schema collections for project and configuration files, each filled from the startup
    ''' folder by the constructor.
    ''' </summary>
    Private mvarProjectSchema As XmlSchemaCollection
    Private mvarCFGSchema As XmlSchemaCollection

    Public Sub New()
        MyBase.New()
        mvarBaseArray = New Object() {0, 0, 0, 0}   ' placeholder key data

        mvarProjectSchema = New XmlSchemaCollection
        mvarProjectSchema.Add("", StartupPath & "\ROSAProjectv2.xdr")
        mvarCFGSchema = New XmlSchemaCollection
        mvarCFGSchema.Add("", StartupPath & "\ROSACFGv2.xdr")

        On Error GoTo L0
        Exit Sub

L0:
        EH.LogError(Err, "cZipFile:New")
    End Sub

    Public Sub LoadCFG(ByRef xDoc As XmlDocument, ByRef sFileName As String)
        ' Entry point for managing CFG files

        Dim ROSA_CFG As Archive = New Archive

        On Error GoTo L0

        ' The stream is closed only after the extracted XML has been loaded and deleted; if
        ' anything fails first, the handler closes it instead.
        Dim fs As System.IO.Stream = File.Open(sFileName, FileMode.Open, FileAccess.Read)

        ROSA_CFG.Open(fs)
        ' The path check runs before Unzip, so a rejected entry raises into L0 before any file is
        ' written.
        CheckEntryPaths(ROSA_CFG, StartupPath & "\temp")
        ROSA_CFG.Unzip(StartupPath & "\temp")      ' All we support so far is 1 file per archive
        Dim tmpfFile As String = StartupPath & "\temp\rosafile.xml"
        ' Clearing the resolver stops Load from fetching external DTDs or entities that the
        ' extracted file references.
        xDoc.XmlResolver = Nothing
        xDoc.Load(tmpfFile)
        System.IO.File.Delete(tmpfFile)
        fs.Close()
        Exit Sub

L0:
        If fs IsNot Nothing Then fs.Close()
        ' Error 57 ends the whole application with End instead of being logged; every other error
        ' is passed to EH.LogError.
        If Err.Number = 57 Then
            End
        End If
        EH.LogError(Err, "cZipFile:LoadCFG")
    End Sub
    Public Sub LoadCFGOLD(ByRef xDoc As XmlDocument, ByRef FileName As String)
        PrintLine(LogFile, "Entered LoadCFG")
        PrintLine(LogFile, "Loading " & FileName)
    End Sub

    Public Sub SaveCFG(ByRef xDoc As XmlDocument, ByRef FileName As String)
        'Obsolete procedure

    End Sub

    Public Sub SaveProject(ByRef xDoc As XmlDocument, ByRef sFileName As String)
        ' Creates a zip file contianing the project xml file

        Dim ROSAProject As Archive = New Archive

        On Error GoTo L0
        PrintLine(LogFile, "cZipFile:SaveProject FileName=" & sFileName)

        ' create xml file
        Dim tmpFileName As String = StartupPath & "\temp\ROSAfile.xml"
        xDoc.Save(tmpFileName)

        Dim ai As ArchiveItem = New ArchiveItem(tmpFileName)
        ROSAProject.Add(ai)
        ROSAProject.Zip(sFileName)
        System.IO.File.Delete(tmpFileName)

        Exit Sub
L0:
        EH.LogError(Err, "cZipFile:SaveProject")
    End Sub

    ''' <summary>
    ''' Returns True on success. On any error it closes the stream, returns False and shows the
    ''' error in a message box instead of logging it, so callers must check the result.
    ''' </summary>
    Public Function LoadProject(ByRef xDoc As XmlDocument, ByRef sFileName As String) As Boolean
        Dim ROSAProject As Archive = New Archive

        On Error GoTo L0
        Dim fs As System.IO.Stream = File.Open(sFileName, FileMode.Open, FileAccess.Read)
        ROSAProject.Open(fs)
        CheckEntryPaths(ROSAProject, StartupPath & "\temp")
        ROSAProject.Unzip(StartupPath & "\temp")      ' All we support so far is 1 file per archive
        Dim tmpfFile As String = StartupPath & "\temp\ROSAfile.xml"
        xDoc.XmlResolver = Nothing
        xDoc.Load(tmpfFile)
        System.IO.File.Delete(tmpfFile)
        fs.Close()

        Return True
L0:
        If fs IsNot Nothing Then fs.Close()
        LoadProject = False
        MessageBox.Show(Err.Description, "ROSA File Manager", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Function
    Public Sub LoadProjectOLD(ByRef xDoc As XmlDocument, ByRef FileName As String)

    End Sub

    Private Sub CheckEntryPaths(ByVal arc As Archive, ByVal sDest As String)
        ' GetFullPath folds ".." segments, so an entry named ..\x.xml resolves to the startup
        ' folder itself and fails the prefix test below.
        Dim sBase As String = Path.GetFullPath(sDest).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        For Each ai As ArchiveItem In arc
            Dim sTarget As String = Path.GetFullPath(Path.Combine(sBase, ai.Name))
            ' The trailing separator added above keeps a sibling folder such as temp2 from passing
            ' this prefix test. Entries whose resolved path leaves the folder are rejected before
            ' Unzip writes anything.
            If Not sTarget.StartsWith(sBase, StringComparison.OrdinalIgnoreCase) Then
                Throw New IOException("Archive entry lies outside the extraction folder: " & ai.Name)
            End If
        Next
    End Sub

    ''' <summary>
    ''' XORs each array element with the character code of the mask, cycling through the mask. For
    ''' example, with a 3-character mask and 5 elements, j takes the values 1,2,3,1,2. Each result
    ''' code becomes one character of the returned string, and on error the message goes to both the
    ''' log file and EH.colMsg.
    ''' </summary>
    Private Function RecoverString(ByRef InpArray As Object, ByRef strMask As String) As String
        On Error GoTo L0
        Dim i, j As Short
        Dim sReturnVal As String
        sReturnVal = ""
        Dim MaxArray, MaxMask As Short
        MaxArray = UBound(InpArray)
        MaxMask = Len(strMask)
        j = 1
        Dim ch As Short
        For i = LBound(InpArray) To MaxArray
            ch = Asc(Mid(strMask, j, 1))
            j = (j Mod MaxMask) + 1
            ch = InpArray(i) Xor ch
            sReturnVal = sReturnVal & Chr(ch)
        Next i
        RecoverString = sReturnVal
        Exit Function

        ' *** Errors
L0:
        PrintLine(LogFile, "*Exception in cZipFile:RecoverString: " & Err.Description)
        EH.colMsg.Add(Err.Description)
        Exit Function

    End Function
    Public Function CreateProject() As XmlDocument
        ' Creates an empty project file from the blank template file
        Dim xProject As XmlDocument

        On Error GoTo L0
        xProject = New XmlDocument

        'Load project structure from blank project file
        LoadProject(xProject, StartupPath & "\template.rosa")
        Return xProject

        ' *** Errors
L0:
        PrintLine(LogFile, "*Exception in cZipFile:CreateProject: " & Err.Description)
        EH.colMsg.Add(Err.Description)
        Exit Function
    End Function
    Public Function CreateCFG() As XmlDocument

        On Error GoTo L0
        Dim xCFG As XmlDocument

        Dim xn As XmlElement
        xCFG = New XmlDocument

        ' load version data
        xCFG.Load(StartupPath & "\CFGversion.xml")
        ' The date node takes the current time, and the version node is incremented. For example,
        ' "4" becomes "5".
        xn = xCFG.DocumentElement.SelectSingleNode("/dataroot/CFGID/CFGID_Date")
        xn.InnerText = CStr(Now)
        xn = xCFG.DocumentElement.SelectSingleNode("/dataroot/CFGID/CFGID_Version")
        xn.InnerText = CStr(CDbl(xn.InnerText) + 1)
        ' The incremented counter is saved before returning, so each call advances the version
        ' even if the caller discards the document.
        xCFG.Save(StartupPath & "\CFGversion.xml")
        Return xCFG

        ' *** Errors
L0:
        PrintLine(LogFile, "*Exception in cZipFile:CreateCFG: " & Err.Description)
        EH.colMsg.Add(Err.Description)
        Exit Function

    End Function
End Class
