Option Strict Off
Option Explicit On

Partial Module RosaMain


    'Global scaling parameters

    Public Enum ObjType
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

    Public Enum enumLanguage
        LANUAGE_ENGLISH = 1
        LANGUAGE_CHINESE = 2
    End Enum

    ''' <summary>
    ''' Source and destination types of the recirculation and blend wiring: the stream codes of
    ''' modDrawSystem that FindSystemStream and FindPassStream read.
    ''' </summary>
    Public Enum eStage
        feed = STAGE_FEED
        concentrate = STAGE_CONCENTRATE_OUTPUT
        permeate = PASS_PERMEATE_OUTPUT
        passFeed = PASS_FEED
        passConcentrate = PASS_CONCENTRATE_OUTPUT
        sysFeed = TANK_FEED
        product = SYSTEM_PERMEATE_OUTPUT
        sysConcentrate = SYSTEM_CONCENTRATE_OUTPUT
        convergence = CONVERGENCE_FEED1
        system = CONVERGENCE_FEED2
        convergenceOut = CONVERGENCE_OUTPUT
        divergence = DIVERGENCE_FEED
        divergenceOut1 = DIVERGENCE_OUTPUT1
        divergenceOut2 = DIVERGENCE_OUTPUT2
    End Enum

    ''' <summary>
    ''' The same stream codes under the names the pass and system wiring uses.
    ''' </summary>
    Public Enum eRosaObjects
        ROBJ_STAGE = STAGE_FEED
        ROBJ_PERMEATE = STAGE_PERMEATE_OUTPUT
        ROBJ_CONCENTRATE = STAGE_CONCENTRATE_OUTPUT
        ROBJ_FEED = PASS_FEED
        ROBJ_PRODUCT = PASS_PERMEATE_OUTPUT
        ROBJ_PA_RO_SYS_CONCENTRATE = PASS_CONCENTRATE_OUTPUT
        ROBJ_RO_SYS_FEED = TANK_FEED
        ROBJ_PA_RO_SYS_PRODUCT = SYSTEM_PERMEATE_OUTPUT
        ROBJ_PA_RO_SYS_CONVERGE = SYSTEM_CONCENTRATE_OUTPUT
        ROBJ_CONVERGE = CONVERGENCE_FEED1
        ROBJ_CONVERGE_FEED = CONVERGENCE_FEED2
        ROBJ_PA_CONVERGE = CONVERGENCE_OUTPUT
    End Enum

    ''' <summary>
    ''' cSystemPass.RecircOption. 2 sends the last pass's concentrate to the first pass's feed.
    ''' </summary>
    Public Enum eRSTYPE
        recirc_none = 0
        recirc_same_pass = 1
        recirc_rt_last_pass = 2
        recirc_from_to = 3
    End Enum

    Public Sub ScaleChangeTemp()
        Dim dblTCFStkv As Object
        dblTCFStkv = 3020
        ' 0.003355704697986577 is 1/298, so the exponent is zero at 25 deg C and Tcf there is
        ' exactly 1.
        gvarTcf = Math.Exp(dblTCFStkv * (0.003355704697986577 - 1 / (SHELLFOR.gvarFeedtemp + 273)))

        ' Above 25 deg C the constant changes from 3020 to 2640.
        If SHELLFOR.gvarFeedtemp > 25 Then
            dblTCFStkv = 2640
            gvarTcf = Math.Exp(dblTCFStkv * (0.003355704697986577 - 1 / (SHELLFOR.gvarFeedtemp + 273)))
        End If

        Dim intFtmpF As Object

        ' Example: 25 deg C gives 77 F, which falls in the first band.
        intFtmpF = 1.8 * SHELLFOR.gvarFeedtemp + 32

        If intFtmpF <= 95 Then
            gsngITVal = 2.75 - 0.0925 * (0.17 * (intFtmpF - 40) - 0.00025! * (intFtmpF * intFtmpF - 40 * 40))
        ElseIf intFtmpF <= 155 Then
            ' Each band evaluates to its leading constant at its lower bound, e.g. 2.07 at 95 F.
            gsngITVal = 2.07 - 0.0925 * (0.153 * (intFtmpF - 95) - 0.0002275 * (intFtmpF * intFtmpF - 95 * 95))
        Else
            gsngITVal = 1.556 - 0.0925 * (0.16 * (intFtmpF - 155) - 0.00025! * (intFtmpF * intFtmpF - 155 * 155))
        End If

        gvarBic = SHELLFOR.gvarBicFeed
        gvarCa = SHELLFOR.gvarCaFeed
        gvarPhr = SHELLFOR.gvarPHfeed
        gvarTDSs = SHELLFOR.gvarTDSSum

        ' CalculateLSI reads only these globals, so they must be set first.
        Call CalculateLSI()

        gvarLSIFeed = gvarLsi
        gvarLSIAdj = gvarLSIFeed

    End Sub

    Public Sub CalculateLSI()

        'This procedure makes calculations based on the Stiff-Davis Methodology.

        'The user inputs(Tcf eliminated from program 8/15/95) in different - that is, Ca, Bic, TDSs, and Temp in deg C.
        'User Input Values From Program: gvarBic, gvarCa, gvarPhr, & gvarTDSs are used here.
        'The value of U-Coefficient and Ph-s is determined.

        If gvarTDSs <= 10 Then
            gvarUC = gsngITVal - 0.22
        Else
            If gvarTDSs < 55 Then
                ' Log(x)/Log(10) is log base 10.
                gvarUC = gsngITVal - 0.272 + (0.05 * (Math.Log(gvarTDSs) / Math.Log(10)))
            Else
                If gvarTDSs < 1720 Then
                    gvarUC = gsngITVal - 0.374 + (0.108 * (Math.Log(gvarTDSs) / Math.Log(10)))
                Else
                    gvarUC = gsngITVal - 0.183 + (0.05 * (Math.Log(gvarTDSs) / Math.Log(10)))
                End If
            End If
        End If

        '-----------------------------------------------------------------------------------------

        Phs = gvarUC - (Math.Log(gvarCa / 40000!) / Math.Log(10)) - (Math.Log(gvarBic / 61000!) / Math.Log(10))

        ' Phs takes log10 of Ca/40000 and Bic/61000, so zero or negative Ca or Bic gives no finite
        ' result.
        gvarLsi = gvarPhr - Phs
    End Sub


    Public Function TextAfterDelimiter(ByVal strSource As String, ByVal strDelimiter As String) As String

        Dim intDelPos As Short

        ' An empty source returns Nothing.
        If strSource > "" Then
            intDelPos = InStr(1, strSource, strDelimiter)
            If intDelPos = 0 Then
                TextAfterDelimiter = strSource
            Else
                ' The whole delimiter is skipped.
                TextAfterDelimiter = Trim(Mid(strSource, intDelPos + Len(strDelimiter)))
            End If
        End If

    End Function

End Module
