' Runs one RO design case end to end and turns the result into HTML reports. RunCalcs first
' prepares the current case's feed water: it balances ions, sets OH from pH, computes gas
' equilibrium and, when ChkBVal4Boron finds an unsupported boron B-value, zeroes boron through
' ResetBoronConc. It then copies that water into the system feed stream and converts units. Next
' it hands the RO system to cROSASysCalc, stops on a convergence-failure message, and recomputes
' balance, saturation, LSI and Stiff-Davis on the result streams. Finally it saves the result XML
' and writes a detail report and an overview report.
Option Strict Off
Option Explicit On
''' <summary>
''' Holds no fields; each RunCalcs call creates its own cROSAFeed, cROSASysCalc and cReport, and
''' works on the case selected by the global nCurrentCase.
''' </summary>
Public Class clsRunCalcs
    ''' <summary>
    ''' Returns True only after both reports are written. It returns False when the error handler
    ''' runs or when any engine message starts with "*". mstrBalCatIon and mstrBalAnion go to every
    ''' ion-balancing call. s1 and s2 receive the detail and overview HTML paths. rm is read only
    ''' for the Chinese boron notice.
    ''' </summary>
    Public Function RunCalcs(ByVal oProject As ROSA61.cROSAProject, ByVal mstrBalCatIon As String, ByVal mstrBalAnion As String, ByRef s1 As String, ByRef s2 As String, ByVal rm As System.Resources.ResourceManager) As Boolean
        'Run the program
        Dim XMLSaveDoc As New System.Xml.XmlDocument

        On Error GoTo Err_Handler
        ' Module tag passed to EH.LogError so logged errors name this routine.
        Const sMod = "clsRunCalcs:RunCalcs"
        Dim strProject_Name As String
        Dim strRptFileNamePrefix As String
        Dim strReportExt As String
        Dim sMsg As String
        Dim numRows As Integer
        Dim CalcScaling As Short
        Dim StgHasMemToBeAssigned As Boolean
        Dim blnConvergenceFailed As Boolean
        Dim d As Double
        Dim T As Double
        Dim jj As Short
        Dim jjmax As Short
        Dim iStg As Short
        Dim iEle As Short
        Dim strReportLanguageCode As String

        Dim objSysPass As ROSA61.cSystemPass
        Dim colMsgs As Collection
        Dim RO_Sys As ROSA61.cROSASys
        Dim lngIndex As Short
        ' PrintLine takes an object array here, so the routine name is wrapped in a one-element
        ' array before it is logged.
        Dim SentChar(0) As Object
        Dim oFeed As cROSAFeed
        Dim sContent As String
        Dim sRptResultsFile As String
        Dim oReport As ROSA61.cReport

        SentChar(0) = "clsRunCalcs:RunCalcs"
        PrintLine(LogFile, SentChar)

        oFeed = New cROSAFeed

        ' CalcScaling picks which water feeds the calculation: 1 means the raw feed, and 2 means
        ' the adjusted feed. For example, EnterIons False gives 1 whatever the scaling type, while
        ' EnterIons True with Softening or Adj_pH gives 2.
        If oProject.Item(nCurrentCase).EnterIons = False Then
            CalcScaling = 1
        Else
            Select Case oProject.Item(nCurrentCase).ScalingType
                Case cROSAFeed.TypeScaling.No_Chemical
                    CalcScaling = 1
                Case cROSAFeed.TypeScaling.Adj_pH
                    CalcScaling = 2
                Case cROSAFeed.TypeScaling.Softening
                    CalcScaling = 2
            End Select
        End If

        Select Case CalcScaling
            Case 2     'When ROSA has pH adjusted
                If oProject.Item(nCurrentCase).ScalingType = cROSAFeed.TypeScaling.No_Chemical Then 'When ROSA does not softened water, no acid is used for adjusting pH
                    oProject.Item(nCurrentCase).AcidAdded.Value = 0
                End If
                ' The adjusted feed is reset with blnFed False, so no message is shown for it; the
                ' boron notice appears at most once, from WaterFed.
                If ChkBVal4Boron(oProject.Item(nCurrentCase).RO_System) Then
                    ResetBoronConc(oProject.Item(nCurrentCase).Fed_Adjusted, False, rm)
                    ResetBoronConc(oProject.Item(nCurrentCase).WaterFed, True, rm)
                End If
                'Get ready for pH adjusted feedwater
                oProject.Item(nCurrentCase).Fed_Adjusted.CalOHonPH()
                oProject.Item(nCurrentCase).Fed_Adjusted.CalBalancedConc(cWater.CalBase.IonicConc, mstrBalCatIon, mstrBalAnion)
                '---------------------------------------------
                '     Calculate pHs for Feedwater System.
                oProject.Item(nCurrentCase).Fed_Adjusted.CalcGasEquilibrium(cWater.CalEquilibrium.calCOO, numRows, strProject_Name)
                oProject.Item(nCurrentCase).CpWaterData(oProject.Item(nCurrentCase).Fed_Adjusted, oProject.Item(nCurrentCase).RO_System.feed_stream, True)      'Transfer the water composition of the pH adjusted feedwater to RO_System.Feed_Stream
                sMsg = "Calculation to be done with scaling feed[2]."
                PrintLine(LogFile, sMsg)
            ' This branch sets acid to zero, so the engine sees water with no acid dosing.
            Case Else    'calc scaling with feed[1]     'Data entered are based on pH unajusted feedwater, and ROSA will not adjust pH of the feedwater;
                oProject.Item(nCurrentCase).AcidAdded.Value = 0
                If oProject.Item(nCurrentCase).EnterIons = True Then    'If not Enter Ions, waters in the water Feed(ProjIndex) have already been balanced when feedwater was entered.
                    ' Each individual feed is balanced first, so the weighted mixture built by
                    ' CalWaterMixture at the next step combines balanced compositions.
                    For lngIndex = 1 To oProject.Item(nCurrentCase).WaterFeeds.Count()
                        oProject.Item(nCurrentCase).WaterFeeds(lngIndex).CalBalancedConc(cWater.CalBase.IonicConc, mstrBalCatIon, mstrBalAnion)
                    Next lngIndex

                    oProject.Item(nCurrentCase).CalWaterMixture("RunCalcs")  'Weighted water composition and Properties
                    If ChkBVal4Boron(oProject.Item(nCurrentCase).RO_System) Then
                        ResetBoronConc(oProject.Item(nCurrentCase).WaterFed, True, rm)
                    End If
                    oProject.Item(nCurrentCase).WaterFed.CalOHonPH()
                    oProject.Item(nCurrentCase).WaterFed.CalBalancedConc(cWater.CalBase.IonicConc, mstrBalCatIon, mstrBalAnion)
                    '       pHs for Feedwater System.
                    oProject.Item(nCurrentCase).WaterFed.CalcGasEquilibrium(cWater.CalEquilibrium.calCOO, numRows, strProject_Name)
                    ' Feed stream properties
                    d = goRosa.ConvertUnit(1, cROSAMain.QtyType.TemperatureUnit, oProject.Item(nCurrentCase).WaterFed.Temperature.Value, oProject.Temperature_Unit, "RunCalcs")
                    oProject.Item(nCurrentCase).WaterFed.Lsi = oFeed.CalcLSIonWaterConc _
                    (oProject.Item(nCurrentCase).WaterFed, 1, d, numRows, strProject_Name, "RunCalcs")
                    oProject.Item(nCurrentCase).WaterFed.StiffDavis = oProject.Item(nCurrentCase).CalStiffDavis(-1, d, oProject.Item(nCurrentCase).WaterFed.pH, oProject.Item(nCurrentCase).WaterFed)

                    oProject.Item(nCurrentCase).CalcSaturation(oProject.Item(nCurrentCase).WaterFed, "RunCalcs")
                    oProject.Item(nCurrentCase).CpWaterData(oProject.Item(nCurrentCase).WaterFed, oProject.Item(nCurrentCase).RO_System.feed_stream, True)
                Else    'enter scale directly and not enter ions, DO not balance ion concentrations
                    oProject.Item(nCurrentCase).WaterFed.CalOHonPH()
                    oProject.Item(nCurrentCase).WaterFed.CalBalancedConc(cWater.CalBase.IonicConc, mstrBalCatIon, mstrBalAnion)
                    '       pHs for Feedwater System.
                    oProject.Item(nCurrentCase).WaterFed.CalcGasEquilibrium(cWater.CalEquilibrium.calCOO, numRows, strProject_Name)
                    oProject.Item(nCurrentCase).CpWaterData(oProject.Item(nCurrentCase).WaterFed, oProject.Item(nCurrentCase).RO_System.feed_stream, True)
                End If
                sMsg = "Calculation to be done with original feedwater neither softened nor pH adjusted[1]."
                PrintLine(LogFile, sMsg)
        End Select

        ' Converts the case into calculation units; it must come before RunSysCalc and pairs with
        ' ConvUnitBackFromCalc after it.
        ConvUnitForCalc(oProject.Item(nCurrentCase))

        ' dRunTempC is filled from the global dTemperature, converted through FtoC only when the
        ' selected temperature unit is Fahrenheit.
        If nTemperatureUnitIndex = cROSAMain.TempUnit.Fahrenheit Then
            dRunTempC = FtoC(dTemperature)
        Else
            dRunTempC = dTemperature
        End If

        ' When a pass's first-stage booster pump has a positive pressure, the pass pump pressure
        ' is cleared, so only the booster pressure reaches the engine.
        For jj = 1 To oProject.Item(nCurrentCase).RO_System.Passes.Count
            If oProject.Item(nCurrentCase).RO_System.Passes(jj).Stages(1).BoosterPump.Pressure.Value > 0 Then
                oProject.Item(nCurrentCase).RO_System.Passes(jj).Pump.Pressure.Value = 0
            End If
        Next jj

        ' For softened feed, the side feed pH of pass 1 is set to zero before the calculation.
        If oProject.Item(nCurrentCase).ScalingType = cROSAFeed.TypeScaling.Softening Then
            oProject.Item(nCurrentCase).RO_System.Passes.Item(1).SideFeed.PH = 0
        End If
        'Assign widget_guid to each component
        AssignWidgetObjects2Proj(oProject.Item(nCurrentCase))
        'Assign system_index to each system stream
        AssignStreamID(oProject.Item(nCurrentCase))
        ' The feed, scaling, system and configuration listings are produced after all preparation,
        ' so they reflect the exact inputs sent to the engine.
        oProject.ListFeedData()
        oProject.ListScalingData()
        oProject.ListSystemData()
        oProject.ListConfigurationData()
        Dim XMLResultDoc As New System.Xml.XmlDocument
        Dim oSysCalc As ROSA61.cROSASysCalc
        oSysCalc = New ROSA61.cROSASysCalc
        ' RunSysCalc fills XMLResultDoc, which is saved later, and returns the engine's messages
        ' as a 1-based collection.
        colMsgs = oSysCalc.RunSysCalc(oProject.Item(nCurrentCase).RO_System, XMLResultDoc) 'Perform the system calculation
        PrintLine(LogFile, "Returned from CalcEngine.")
        PrintLine(LogFile, "Messages from CalcEngine:")
        For jj = 1 To colMsgs.Count()
            sMsg = CStr(colMsgs.Item(jj))
            ' A message starting with "*" counts as a convergence failure. Every such message gets
            ' its own warning box, and all messages are still logged before the check below.
            If sMsg.StartsWith("*") Then
                MessageBox.Show(sMsg, "Convergence Failure", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                blnConvergenceFailed = True
            End If
            PrintLine(LogFile, CStr(jj) & ") " & sMsg)
        Next jj

        ' Exiting here skips the error handler and every report step, so RunCalcs keeps its
        ' default False.
        If blnConvergenceFailed Then Exit Function

        PrintLine(LogFile, "")

        'Clear values from widgets having incompatible units
        ConvUnitBackFromCalc(oProject, nCurrentCase, False)

        'Calc flux separately for each Pass for Results Page
        CalcFlux4Report(oProject, nCurrentCase)

        'Cleanup designationinfo lines.
        For jj = 1 To oProject.Item(nCurrentCase).RO_System.Passes.Count
            ' Removing from the highest index down keeps each remaining index valid while the
            ' collection shrinks.
            For jjmax = oProject.Item(nCurrentCase).RO_System.Passes(jj).DesignInfo.Count To 1 Step -1
                oProject.Item(nCurrentCase).RO_System.Passes(jj).DesignInfo.Remove(jjmax)
            Next jjmax
        Next jj

        ' The zero-flux marker is attached to pass 1 only, after the design info of every pass has
        ' been cleared.
        If oProject.Item(nCurrentCase).HasZeroFlux() = True Then
            sMsg = "ZeroFlux"
            oProject.Item(nCurrentCase).RO_System.Passes(1).DesignInfo.Add(sMsg)
        End If

        d = goRosa.ConvertUnit(1, cROSAMain.QtyType.TemperatureUnit, oProject.Item(nCurrentCase).RO_System.feed_stream.Temperature.Value, oProject.Temperature_Unit, "RunCalcs")
        T = d
        ' chkTemperature returns the warning text and sets StgHasMemToBeAssigned through its ByRef
        ' argument; both are tested below.
        sMsg = chkTemperature(T, oProject.Temperature_Unit, StgHasMemToBeAssigned)
        ' In VB, sMsg > "" is True for any non-empty string. A warning is added only if there is
        ' text and chkTemperature also set the flag.
        If sMsg > "" And StgHasMemToBeAssigned Then
            oProject.Item(nCurrentCase).RO_System.Passes(1).DesignInfo.Add(sMsg)
        End If

        ' RO_Sys only shortens the references to the system streams; setting it to Nothing later
        ' releases just this local variable.
        RO_Sys = oProject.Item(nCurrentCase).RO_System

        ' The system permeate and concentrate are balanced before saturation, LSI and Stiff-Davis
        ' are computed. Each stream uses its own temperature, converted with code 1.
        oProject.Item(nCurrentCase).RO_System.permeate_stream.CalBalancedConc(cWater.CalBase.IonicConc, mstrBalCatIon, mstrBalAnion)
        oProject.Item(nCurrentCase).RO_System.Concentrate_Stream.CalBalancedConc(cWater.CalBase.IonicConc, mstrBalCatIon, mstrBalAnion)
        oProject.Item(nCurrentCase).CalcSaturation(RO_Sys.Concentrate_Stream, "frmMain:RunCalcs")
        T = goRosa.ConvertUnit(1, cROSAMain.QtyType.TemperatureUnit, RO_Sys.Concentrate_Stream.Temperature.Value, oProject.Temperature_Unit, "RunCalcs")
        RO_Sys.Concentrate_Stream.Lsi = oFeed.CalcLSIonWaterConc(RO_Sys.Concentrate_Stream, 1, T, numRows, strProject_Name, "RunCalcs")
        RO_Sys.Concentrate_Stream.StiffDavis = oProject.Item(nCurrentCase).CalStiffDavis(-1, T, RO_Sys.Concentrate_Stream.pH, RO_Sys.Concentrate_Stream)
        oProject.Item(nCurrentCase).CalcSaturation(RO_Sys.permeate_stream, "frmMain:RunCalcs")
        T = goRosa.ConvertUnit(1, cROSAMain.QtyType.TemperatureUnit, RO_Sys.permeate_stream.Temperature.Value, oProject.Temperature_Unit, "RunCalcs")
        RO_Sys.permeate_stream.Lsi = oFeed.CalcLSIonWaterConc(RO_Sys.permeate_stream, 1, T, numRows, strProject_Name, "RunCalcs")
        RO_Sys.permeate_stream.StiffDavis = oProject.Item(nCurrentCase).CalStiffDavis(-1, T, RO_Sys.permeate_stream.pH, RO_Sys.permeate_stream)
        RO_Sys = Nothing

        ' Each pass's concentrate and permeate get the same balance, saturation, LSI and
        ' Stiff-Davis steps as the system streams. Gas equilibrium then runs with the global trace
        ' carbonate and bicarbonate values.
        For jj = 1 To oProject.Item(nCurrentCase).RO_System.Passes.Count  ' load water data to project pass

            oProject.Item(nCurrentCase).RO_System.Passes(jj).Concentrate_Stream.CalBalancedConc(cWater.CalBase.IonicConc, mstrBalCatIon, mstrBalAnion)
            objSysPass = oProject.Item(nCurrentCase).RO_System.Passes(jj)
            oProject.Item(nCurrentCase).CalcSaturation(objSysPass.Concentrate_Stream, "frmMain:RunCalcs")
            T = goRosa.ConvertUnit(1, cROSAMain.QtyType.TemperatureUnit, objSysPass.Concentrate_Stream.Temperature.Value, oProject.Temperature_Unit, "RunCalcs")
            objSysPass.Concentrate_Stream.Lsi = oFeed.CalcLSIonWaterConc(objSysPass.Concentrate_Stream, 1, T, numRows, strProject_Name, "RunCalcs")
            objSysPass.Concentrate_Stream.StiffDavis = oProject.Item(nCurrentCase).CalStiffDavis(-1, T, objSysPass.Concentrate_Stream.pH, objSysPass.Concentrate_Stream)

            oProject.Item(nCurrentCase).RO_System.Passes(jj).permeate_stream.CalBalancedConc(cWater.CalBase.IonicConc, mstrBalCatIon, mstrBalAnion)
            oProject.Item(nCurrentCase).CalcSaturation(objSysPass.permeate_stream, "frmMain:RunCalcs")
            T = goRosa.ConvertUnit(1, cROSAMain.QtyType.TemperatureUnit, objSysPass.permeate_stream.Temperature.Value, oProject.Temperature_Unit, "RunCalcs")
            objSysPass.permeate_stream.Lsi = oFeed.CalcLSIonWaterConc(objSysPass.permeate_stream, 1, T, numRows, strProject_Name, "RunCalcs")
            objSysPass.permeate_stream.StiffDavis = oProject.Item(nCurrentCase).CalStiffDavis(-1, T, objSysPass.permeate_stream.pH, objSysPass.permeate_stream)

            objSysPass.permeate_stream.CalcGasEquilibrium(cWater.CalEquilibrium.calCOO, numRows, strProject_Name, gdblTraceCarbonate, gdblTraceBicarbonate)
            objSysPass.Concentrate_Stream.CalcGasEquilibrium(cWater.CalEquilibrium.calCOO, numRows, strProject_Name, gdblTraceCarbonate, gdblTraceBicarbonate)
            ' The pass feed is balanced with CalBalanceIonConc, not CalBalancedConc, and it gets
            ' no saturation or LSI step.
            objSysPass.feed_stream.CalBalanceIonConc(mstrBalCatIon, mstrBalAnion, "frmMain:RunCalcs")
            objSysPass.feed_stream.CalcGasEquilibrium(cWater.CalEquilibrium.calCOO, numRows, strProject_Name, gdblTraceCarbonate, gdblTraceBicarbonate)
            ' TDS is set to zero on this pass's streams; the loop below does the same at the
            ' system, stage, vessel and element levels.
            objSysPass.feed_stream.TDS.Value = 0                                                'Clear tds
            objSysPass.permeate_stream.TDS.Value = 0
            objSysPass.Concentrate_Stream.TDS.Value = 0
            objSysPass = Nothing

            'Need to run chkGuidline here to assign design guidline messages because these messages were designed to assign to passes, at lease for now.
            chkGuidline(oProject.Item(nCurrentCase).RO_System.Passes(jj), oProject.Item(nCurrentCase).SmallCommercial)

            oProject.Item(nCurrentCase).WaterFed.TDS.Value = 0

            ' Only stage 1 has its feed rebalanced and re-equilibrated. Only PressureVessels(1)
            ' and its elements have TDS cleared in each stage.
            For iStg = 1 To oProject.Item(nCurrentCase).RO_System.Passes(jj).Stages.Count
                If iStg = 1 Then
                    oProject.Item(nCurrentCase).RO_System.Passes(jj).Stages(iStg).feed_stream.CalBalanceIonConc(mstrBalCatIon, mstrBalAnion, "frmMain:RunCalcs")
                    oProject.Item(nCurrentCase).RO_System.Passes(jj).Stages(iStg).feed_stream.CalcGasEquilibrium(cWater.CalEquilibrium.calCOO, numRows, strProject_Name, gdblTraceCarbonate, gdblTraceBicarbonate)
                End If
                oProject.Item(nCurrentCase).RO_System.feed_stream.TDS.Value = 0
                oProject.Item(nCurrentCase).RO_System.Concentrate_Stream.TDS.Value = 0
                oProject.Item(nCurrentCase).RO_System.permeate_stream.TDS.Value = 0

                oProject.Item(nCurrentCase).RO_System.Passes(jj).feed_stream.TDS.Value = 0
                oProject.Item(nCurrentCase).RO_System.Passes(jj).Concentrate_Stream.TDS.Value = 0
                oProject.Item(nCurrentCase).RO_System.Passes(jj).permeate_stream.TDS.Value = 0

                oProject.Item(nCurrentCase).RO_System.Passes(jj).Stages(iStg).feed_stream.TDS.Value = 0
                oProject.Item(nCurrentCase).RO_System.Passes(jj).Stages(iStg).Concentrate_Stream.TDS.Value = 0
                oProject.Item(nCurrentCase).RO_System.Passes(jj).Stages(iStg).permeate_stream.TDS.Value = 0

                oProject.Item(nCurrentCase).RO_System.Passes(jj).Stages(iStg).PressureVessels(1).feed_stream.TDS.Value = 0
                oProject.Item(nCurrentCase).RO_System.Passes(jj).Stages(iStg).PressureVessels(1).permeate_stream.TDS.Value = 0
                oProject.Item(nCurrentCase).RO_System.Passes(jj).Stages(iStg).PressureVessels(1).Concentrate_Stream.TDS.Value = 0

                For iEle = 1 To oProject.Item(nCurrentCase).RO_System.Passes(jj).Stages(iStg).PressureVessels(1).Elements.Count
                    oProject.Item(nCurrentCase).RO_System.Passes(jj).Stages(iStg).PressureVessels(1).Elements(iEle).feed_stream.TDS.Value = 0
                    oProject.Item(nCurrentCase).RO_System.Passes(jj).Stages(iStg).PressureVessels(1).Elements(iEle).permeate_stream.TDS.Value = 0
                    oProject.Item(nCurrentCase).RO_System.Passes(jj).Stages(iStg).PressureVessels(1).Elements(iEle).Concentrate_Stream.TDS.Value = 0
                Next iEle
            Next iStg

            ' The pass whose PassNum equals the pass count supplies the system's equilibrium CO2.
            ' For example, with two passes the values come from the pass numbered 2.
            If oProject.Item(nCurrentCase).RO_System.Passes(jj).PassNum = oProject.Item(nCurrentCase).RO_System.Passes.Count Then
                oProject.Item(nCurrentCase).RO_System.Concentrate_Stream.Equi_CO2 = oProject.Item(nCurrentCase).RO_System.Passes(jj).Concentrate_Stream.Equi_CO2
                oProject.Item(nCurrentCase).RO_System.permeate_stream.Equi_CO2 = oProject.Item(nCurrentCase).RO_System.Passes(jj).permeate_stream.Equi_CO2
            End If
        Next jj

        strProject_Name = CStr(Date.Today)

        ' The report prefix is the trimmed project name cut to 50 characters. For example, "
        ' Plant A  " with ItemNum 3 gives "Plant A03", which becomes "Plant A03Detail.html".
        If Len(Trim(oProject.Proj_Name)) > 50 Then
            strRptFileNamePrefix = Microsoft.VisualBasic.Left(Trim(oProject.Proj_Name), 50)
        Else
            strRptFileNamePrefix = Trim(oProject.Proj_Name)
        End If
        ' The folder is either the default folder or the current target folder, chosen by the
        ' global bSaveOutputFilesInDefaultFolder.
        If bSaveOutputFilesInDefaultFolder Then
            sRptResultsFile = sDefaultFolder & "\" & strRptFileNamePrefix & Format(oProject.Item(nCurrentCase).ItemNum, "00")
        Else
            sRptResultsFile = sCurrentTargetFolder & "\" & strRptFileNamePrefix & Format(oProject.Item(nCurrentCase).ItemNum, "00")
        End If
        PrintLine(LogFile, "Output written to " & sRptResultsFile)

        ' The raw engine XML is written to a fixed file in the startup folder, so each run
        ' replaces the previous one.
        XMLResultDoc.Save(System.Windows.Forms.Application.StartupPath & "\ROSAResults.xml")


        oReport = New cReport()
        ' This header string is passed both to GenResults and to each CreateReport call.
        sContent = "ROSA v" & sVersion & " ConfigDB " & sConfigDB

        ' GenResults fills XMLSaveDoc; both reports below are transformed from that document, not
        ' from XMLResultDoc.
        oReport.GenResults(oProject, nCurrentCase, sContent, XMLSaveDoc)
        ' The registry language picks the suffix for the stylesheet and report. For example,
        ' "zh-CN" gives "ZH" and the stylesheet "ROSADetailedZH.xslt".
        strReportLanguageCode = clsAppRegistry.GetReportLanguage()
        If strReportLanguageCode = "en-US" Then
            strReportExt = "EN"
        End If
        If strReportLanguageCode = "zh-CN" Then
            strReportExt = "ZH"
        End If
        If strReportLanguageCode = "es" Then
            strReportExt = "ES"
        End If

        oReport.CreateReport(XMLSaveDoc, sRptResultsFile & "Detail.html", sContent, "ROSADetailed" & strReportExt & ".xslt", strReportExt)

        oReport.CreateReport(XMLSaveDoc, sRptResultsFile & "Overview.html", sContent, "ROSAOverview" & strReportExt & ".xslt", strReportExt)
        ' ResultFileName stores the path prefix without a suffix; the overview name adds
        ' "Overview" but no extension.
        oProject.Item(nCurrentCase).ResultFileName = sRptResultsFile
        oProject.Item(nCurrentCase).ResultOverviewFileName = sRptResultsFile & "Overview"

        s1 = sRptResultsFile & "Detail.html"
        s2 = sRptResultsFile & "Overview.html"
        ' Flags the project as changed, since the run has written results into the case.
        gblnDataChanged = True

        RunCalcs = True
        Exit Function
Err_Handler:
        ' Any runtime error in the routine lands here, is logged with the module tag, and makes
        ' the result False; reports may be partly written.
        EH.LogError(Err(), sMod)
        RunCalcs = False
    End Function

    ''' <summary>
    ''' Returns True when, in any stage whose first vessel holds elements, the first element's
    ''' membrane has an H3BO3 or H2BO3 entry of zero in its Ca, Mg or Na B-value list. For example,
    ''' a single Na entry for H3BO3 with Qty 0 is enough.
    ''' </summary>
    Private Function ChkBVal4Boron(ByRef o As ROSA61.cROSASys) As Boolean
        On Error GoTo Err_Handler
        Dim oCebehere As Boolean
        Dim strI As Short
        Dim j As Short
        Dim i As Short
        Dim iStgMx As Short
        Dim ijMax As Short
        Dim oEle As ROSA61.cElement

        oCebehere = False
        For j = 1 To o.Passes.Count()
            ijMax = o.Passes.Item(j).Stages.Count
            For strI = 1 To ijMax
                If o.Passes(j).Stages(strI).PressureVessels(1).Elements.Count > 0 Then
                    oEle = o.Passes.Item(j).Stages(strI).PressureVessels(1).Elements.Item(1)  ' Check RO Membranes in the pseudo stage [1].
                    ' The Mg and Na lists are indexed with the same i, so they are expected to
                    ' hold at least as many entries as the Ca list.
                    iStgMx = oEle.Membrane.B_value_Ca_stream.Count
                    For i = 1 To iStgMx
                        If (oEle.Membrane.B_value_Ca_stream(i).Component.C_Name = "H3BO3" Or oEle.Membrane.B_value_Ca_stream(i).Component.C_Name = "H2BO3") _
                            And oEle.Membrane.B_value_Ca_stream(i).Qty.Value = 0 Then
                            oCebehere = True
                        End If
                        If (oEle.Membrane.B_value_Mg_stream(i).Component.C_Name = "H3BO3" Or oEle.Membrane.B_value_Mg_stream(i).Component.C_Name = "H2BO3") _
                        And oEle.Membrane.B_value_Mg_stream(i).Qty.Value = 0 Then
                            oCebehere = True
                        End If
                        If (oEle.Membrane.B_value_Na_stream(i).Component.C_Name = "H3BO3" Or oEle.Membrane.B_value_Na_stream(i).Component.C_Name = "H2BO3") _
                        And oEle.Membrane.B_value_Na_stream(i).Qty.Value = 0 Then
                            oCebehere = True
                        End If
                    Next i
                End If
            Next strI
        Next j
        Return oCebehere
' After an error, the function logs it and returns its default False, so boron is then kept in the
' calculation.
Err_Handler:
        EH.LogError(Err(), "clsRunCalcs:ChkBVal4Boron")
    End Function

    ''' <summary>
    ''' Removes boron from a water by zeroing the concentration, equivalent concentration and
    ''' balance concentration of both boron solutes. When blnFed is True and boron is present, it
    ''' also shows a notice first.
    ''' </summary>
    Private Sub ResetBoronConc(ByRef o As ROSA61.cWater, ByVal blnFed As Boolean, ByVal rm As System.Resources.ResourceManager)
        On Error GoTo Err_Handler
        Dim boronMessageBody As String
        Dim boronMessageTitle As String
        Dim intIndex As Short
        Dim intIndex2 As Short

        ' A Nothing water is left alone, with no message and no change.
        If o Is Nothing = False Then
            intIndex = o.fdSoluteIndex("H3BO3")
            intIndex2 = o.fdSoluteIndex("H2BO3")
            ' AndAlso skips the concentration sum when blnFed is False, so the adjusted feed never
            ' triggers the notice.
            If blnFed AndAlso (o.Impurities.Item(intIndex).Concentration.Value + o.Impurities.Item(intIndex2).Concentration.Value) > 0 Then
                ' Only the zh-CN culture reads its text from rm; every other culture gets the
                ' fixed English text.
                If System.Globalization.CultureInfo.CurrentCulture.Name = "zh-CN" Then
                    boronMessageTitle = rm.GetString("BoronTitle")
                    boronMessageBody = rm.GetString("BoronMsg")
                Else
                    boronMessageTitle = "Boron Notification"
                    boronMessageBody = "Relevant technical data is not yet available for removal of "
                    boronMessageBody = boronMessageBody + "boron with one of the membranes specified in your design."
                    boronMessageBody = boronMessageBody + ControlChars.CrLf + "Boron is thus ignored in the calculation that follows."
                End If
                System.Windows.Forms.MessageBox.Show(boronMessageBody, boronMessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' Zeroing happens whether or not the notice was shown, so a feed with no boron is
            ' still cleared.
            o.Impurities.Item(intIndex).Concentration.Value = 0
            o.Impurities.Item(intIndex).Equiv_Conc.Value = 0
            o.Impurities.Item(intIndex).Balance_Conc.Value = 0
            o.Impurities.Item(intIndex2).Concentration.Value = 0
            o.Impurities.Item(intIndex2).Equiv_Conc.Value = 0
            o.Impurities.Item(intIndex2).Balance_Conc.Value = 0
        End If
        Exit Sub
Err_Handler:
        EH.LogError(Err(), "clsRunCalcs:ResetBoronConc")
    End Sub

    ''' <summary>
    ''' Replaces each listed punctuation character with an underscore and leaves all other
    ''' characters, including spaces, unchanged. For example, "A&amp;B/C?" becomes "A_B_C_".
    ''' </summary>
    Private Function HTMLFile(ByVal sEntry As String) As String
        'Remove additional HTML Destroying characters
        sEntry = Replace(sEntry, "`", "_")
        sEntry = Replace(sEntry, "~", "_")

        sEntry = Replace(sEntry, "<", "_")
        sEntry = Replace(sEntry, ">", "_")
        sEntry = Replace(sEntry, "&", "_")
        sEntry = Replace(sEntry, "@", "_")
        sEntry = Replace(sEntry, "=", "_")
        sEntry = Replace(sEntry, "+", "_")
        sEntry = Replace(sEntry, "|", "_")
        sEntry = Replace(sEntry, "\", "_")
        sEntry = Replace(sEntry, "/", "_")
        sEntry = Replace(sEntry, "?", "_")
        sEntry = Replace(sEntry, ",", "_")
        sEntry = Replace(sEntry, "%", "_")
        HTMLFile = sEntry
    End Function
End Class
