''' <summary>
''' Application-wide shared state for any code without an instance: drawing colors, flags and
''' counters for passes, stages, cases and the current feed, file and folder options, and
''' temperature settings. Small helpers convert between Fahrenheit and Celsius and turn a unit index
''' into its display label.
''' </summary>
Public Class cState
    Public Shared sVersion As String = "6.1.5"
    Public Shared sReleaseDate As String = "5/23/2007"
    ''' <summary>
    ''' The color fields start with fixed values but are public and can be changed, and every reader
    ''' sees the change.
    ''' </summary>
    Public Shared rgbActiveColor As Color = Color.LightSeaGreen
    Public Shared rgbInActiveColor As Color = Color.LightGray
    Public Shared rgbFeedStreamColor As Color = Color.Black
    Public Shared rgbConcStreamColor As Color = Color.DarkRed
    Public Shared rgbPermStreamColor As Color = Color.Blue
    Public Shared bHysteresisMode As Boolean
    Public Shared bUseNewValues As Boolean
    Public Shared dHysteresisMaxTemp As Double
    Public Shared bAbort As Boolean
    Public Shared bDraw As Boolean
    Public Shared bOkPassUpdate As Boolean
    Public Shared bP2C_P2F As Boolean
    Public Shared bP2C_P1F As Boolean
    Public Shared bP1C_P1F As Boolean
    Public Shared sCurrentActiveStage As String
    Public Shared nCurrentPass As Short
    Public Shared nCurrentStage As Short
    Public Shared nCurrentFeed As Short
    Public Shared nPasses As Short
    Public Shared nStagesInCurrentPass As Short
    Public Shared nCurrentCase As Short
    Public Shared nCases As Short
    Public Shared bHasChanged As Boolean
    Public Shared bSpecialElements As Boolean
    Public Shared bSpecialElementsFromFile As Boolean
    Public Shared sDefaultFolder As String
    Public Shared sCurrentTargetFolder As String
    Public Shared bSaveInputFilesInDefaultFolder As Boolean
    Public Shared bOpenInputFilesInDefaultFolder As Boolean
    Public Shared bSaveOutputFilesInDefaultFolder As Boolean
    Public Shared bSaveOutputFilesInSameAsInputFileFolder As Boolean
    Public Shared bSaveOutputFilesInSpecifiedFolder As Boolean
    Public Shared sFileOpenedByIcon As String
    Public Shared sCurrentFileName As String
    Public Shared sConfigDB As String
    Public Shared sTemperatureUnit As String
    Public Shared nTemperatureUnitIndex As Short
    Public Shared nUnitIndex As Short
    Public Shared dTemperature As Double
    Public Shared dRunTempC As Double
    ''' <summary>
    ''' Example: 77 becomes (77 - 32) * 5 / 9 = 25.
    ''' </summary>
    Public Shared Function FtoC(ByVal dTemp) As Double
        FtoC = (dTemp - 32) * 5 / 9
    End Function
    ''' <summary>
    ''' This is the inverse of FtoC. Example: 25 becomes 225 / 5 + 32 = 77.
    ''' </summary>
    Public Shared Function CtoF(ByVal dTemp) As Double
        CtoF = (9 * dTemp) / 5 + 32
    End Function
    ''' <summary>
    ''' Indices 1 to 4 map to gpm, gpd, m³/h and m³/d. There is no Case Else, so any other index
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function FlowUnit(ByVal nIndex As Short) As String
        Select Case nIndex
            Case Is = 1
                FlowUnit = "gpm"
            Case Is = 2
                FlowUnit = "gpd"
            Case Is = 3
                FlowUnit = "m³/h"
            Case Is = 4
                FlowUnit = "m³/d"
        End Select
    End Function
    ''' <summary>
    ''' Only indices 1 and 2 are mapped, and any other index returns Nothing.
    ''' </summary>
    Public Shared Function PressUnit(ByVal nIndex As Short) As String
        Select Case nIndex
            Case Is = 1
                PressUnit = "psig"
            Case Is = 2
                PressUnit = "bar"
        End Select
    End Function
    ''' <summary>
    ''' Here index 1 is Celsius and 2 is Fahrenheit, and any other value returns Nothing.
    ''' </summary>
    Public Shared Function TempUnit(ByVal nIndex As Short) As String
        Select Case nIndex
            Case 1
                TempUnit = "°C"
            Case 2
                TempUnit = "°F"
        End Select
    End Function
End Class
