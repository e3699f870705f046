' Applies pH adjustment and degasification to a copy of a feed stream. The caller assigns Feed and
' OutFlow and the dosing and degas settings through the properties, then calls
' perform_calculations. That method fills OutFlow from Feed and applies the steps to OutFlow only.
' With NaOH, a positive pH and a positive DegasType, degasification runs before pH adjustment; in
' every other case pH adjustment runs first, and each step runs only if its own setting is
' positive.
Option Explicit On 

Imports System
Imports System.IO
Public Class pHadjust

    Private mvarFeed As Stream
    Private mvarOutFlow As Stream
    Private mvarpH As Double
    Private mvarDosingChem As String
    Private mvarDosingAmount As Double
    Private mvarID As String 'A unique string identifier
    Private mvarCalcFlag As Integer
    ''' <summary>
    ''' A value of zero or less skips degasification; 2 passes True to Degasify, and any other
    ''' positive value passes False.
    ''' </summary>
    Private mvarDegasType As Short 'Specifies the method of degasif'n
    Private mvarDegasAmount As Double 'Specifies the degasif'n %age

    Public Sub New()
        mvarCalcFlag = 0
    End Sub

    Public Function perform_calculations() As Short
        On Error GoTo lPERFORM_CALCS_ERR
        Dim degas As Boolean
        PrintLine(LogFile, "pHadjust:perform_calculations")

        ' If Feed or OutFlow is Nothing, this call raises an error, and the handler logs it
        ' without running either step.
        mvarOutFlow.copy_from(mvarFeed, "pHadjust.perform_calcs")
        'call the appropriate methods
        If mvarDosingChem = "NaOH" And mvarpH > 0 And mvarDegasType > 0 Then

            ' The outer condition already requires both of these checks to pass, so in this branch
            ' degasification and then pH adjustment always run.
            If mvarDegasType > 0 Then
                ' For example, DegasType 2 gives True and DegasType 1 gives False.
                degas = mvarDegasType = 2

                mvarOutFlow.Degasify(degas, mvarDegasAmount, "pHadjust:perform_calculations")
            End If
            If mvarpH > 0 Then

                mvarOutFlow.AdjustpH(mvarpH, mvarDosingChem, mvarDosingAmount)
                Exit Function
            End If

        Else
            ' Reached when the chemical is not "NaOH", or when pH or DegasType is zero or less.
            If mvarpH > 0 Then

                mvarOutFlow.AdjustpH(mvarpH, mvarDosingChem, mvarDosingAmount)
            End If

            If mvarDegasType > 0 Then
                degas = mvarDegasType = 2

                mvarOutFlow.Degasify(degas, mvarDegasAmount, "pHadjust:perform_calculations")
            End If
        End If


        Exit Function

' The message goes into EH.colMsg instead of propagating, so callers must inspect that collection
' to see the failure.
lPERFORM_CALCS_ERR:
        EH.colMsg.Add("pHadjust:perform_calculations: " & Err.Description)

    End Function

    Public Property ID() As String
        Get
            ID = mvarID
        End Get

        Set(ByVal Value As String)
            mvarID = Value
        End Set
    End Property


    ''' <summary>
    ''' perform_calculations writes its results into whichever Stream is assigned here.
    ''' </summary>
    Public Property OutFlow() As Stream
        Get
            OutFlow = mvarOutFlow
        End Get

        Set(ByVal Value As Stream)
            mvarOutFlow = Value
        End Set
    End Property

    Public Property Feed() As Stream
        Get
            Feed = mvarFeed
        End Get

        Set(ByVal Value As Stream)
            mvarFeed = Value
        End Set
    End Property

    Public Property CalcFlag() As Integer
        Get
            CalcFlag = mvarCalcFlag
        End Get

        Set(ByVal Value As Integer)
            mvarCalcFlag = Value
        End Set
    End Property

    Public Property DosingChem() As String
        Get
            DosingChem = mvarDosingChem
        End Get
        Set(ByVal Value As String)
            mvarDosingChem = Value
        End Set
    End Property

    ''' <summary>
    ''' A target of zero or less makes perform_calculations skip pH adjustment.
    ''' </summary>
    Public Property pH() As Double
        Get
            pH = mvarpH
        End Get
        Set(ByVal Value As Double)
            mvarpH = Value
        End Set
    End Property


    Public Property DosingAmount() As Double
        Get
            DosingAmount = mvarDosingAmount
        End Get
        Set(ByVal Value As Double)
            mvarDosingAmount = Value
        End Set
    End Property

    Public Property DegasAmount() As Double
        Get
            DegasAmount = mvarDegasAmount
        End Get
        Set(ByVal Value As Double)
            mvarDegasAmount = Value
        End Set
    End Property

    Public Property DegasType() As Short
        Get
            DegasType = mvarDegasType
        End Get
        Set(ByVal Value As Short)
            mvarDegasType = Value
        End Set
    End Property


End Class
