Option Strict Off
Option Explicit On 
Imports RosaCalcEngine
Module modDrawSystem
    Public Const C_MAX_SHOW_STAGES As Short = 20
	''' <summary>
	''' Private, so only code inside this module can read it; 1.0E-08 is 0.00000001.
	''' </summary>
	Private Const CONST_MINBOOST_PRESS As Double = 1.0E-08

    ''' <summary>
    ''' Every member other than OBJ_NOTHING has a value of zero or more, running without gaps from
    ''' OBJ_PASS at 0 to OBJ_ELE at 7.
    ''' </summary>
    Public Enum ObjType
        ''' <summary>
        ''' -1 marks no object, keeping 0 free for OBJ_PASS.
        ''' </summary>
        OBJ_NOTHING = -1
        OBJ_PASS = 0
        OBJ_STAGE = 1
        OBJ_CONVERGE = 2
        OBJ_DIVERGE = 3
        OBJ_RECIRCLE = 4
        OBJ_PUMP = 5
        OBJ_PV = 6
        OBJ_ELE = 7
    End Enum

    ''' <summary>
    ''' Members rise from 0 to 4 in declaration order.
    ''' </summary>
    Public Enum ShowLayer
        SYS_PASS_ONLY = 0
        SYS_PASS_STAGE = 1
        SYS_STAGE = 2
        SYS_CV = 3
        SYS_ELEMENT = 4
    End Enum

    ''' <summary>
    ''' Seven members, numbered 0 to 6 without gaps.
    ''' </summary>
    Public Enum TypeStream
        TYP_FEED = 0
        TYP_PERMEATE = 1
        TYP_CONCENTRATE = 2
        TYP_FEED1 = 3
        TYP_OUT = 4
        TYP_OUT1 = 5
        TYP_1ST_FEED = 6
    End Enum

	' [GLOBAL] Constant for system flow path properties
    Public Const SYSTEM_PERMEATE_OUTPUT As Short = 101
	''' <summary>
	''' Output constants use the 100s, and the tens digit splits them: system outputs are 10x, pass
	''' permeate is 11x, and pass concentrate is 12x.
	''' </summary>
	Public Const PASS_PERMEATE_OUTPUT As Short = 111
	Public Const SYSTEM_CONCENTRATE_OUTPUT As Short = 102
	Public Const PASS_CONCENTRATE_OUTPUT As Short = 121
	Public Const PASS_CONCENTRATE_TO_DIV As Short = 122
	Public Const PASS_CONCENTRATE_TO_CONV As Short = 123
	
	''' <summary>
	''' The hundreds digit groups the remaining constants by owner: 2xx for stage, pass and tank,
	''' 3xx for convergence, 4xx for divergence, and 500 for recirculation.
	''' </summary>
	Public Const STAGE_FEED As Short = 200
	Public Const STAGE_CONCENTRATE_TO_DIV As Short = 213
	Public Const PASS_FEED As Short = 211
	Public Const TANK_FEED As Short = 212
	Public Const CONVERGENCE_FEED1 As Short = 300
	Public Const CONVERGENCE_FEED2 As Short = 301
	Public Const DIVERGENCE_FEED As Short = 400
	Public Const RECIRCULATION_FEED As Short = 500
	Public Const STAGE_PERMEATE_OUTPUT As Short = 201
	Public Const STAGE_CONCENTRATE_OUTPUT As Short = 202
	Public Const CONVERGENCE_OUTPUT As Short = 302
	Public Const DIVERGENCE_OUTPUT1 As Short = 401
	Public Const DIVERGENCE_OUTPUT2 As Short = 402
	
	''' <summary>
	''' Flow-path error codes run from 0 to 10, and any non-zero value names a failure.
	''' </summary>
	Public Const ERRORCODE_NONE As Short = 0 ' No Error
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

    ''' <summary>
    ''' Upper bound 2 gives three elements, indexes 0 to 2.
    ''' </summary>
    Public DoseType(2) As String

	'Solubility relating error
	Public Const ERRORCODE_EXTREMELY_LOW_CARBONATE As Short = 101
	''' <summary>
	''' These codes reuse 101 and 102, the same Short values as SYSTEM_PERMEATE_OUTPUT and
	''' SYSTEM_CONCENTRATE_OUTPUT, so a bare number does not tell which set it came from.
	''' </summary>
	Public Const ERRORCODE_EXTREMELY_LOW_BICARBONATE As Short = 102

	''' <summary>
	''' Codes 103 to 106 continue the numbering after the solubility codes.
	''' </summary>
	Public Const ERRORCODE_WRONG_RECOVERY_VALUE As Short = 103
	Public Const ERRORCODE_FAIL_TO_CONVERGE As Short = 104
	Public Const ERRORCODE_WRONG_IONIC_STRENGTH As Short = 105
	
	Public Const ERRORCODE_NO_PROD_DATA As Short = 106
End Module
