' ============================================================================
' Module BasRosaCal
' ============================================================================
' 
' Description:
' ------------
' Provides common constants and variables.
'
' Implementation:
' ---------------
' This is a standard code module, implemented in the file BasRosaCal.vb.
'
' ============================================================================

Option Explicit On 
Imports System.IO

Module BasRosaCal

    ' Constants for type of streams.
    Public Const SYSTEM_PERMEATE_OUTPUT As Short = 101
    ''' <summary>
    ''' The system outputs 101 and 102 mirror the stage outputs 201 and 202, so the final digit
    ''' tells permeate from concentrate in both groups.
    ''' </summary>
    Public Const SYSTEM_CONCENTRATE_OUTPUT As Short = 102
    Public Const STAGE_FEED As Short = 200
    Public Const CONVERGENCE_FEED1 As Short = 300
    Public Const CONVERGENCE_FEED2 As Short = 301
    Public Const DIVERGENCE_FEED As Short = 400
    Public Const RECIRCULATION_FEED As Short = 500
    Public Const STAGE_PERMEATE_OUTPUT As Short = 201
    Public Const STAGE_CONCENTRATE_OUTPUT As Short = 202
    Public Const CONVERGENCE_OUTPUT As Short = 302
    Public Const DIVERGENCE_OUTPUT1 As Short = 401

    ' Constants for error types.
    Public Const ERRORCODE_NONE As Short = 0
    ''' <summary>
    ''' Each failure has its own code from 1 to 10, and ERRORCODE_NONE is 0.
    ''' </summary>
    Public Const ERRORCODE_TOO_MANY_SYSTEM_ITERATIONS As Short = 1
    Public Const ERRORCODE_NO_FEED_STREAM As Short = 2
    Public Const ERRORCODE_NO_PERMEATE_STREAM As Short = 3
    Public Const ERRORCODE_NO_CONCENTRATE_STREAM As Short = 4
    Public Const ERRORCODE_NEGATIVE_REYNOLDS_NUMBER As Short = 5
    Public Const ERRORCODE_NEGATIVE_SCHMIDT_NUMBER As Short = 6
    Public Const ERRORCODE_TOO_MANY_ELEMENT_ITERATIONS As Short = 7
    Public Const ERRORCODE_PERMEATE_STREAM_FLOW_IS_TOO_HIGH As Short = 8
    Public Const ERRORCODE_PERMEATE_STREAM_FLOW_IS_TOO_LOW As Short = 9
    Public Const ERRORCODE_INSUFFICIENT_FLOW_THROUGH_DIVERGENCE As Short = 10

    ' Variables for Hysteresis.
    Public dHysteresisMaxTemp As Double
    Public bHysteresisON As Boolean
    Public bUseNewValues As Boolean

    ''' <summary>
    ''' These Public module fields are shared by all code in the project and keep their values from
    ''' one call to the next until some code resets them.
    ''' </summary>
    Public nRunNumber As Short
    Public sCurrentStage As String
    Public nCurrentElement As Int32
    Public nCurrentIteration As Int32
    Public SysSoluteList As colComponents
    Public dStoredCompositeAval As Double
    ''' <summary>
    ''' Holds the file number that PrintLine writes to, as in pHadjust.perform_calculations. If that
    ''' file is not open, PrintLine raises an error, and the caller's On Error handler jumps past
    ''' its remaining work.
    ''' </summary>
    Public LogFile As Short
    Public sStartPath As String 'Path where rosa.exe is located
    ''' <summary>
    ''' Every error handler in ComplexIonicCalc and pHadjust adds its message to EH.colMsg, so EH
    ''' must be assigned before any of them can fail.
    ''' </summary>
    Public EH As clsErrors

    Public lElementCnt As Long
    Public lMembraneCnt As Long
    Public lStageCnt As Long

End Module
