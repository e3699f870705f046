Imports System.Data.OleDb
Imports System.Xml
Imports RosaCalcEngine
Public Class cROSASysCalc
    ''' <summary>
    ''' Any error jumps to L0. The message is logged and added to EH.colMsg, and the function then
    ''' returns it as the only message, without loading results into oROSASys.
    ''' </summary>
    Function RunSysCalc(ByRef oROSASys As cROSASys, ByRef oResultsXML As XmlDocument) As Collection
        '*** Run the current system
        '1) Fill the oSystemXML from the CompositeDB
        '2) Run the calcEngine
        '3) Fill the resultsXML
        On Error GoTo L0

        Dim oSystemXML As New XmlDocument
        Dim oStreamMap As StreamMap
        ' oStreamMap is filled here and must be passed to LoadResultsXML below.
        Call ROSAruntime.FillSystemXML(oROSASys, oSystemXML, oStreamMap)

        Dim oEngine As New XMLEngine
        Dim oCollToReturn As Collection
        Dim oConn As OleDbConnection
        Dim dElapsedTime As Double
        '*** Clear the hysteresis table if bHysteresisMode = True and initialize 
        If bHysteresisMode Then
            clsAppDB.GetConnection(oConn)
            Dim sSQL As String = "DELETE FROM tHysteresis"
            Dim oCmd As New OleDbCommand(sSQL, oConn)
            oCmd.ExecuteNonQuery()      'Go to the DB and delete the tHysteresis table
            oConn.Close()
        End If
        PrintLine(RosaMain.LogFile, " *******************************************************")
        PrintLine(RosaMain.LogFile, " RunSysCalc->Running calcEngine(oSystemXML, oResultsXML)")
        ' The argument 1 marks the first run. In hysteresis mode a second run, numbered 2, follows
        ' with a fresh engine and the same oSystemXML.
        oCollToReturn = oEngine.RunSystem(oSystemXML, oResultsXML, System.Windows.Forms.Application.StartupPath, bHysteresisMode, dHysteresisMaxTemp, bUseNewValues, 1, dElapsedTime)
        PrintLine(RosaMain.LogFile, " RunSysCalc->Returned from calcEngine.")
        PrintLine(RosaMain.LogFile, " *******************************************************")

        'If NO hysteresis option selected, finish here
        If bHysteresisMode = True Then
            '*** Now re-run the model with updated hysteresis values
            oEngine = New XMLEngine
            ' This run overwrites oResultsXML and the returned collection from the first run.
            oCollToReturn = oEngine.RunSystem(oSystemXML, oResultsXML, System.Windows.Forms.Application.StartupPath, bHysteresisMode, dHysteresisMaxTemp, bUseNewValues, 2, dElapsedTime)
        End If

        ' Results are copied into oROSASys only after the last engine run.
        Call ROSAruntime.LoadResultsXML(oResultsXML, oROSASys, oStreamMap)

        Return oCollToReturn
' Reached only on error, because the normal path returns above.
L0:
        PrintLine(RosaMain.LogFile, "*Exception in cROSASysCalc:RunSysCalc: " & Err.Description & " LogFile=" & CStr(RosaMain.LogFile))

        RosaMain.EH.colMsg.Add(Err.Description)
        oCollToReturn = New Collection
        oCollToReturn.Add("*Exception in cROSASysCalc:RunSysCalc: " & Err.Description)
        Return oCollToReturn

    End Function
End Class
