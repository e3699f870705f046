''' <summary>
''' Persists user preferences through the VB SaveSetting/GetSetting store under application "ROSA7",
''' section "UserInfo", which is kept per user. SetUserValues and the single-key setters write
''' strings. GetUserValues reads them back with defaults: it returns some through ByRef parameters
''' and writes the folder and file-handling flags directly into shared cState fields. GetShowWelcome
''' also caches its result in RosaMain.bShowWelcome, so both readers have side effects as well as
''' return values.
''' </summary>
Public Class clsAppRegistry

    Public Shared Sub SetUserValues(ByVal sName As String, ByVal sCompany As String, ByVal sDir As String, ByVal sUnits As String, ByVal sBalChem As String, ByVal sTemp As String)

        ' ReportLanguage is not written here; only SetReportLanguage stores it.
        Call SaveSetting("ROSA7", "UserInfo", "Name", sName)
        Call SaveSetting("ROSA7", "UserInfo", "Company", sCompany)
        Call SaveSetting("ROSA7", "UserInfo", "Directory", sDir)
        Call SaveSetting("ROSA7", "UserInfo", "Units", sUnits)
        Call SaveSetting("ROSA7", "UserInfo", "BalChem", sBalChem)
        Call SaveSetting("ROSA7", "UserInfo", "Temp", sTemp)

    End Sub

    Public Shared Sub GetUserValues(ByRef sName As String, ByRef sCompany As String, ByRef sDir As String, _
    ByRef sUnits As String, ByRef sBalChem As String, ByRef sTemp As String, ByRef sReportLanguage As String)
        sName = GetSetting("ROSA7", "UserInfo", "Name", "")
        sCompany = GetSetting("ROSA7", "UserInfo", "Company", "")
        ' Each default applies only while the key is absent; a stored empty string comes back as
        ' it is.
        sDir = GetSetting("ROSA7", "UserInfo", "Directory", Application.StartupPath)
        sUnits = GetSetting("ROSA7", "UserInfo", "Units", "1")
        sBalChem = GetSetting("ROSA7", "UserInfo", "BalChem", "NaCl")
        sTemp = GetSetting("ROSA7", "UserInfo", "Temp", "C")
        sReportLanguage = GetSetting("ROSA7", "UserInfo", "ReportLanguage", "en-US")

        ' Input-folder flags default to True: only the exact stored text "False" turns them off,
        ' so a missing key or any other value leaves them on.
        If GetSetting("ROSA7", "UserInfo", "OpenInputFileSetting", "") = "False" Then
            cState.bOpenInputFilesInDefaultFolder = False
        Else : cState.bOpenInputFilesInDefaultFolder = True
        End If

        If GetSetting("ROSA7", "UserInfo", "SaveInputFileSetting", "") = "False" Then
            cState.bSaveInputFilesInDefaultFolder = False
        Else : cState.bSaveInputFilesInDefaultFolder = True
        End If

        ' Output flags work the other way: a missing key reads as "False", so each flag is on only
        ' when its stored value is something other than "False".
        If GetSetting("ROSA7", "UserInfo", "SaveOutputDefaultFileSetting", "False") = "False" Then
            cState.bSaveOutputFilesInDefaultFolder = False
        Else : cState.bSaveOutputFilesInDefaultFolder = True
        End If

        If GetSetting("ROSA7", "UserInfo", "SaveOutputSameFileSetting", "False") = "False" Then
            cState.bSaveOutputFilesInSameAsInputFileFolder = False
        Else : cState.bSaveOutputFilesInSameAsInputFileFolder = True
        End If

        If GetSetting("ROSA7", "UserInfo", "SaveOutputSpecFileSetting", "False") = "False" Then
            cState.bSaveOutputFilesInSpecifiedFolder = False
        Else : cState.bSaveOutputFilesInSpecifiedFolder = True
        End If

        ' Keeps at least one output-location option on: if all three read False, the
        ' default-folder option is switched on in cState, but the stored settings are not updated.
        If (cState.bSaveOutputFilesInDefaultFolder = False And _
            cState.bSaveOutputFilesInSameAsInputFileFolder = False And _
            cState.bSaveOutputFilesInSpecifiedFolder = False) Then cState.bSaveOutputFilesInDefaultFolder = True

        cState.sCurrentTargetFolder = GetSetting("ROSA7", "UserInfo", "CurrentTargetFolder", "")
        ' DefaultFolder is a separate key from Directory, and SetDefaultFolder writes Directory,
        ' not this key.
        cState.sDefaultFolder = GetSetting("ROSA7", "UserInfo", "DefaultFolder", Application.StartupPath & "\MyProjects")
    End Sub

    Public Shared Sub SetDefaultFolder(ByVal strDefaultFolder As String)
        ' Writes the same Directory key that SetUserValues writes and that GetUserValues returns
        ' as sDir.
        SaveSetting("ROSA7", "UserInfo", "Directory", strDefaultFolder)
    End Sub

    Public Shared Sub SetUILanguage(ByVal strCode As String)
        SaveSetting("ROSA7", "UserInfo", "UILanguage", strCode)
    End Sub

    Public Shared Sub SetReportLanguage(ByVal strCode As String)
        SaveSetting("ROSA7", "UserInfo", "ReportLanguage", strCode)
    End Sub

    Public Shared Sub SetShowWelcome(ByVal strYN As String)
        SaveSetting("ROSA7", "UserInfo", "ShowWelcome", strYN)
    End Sub


    Public Shared Function GetShowWelcome() As Boolean
        ' CBool accepts numeric text (0 is False, any other number True) or "True"/"False", and
        ' other text makes the conversion throw. The default "1" yields True when nothing is
        ' stored.
        RosaMain.bShowWelcome = CBool(GetSetting("ROSA7", "UserInfo", "ShowWelcome", "1"))
        GetShowWelcome = RosaMain.bShowWelcome
    End Function


    Public Shared Function GetUILanguage() As String
        GetUILanguage = GetSetting("ROSA7", "UserInfo", "UILanguage", "en-US")
    End Function

    Public Shared Function GetReportLanguage() As String
        GetReportLanguage = GetSetting("ROSA7", "UserInfo", "ReportLanguage", "en-US")
    End Function

End Class
