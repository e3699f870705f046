Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Color
Imports System.Convert
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel


Partial Module RosaMain


#Region "Unitset Declaration."
#End Region

#Region "International Unitset Declaration."
#End Region

#Region "ROSA Parameters"
#End Region

#Region "Water Analysis"

#End Region
#Region "RO Membrane Configuration"
#End Region

#Region "RO Pump/System Information"
#End Region

#Region "3. Other Parameters"

#End Region

#Region "4. Membrane Transport Coefficients"

#End Region

#Region "Build Design Goals"

#End Region

#Region "PQ Calculator"

#End Region

#Region "Pool structure to define the PQ curve parameters for an element"

    
#End Region

#Region "Add Water to Collection"

    ''' <summary>
    ''' Builds one new case from the imported globals and adds it to oProj. Returns True on success,
    ''' and False when element product data is missing or any error occurs. blnNewProj selects the
    ''' defaults for user, date and pressure drop. blnChangeUnit decides whether the project unit
    ''' set and unit names are overwritten.
    ''' </summary>
    Function AssignVariables2Object(ByRef oProj As cROSAProject, ByVal blnNewProj As Boolean, Optional ByVal blnChangeUnit As Boolean = True) As Boolean
        On Error GoTo ErrorHandler
        Dim intN As Short, intL As Short, intJ As Short, intM As Short, intNE As Short
        Dim itx As Short, itxt As Short, intAarea As Short
        Dim intCon As Short, itds As Short, intPass As Short, intElement As Short, intEmpty As Short
        Dim objItem As New cROSAProjItem
        Dim objPV As cPV, objStage As cStage, objPass As cSystemPass, objElement As cElement
        Dim objStream As cWater, outstring As String, errMsg As String
        Dim strArea As String, strpUnit As String, strMv As String
        Dim strTemp As String, strFlow As String
        Dim vTds As Double
        Dim vTotalS As Double, vConclevel As Single
        Dim sHardnessName As String
        Dim intErrCode As Integer
        Dim strHCO3 As String

        ' A new pass, stage, vessel and element object is created in the loops below for each one
        ' added.

        'load the impurity data of each stream
        ' Each stream gets the impurity list from the config database before any value is written
        ' into it.
        goRosa.GetWaterImpurityDataXML(objItem.RO_System.feed_stream, goConfigDB)
        goRosa.GetWaterImpurityDataXML(objItem.RO_System.Concentrate_Stream, goConfigDB)
        goRosa.GetWaterImpurityDataXML(objItem.RO_System.permeate_stream, goConfigDB)

        goRosa.GetWaterImpurityDataXML(objItem.WaterFed, goConfigDB)
        goRosa.GetWaterImpurityDataXML(objItem.Fed_Adjusted, goConfigDB)
        goRosa.GetWaterImpurityDataXML(objItem.Fed_Rejected, goConfigDB)


        intL = 0
        sHardnessName = "mg/l"
        strHCO3 = "Celsius"
        strArea = "gfd/psig"
        strMv = "gfd"

        ' A unit set of 0 is taken as 1.
        If gintUnitSet = 0 Then gintUnitSet = 1   '1 for US for initializing the unit set version.
        If blnNewProj = False Then ' this is different from blncheck value
            If blnChangeUnit = True Then oProj.Unit.ID = gintUnitSet 'cState.nUnitIndex 
            ' Existing projects pick ft2 or M2 by gintMetric, while new projects always use ft2.
            If gintMetric = 0 Then
                strTemp = "ft2"
            Else
                strTemp = "M2"
            End If
            oProj.Analyzer.PersonName = gstrRodUserName
            oProj.Proj_Name = gstrPreparedFor
            InspectDateFormat(objItem.DateLastUpdated, gstrPreparedDate)
            oProj.Analyzer.Company = gstrRODCompanyName
        Else '03/03/2006 incase if the sizing could not read any data, the variables were not assigned the values.
            If blnChangeUnit = True Then oProj.Unit.ID = gintUnitSet ' cState.nUnitIndex 
            'Initialize key project elements for a new sizing project; Later on the code will change data values based on the output of the sizing software.
            oProj.Analyzer.Company = gstrCompanyName
            objItem.DateLastUpdated = Today
            oProj.Analyzer.PersonName = gstrUserName
            strTemp = "ft2"
            objItem.SmallCommercial = 0
            objItem.RO_System.EnablePWTdP = True
        End If
        'assign default balance chem from RODi.
        If objItem.Balance_Chem.ID = 0 Or objItem.Balance_Chem.ID <> gintBalanceChemID Then
            objItem.Balance_Chem.ID = gintBalanceChemID
        End If
        objItem.Balance_Chem.RName = goRosa.GetDescName(goBanChems, CShort(objItem.Balance_Chem.ID))


        '02/28/05 this value should be assigned regardless of new project or not.
        If blnChangeUnit = True Then oProj.Unit.ID = cState.nUnitIndex 'Changed to ChangeUnit from blnNewProj on 11/1/2013
        ' When blnChangeUnit is True, the ID set above from gintUnitSet is replaced with
        ' cState.nUnitIndex. Otherwise the project's own ID stays.
        oProj.Unit.RName = goRosa.GetDescName(goUnitSets, CShort(oProj.Unit.ID))

        '10/11/06 moved up from line 27. This will overwrite the value set from the projFile 
        '(which is fixed for old projects while 0, the default value, for new projects)
        oProj.Flow_Unit_Idx = FlowIdxOnUnitSet(oProj.Unit.ID)
        oProj.Press_Unit_Idx = PressureIdxOnUnitSet(oProj.Unit.ID)
        oProj.Temperature_Unit = cState.nTemperatureUnitIndex
        '12/29/2009
        strFlow = getUnitDesc(oProj.Flow_Unit_Idx, goFlowUnit)
        strpUnit = getUnitDesc(oProj.Press_Unit_Idx, goPUnit)
        ' The unit names are stored on the project only when blnChangeUnit is True, but strFlow
        ' and strpUnit label the streams below in either case.
        If blnChangeUnit = True Then
            oProj.sPressUnit = strpUnit
            oProj.sFlowUnit = strFlow
        End If

        intCon = priGetUnitIdx(sHardnessName, goConcUnit)
        intAarea = priGetUnitIdx(strTemp, goAreaUnit)
        itx = priGetUnitIdx(strArea, goAVUnit)
        itxt = priGetUnitIdx(strMv, goBVUnit)

        ' Temperature order: gvarFeedtemp, then the first per-feed temperature, then 25.
        If IsDBNull(gvarFeedtemp) = False Then
            objItem.WaterFed.Temperature.Value = gvarFeedtemp
        ElseIf IsDBNull(gvarMFfeedtemp(0)) = False Then
            objItem.WaterFed.Temperature.Value = gvarMFfeedtemp(0)
        Else
            objItem.WaterFed.Temperature.Value = 25
        End If

        '02/21/06 Below 3 lines should be moved upward if new proj or not otherwise if WDP imports the project file, 
        'the unit index for temp is forced as F instead of C.
        If oProj.Temperature_Unit = 1 Then cState.sTemperatureUnit = "°C"
        ' The temperature chosen above is in °C. Unit index 2 shows it in °F, so 25 °C becomes
        ' 77 °F, and cState.dTemperature then takes that value.
        If oProj.Temperature_Unit = 2 Then objItem.WaterFed.Temperature.Value = goRosa.ConvertUnit(2, cROSAMain.QtyType.TemperatureUnit, objItem.WaterFed.Temperature.Value, 1, "modRosaMain:AssignVariables2Object") : cState.sTemperatureUnit = "°F"
        cState.dTemperature = objItem.WaterFed.Temperature.Value

        objItem.WaterFed.Temperature.Unit_Index = oProj.Temperature_Unit
        objItem.WaterFed.Temperature.Unit = getUnitDesc(oProj.Temperature_Unit, goTempUnit)

        objItem.WaterFed.TDS.Unit = sHardnessName
        objItem.WaterFed.TDS.Unit_Index = intCon
        objItem.WaterFed.Pressure.Unit_Index = oProj.Press_Unit_Idx
        objItem.WaterFed.Pressure.Unit = strpUnit 'Pressure unit already set
        objItem.WaterFed.Flow.Value = gvarFeedGPM(1)
        objItem.WaterFed.Flow.Unit = strFlow
        objItem.WaterFed.Flow.Unit_Index = oProj.Flow_Unit_Idx
        'Added 4/17/18 to start water type data structure
        objItem.WaterFed.WaterType_ID = 1              '1 = Surface Water
        objItem.WaterFed.Water_Type = goRosa.GetDescName(goWaterType, objItem.WaterFed.ID)
        objItem.RO_System.feed_stream.WaterType_ID = 1 '1 = Surface Water
        objItem.RO_System.feed_stream.Water_Type = objItem.WaterFed.Water_Type

        'acid type
        If gintScaleUseHCl <> 0 Then
            ' HCl is used whenever gintScaleUseHCl is nonzero. For an existing project with a
            ' numeric gvarSulfAcid, H2SO4 is used when it is positive and NaOH when it is zero or
            ' negative. H2SO4 covers all other cases, so the name is never left empty.
            objItem.Dosing_Chem.RName = "HCl"
        ElseIf blnNewProj = False And IsNumeric(gvarSulfAcid) Then
            If gvarSulfAcid > 0 Then
                objItem.Dosing_Chem.RName = "H2SO4"
            Else
                objItem.Dosing_Chem.RName = "NaOH"
            End If
        Else
            objItem.Dosing_Chem.RName = "H2SO4" ' to avoid errors found it not Null if move this code block from line 417 or similar from crash
        End If
        If IsDBNull(gvarAcidAdd) = False Then objItem.AcidAdded.Value = gvarAcidAdd

        'increment case counter
        objItem.ItemNum = oProj.GetMaxCaseNum() + 1
        objItem.RO_System.ID = 1
        objItem.RO_System.SName = "User System"

        'assign feed water quality data
        For intN = LBound(gstrJon) To UBound(gstrJon)
            If Trim(gstrJon(intN)) > "" Then
                itds = objItem.WaterFed.fdSoluteIndex(gstrJon(intN))

                ' Ion names that are blank or not found in the impurity list are skipped, and
                ' vTotalS sums only the accepted concentrations.
                If itds > 0 And itds <= objItem.WaterFed.Impurities.Count Then
                    objItem.WaterFed.Impurities(itds).Equiv_Conc.Unit = sHardnessName
                    objItem.WaterFed.Impurities(itds).Equiv_Conc.Unit_Index = intCon
                    objItem.WaterFed.Impurities(itds).Equiv_Conc.Value = gvarFeedEKV(intN, 0)
                    objItem.WaterFed.Impurities(itds).Concentration.Value = gvarFeedCon(intN)
                    vTotalS = vTotalS + gvarFeedCon(intN)
                End If
            End If
        Next intN
        '4/2024 set default PH to 7.6
        If IsDBNull(gvarPHfeed) Then
            ' A missing or non-positive feed pH becomes 7.6. A non-null value that is not numeric
            ' is left as it is and is not copied into WaterFed below.
            gvarPHfeed = 7.6
        ElseIf IsNumeric(gvarPHfeed) Then
            If gvarPHfeed <= 0 Then gvarPHfeed = 7.6
        End If
        With objItem.WaterFed
            If IsDBNull(gvarPHfeed) = False And IsNumeric(gvarPHfeed) Then .pH = gvarPHfeed
            If IsDBNull(gvarLSIFeed) = False And IsNumeric(gvarLSIFeed) Then .Lsi = gvarLSIFeed
            If IsDBNull(gvarIsFeed) = False And IsNumeric(gvarIsFeed) Then .IonStrength = gvarIsFeed

            intM = .fdSoluteIndex("HCO3")
            If IsDBNull(gvarBicFeed) = False And IsNumeric(gvarBicFeed) Then .Impurities(intM).Concentration.Value = gvarBicFeed
            If IsDBNull(gvarCooFeed) = False And IsNumeric(gvarCooFeed) Then
                ' 44 is the molar mass of CO2 in g/mol, so an input of 22 gives an Equi_CO2 of
                ' 0.5.
                .Equi_CO2 = gvarCooFeed / 44 'user provide data
            End If
            intM = .fdSoluteIndex("CO3")
            If IsDBNull(gvarCo3Feed) = False And IsNumeric(gvarCo3Feed) Then .Impurities(intM).Concentration.Value = gvarCo3Feed
            intM = .fdSoluteIndex("Ba")
            If IsDBNull(gvarBaFeed) = False And IsNumeric(gvarBaFeed) Then
                .Impurities(intM).Concentration.Value = gvarBaFeed
            Else
                ' Ba and Ca are reset to 0 when missing, while HCO3, CO3, Sr, F, SiO2 and SO4 keep
                ' whatever the ion loop above assigned.
                .Impurities(intM).Concentration.Value = 0
            End If
            intM = .fdSoluteIndex("Ca")
            If IsDBNull(gvarCaFeed) = False And IsNumeric(gvarCaFeed) Then
                .Impurities(intM).Concentration.Value = gvarCaFeed
            Else
                .Impurities(intM).Concentration.Value = 0
            End If
            intM = .fdSoluteIndex("Sr")
            If IsDBNull(gvarSrFeed) = False And IsNumeric(gvarSrFeed) Then .Impurities(intM).Concentration.Value = gvarSrFeed
            intM = .fdSoluteIndex("F")
            If IsDBNull(gvarFFeed) = False And IsNumeric(gvarFFeed) Then .Impurities(intM).Concentration.Value = gvarFFeed
            'should we import SiO3 instead of SiO2 in rosa
            intM = .fdSoluteIndex("SiO2")
            If IsDBNull(gvarSiO2Feed) = False And IsNumeric(gvarSiO2Feed) Then .Impurities(intM).Concentration.Value = gvarSiO2Feed
            intM = .fdSoluteIndex("SO4")
            If IsDBNull(gvarSulFeed) = False And IsNumeric(gvarSulFeed) Then .Impurities(intM).Concentration.Value = gvarSulFeed

            ' Runs after every ion assignment above so the Na/Cl balance reflects all of them.
            .CalBalancedConc(cWater.CalBase.IonicConc, "Na", "Cl") '11/11/2008
        End With

        'Test to see why error before release version.
        objItem.SpareSalts = goSpareSalts        '03/26/2010
        AssignSaturationData(objItem.WaterFed)

        'Calculate CO3 and HCO3 Equilibrium after assigning Alk if Alk is double.
        objItem.WaterFed.CalcGasEquilibrium(cWater.CalEquilibrium.calCO3, intErrCode, errMsg, gdblTraceCarbonate, gdblTraceBicarbonate)
        ' A nonzero code from the equilibrium calculation is raised as an error, which jumps to
        ' ErrorHandler. The case is then not added and False is returned.
        If intErrCode <> 0 Then Err.Raise(intErrCode, "Calculating CO3 Equilibrium", errMsg, Nothing, Nothing)
        'get unit type variables from project file 
        'assign mf case water quality data
        For intN = LBound(gintMFWaType) To UBound(gintMFWaType)
            If gvarMaxFd = 1 And intN > 0 Then Exit For 'this was added to prevent from runing percentage cases.
            '03/15/2006
            If intN > 1 Then
                ' Feed 0 is always read, and feed 1 only when gvarMaxFd is not 1. At feed 2 this
                ' message is shown and the loop stops.
                outstring = "The file contains multiple feeds. This program only reads"
                outstring = outstring + " the first feed and you need to add additional feeds after loading the data."

                MsgBox(outstring, 0, "Multiple Feeds in Files Are Not Imported")
                Exit For
            End If

            objStream = New cWater("modRosaMain:AssignVariables2Object")
            objStream.FeedNum = intN + 1
            objStream.WaterType_ID = priConvWatype(gintMFWaType(intN))
            objStream.Water_Type = goRosa.GetDescName(goWaterType, objStream.WaterType_ID)
            ' The per-feed water type replaces the surface water default on WaterFed and on the
            ' system feed stream.
            objItem.WaterFed.WaterType_ID = objStream.WaterType_ID
            objItem.WaterFed.Water_Type = objStream.Water_Type
            objItem.RO_System.feed_stream.WaterType_ID = objStream.WaterType_ID
            objItem.RO_System.feed_stream.Water_Type = objStream.Water_Type

            ' Feed pH order: a gvarPHfeed that is positive and not the 7.6 default set above wins,
            ' then a positive per-feed pH, else 7.6. A feed pH given as exactly 7.6 is treated
            ' like a missing one.
            If IsDBNull(gvarMFphfeed(intN)) = False And IsNumeric(gvarPHfeed) = True Then
                If gvarPHfeed > 0 And gvarPHfeed <> 7.6 Then
                    objStream.pH = gvarPHfeed
                ElseIf IsNumeric(gvarMFphfeed(intN)) = True Then
                    If gvarMFphfeed(intN) > 0 Then
                        objStream.pH = gvarMFphfeed(intN)
                    Else
                        objStream.pH = 7.6
                    End If
                Else
                    objStream.pH = 7.6
                End If
            Else
                If IsNumeric(gvarPHfeed) = True Then
                    If gvarPHfeed > 0 Then
                        objStream.pH = gvarPHfeed
                    Else
                        objStream.pH = 7.6
                    End If
                Else
                    objStream.pH = 7.6
                End If
            End If
            objStream.Temperature.Value = objItem.WaterFed.Temperature.Value
            ' Feeding_Fraction is 1, so vTds is the plain sum of the feed TDS values.
            objStream.Feeding_Fraction = 1

            If IsDBNull(gvarFeedTDS(intN)) = False And IsNumeric(gvarFeedTDS(intN)) = True Then
                objStream.TDS.Value = gvarFeedTDS(intN)
                vTds = vTds + gvarFeedTDS(intN) * objStream.Feeding_Fraction
            End If
            If IsDBNull(gvarFeedGPM(intN)) = False Then objStream.Flow.Value = gvarFeedGPM(intN) * objStream.Feeding_Fraction
            goRosa.GetWaterImpurityDataXML(objStream, goConfigDB)

            '11/05/2007 rewrite code so to use the data read from the state.dat file first, if not use the default values
            '11/09/2007 to assign conc value to cases other than feed 1

            For intJ = LBound(gstrJon) To UBound(gstrJon)
                If Trim(gstrJon(intJ)) > "" Then
                    itds = objStream.fdSoluteIndex(gstrJon(intJ))
                    If itds > 0 And itds <= objStream.Impurities.Count Then
                        objStream.Impurities(itds).Equiv_Conc.Unit = sHardnessName
                        objStream.Impurities(itds).Equiv_Conc.Unit_Index = intCon

                        If IsDBNull(gvarFeedEKV(intJ, intN)) = False Then objStream.Impurities(itds).Equiv_Conc.Value = gvarFeedEKV(intJ, intN)
                        If IsDBNull(gvarFeedC(intJ, intN)) = False Then objStream.Impurities(itds).Concentration.Value = gvarFeedC(intJ, intN)
                        ' vConclevel is never reset between feeds, so it sums the concentrations
                        ' of every feed read so far and decides whether the equilibrium is
                        ' calculated.
                        If IsDBNull(gvarFeedC(intJ, intN)) = False Then vConclevel = vConclevel + gvarFeedC(intJ, intN)

                    End If
                End If
            Next intJ
            objStream.CalBalancedConc(cWater.CalBase.IonicConc, "Na", "Cl") '11/11/2008
            If vConclevel > 0 Then
                objStream.CalcGasEquilibrium(cWater.CalEquilibrium.calCO3, intErrCode, errMsg, gdblTraceCarbonate, gdblTraceBicarbonate)
            End If
            If intErrCode <> 0 Then Err.Raise(intErrCode, "Calculating CO3 Equilibrium", errMsg, Nothing, Nothing)
            ' Feeds are keyed by FeedNum, which is the feed index plus 1.
            objItem.WaterFeeds.Add(objStream, CStr(objStream.FeedNum))
        Next intN
        '3/8/2020 - decided that we should always set the mf data in all relevant cases.
        objItem.SmallCommercial = SmallCommSys(gintMFWaType(0))
        ' EnterIons is True only when some per-feed concentration was imported.
        objItem.EnterIons = CBool(vConclevel > 0)

        If objItem.EnterIons = False Then
            If objItem.WaterFed.pH = 0 Then objItem.WaterFed.pH = objItem.WaterFeeds(1).pH
            If vTds <= 0 Then
                '5/22/2024 probably a bug
                If IsDBNull(gvarTDSSum) = False And IsNumeric(gvarTDSSum) Then
                    objItem.WaterFed.TDS.Value = gvarTDSSum
                Else
                    objItem.WaterFed.TDS.Value = vTds
                End If
            End If
        End If
        objItem.WaterFed.TDS.Value = vTds '5/22/2024
        ' If ions came only from the per-feed arrays, the case water is built as a mixture of the
        ' feeds. If they came only from gvarFeedCon, WaterFed is copied into feed 1. When both or
        ' neither were given, neither step runs.
        If vTotalS = 0 And vConclevel > 0 Then ' This enables restoring gases in CalWaterMixrure, (gas was not sent out in feed and gas was not able to be restored in Cp case
            objItem.CalWaterMixture("AssignVariables2Object")
        ElseIf vConclevel = 0 And vTotalS > 0 Then '10/16/06 When Cp= False
            priCpWaters(objItem.WaterFed, objItem.WaterFeeds(1))
        End If

        'Add Scaling value
        priAssignScalingData2Object(objItem)

        ' Per-pass arrays are read at the pass number, as GlobalInit fills them.
        For intPass = 1 To glngNumberOfPasses
            objPass = New cSystemPass
            goRosa.GetWaterImpurityDataXML(objPass.feed_stream, goConfigDB)
            goRosa.GetWaterImpurityDataXML(objPass.Concentrate_Stream, goConfigDB)
            goRosa.GetWaterImpurityDataXML(objPass.permeate_stream, goConfigDB)
            objPass.ID = intPass
            objPass.PassNum = intPass
            objPass.Pass_Name = "Pass " & CStr(intPass)
            objPass.feed_stream.TDS.Value = objItem.WaterFed.TDS.Value
            '1/10/19 for 2nd pass. feed TDS is based on feed TDS, not WaterType
            If intPass = 1 Then
                objPass.feed_stream.WaterType_ID = objItem.WaterFed.WaterType_ID
                objPass.feed_stream.Water_Type = objItem.WaterFed.Water_Type
            Else
                objPass.feed_stream.WaterType_ID = 1 '1 = Surface Water
                objPass.feed_stream.Water_Type = goRosa.GetDescName(goWaterType, 1)
            End If
            If IsDBNull(gvarAreaTot) = False Then objPass.TotalArea.Value = gvarAreaTot(intPass)
            objPass.TotalArea.Unit_Index = intAarea
            objPass.TotalArea.Unit = strTemp
            intEmpty = intPass
            ' Recovery is imported as a percentage, so 75 becomes 0.75.
            objPass.Recovery = gvarRecov(intEmpty) / 100
            ' The system feed and permeate flows are overwritten on each pass, so the values of
            ' the last pass are the ones kept.
            objItem.RO_System.feed_stream.Flow.Value = gvarFeedGPM(intEmpty)
            objPass.feed_stream.Flow.Value = gvarFeedGPM(intEmpty)
            objPass.feed_stream.TDS.Value = gvarFeedTDS(intEmpty)
            objPass.permeate_stream.Flow.Value = gvarPermFlow(intEmpty)

            ' Concentrate flow is feed minus permeate, e.g. 100 - 75 = 25 in the imported flow
            ' unit.
            objPass.Concentrate_Stream.Flow.Value = objPass.feed_stream.Flow.Value - objPass.permeate_stream.Flow.Value
            objItem.RO_System.permeate_stream.Flow.Value = gvarPermFlow(intEmpty)

            '10/19/06 the object.pass.pump.id refers to the array row counter
            objPass.Pump.ID = IIf(gintFeedPress(intPass) <> 0, intPass, 0)
            ' A missing or non-positive start pressure falls back to MIN_P.
            If IsDBNull(gvarPStart(intPass)) = False Then
                objPass.Pump.Pressure.Value = IIf(gvarPStart(intPass) > 0, gvarPStart(intPass), MIN_P)
            Else
                objPass.Pump.Pressure.Value = MIN_P
            End If
            objPass.Pump.Set_Point.Value = gvarPermFlow(intEmpty)
            '10/19/06 
            objPass.ExitPressure.ID = IIf(gintExitPress(intPass) = True, intPass, 0)
            ' The exit pressure value is always copied, but ExitPressure.ID holds the pass number
            ' only when gintExitPress is True for this pass and 0 otherwise. The pump ID above
            ' follows the same rule with gintFeedPress.
            objPass.ExitPressure.Value = gvarPout(intPass)
            '10/19/2009 To use net mf or not
            objPass.fouling_factor = IIf(gvarComPac(intEmpty) <= 1 And gvarComPac(intEmpty) > 0, gvarComPac(intEmpty), 1)

            For intN = 1 To gintNumArray(intPass)
                intL = intN 'add this line 4/15/2010
                objStage = New cStage
                objPV = New cPV
                goRosa.GetWaterImpurityDataXML(objPV.feed_stream, goConfigDB)
                goRosa.GetWaterImpurityDataXML(objPV.Concentrate_Stream, goConfigDB)
                goRosa.GetWaterImpurityDataXML(objPV.permeate_stream, goConfigDB)
                goRosa.GetWaterImpurityDataXML(objStage.feed_stream, goConfigDB)
                goRosa.GetWaterImpurityDataXML(objStage.Concentrate_Stream, goConfigDB)
                goRosa.GetWaterImpurityDataXML(objStage.permeate_stream, goConfigDB)
                goRosa.GetWaterImpurityDataXML(objStage.RecircleStream, goConfigDB)
                'objstage as cStage is set at the start of this loop; Now define stage ID
                objStage.ID = intL  'Modified 10/24/2007
                objStage.Stage_Name = "Stage " & CStr(intN)
                objStage.Num_PVs = gintTubes(intN, intPass)

                objPV.PV_Name = "Pressure Vessel"
                objStage.PressureVessels.Add(objPV, "1")

                'i hope 11/26/2014 will solve problem that the pv ID is not assigned.
                objStage.PressureVessels(1).ID = 1

                ' For a new project, the plumbing pressure drop of 5 in pressure unit 1 is
                ' converted into the project pressure unit. An existing project keeps 5 in unit 1.
                If blnNewProj = True Then
                    'add line
                    objStage.PressDropInPlumbing.Unit_Index = oProj.Press_Unit_Idx
                    If oProj.Press_Unit_Idx = 1 Then
                        objStage.PressDropInPlumbing.Value = 5
                    Else
                        objStage.PressDropInPlumbing.Value = goRosa.ConvertUnit(oProj.Press_Unit_Idx, cROSAMain.QtyType.PressureUnit, 5, 1, "modRosaMain:AssignVariables2Object")
                    End If
                Else
                    objStage.PressDropInPlumbing.Unit_Index = 1
                    objStage.PressDropInPlumbing.Value = 5
                End If

                For intNE = 1 To gintNumEle(intN, intPass)
                    intElement = intNE 'added 10/11/06
                    objElement = New cElement
                    goRosa.GetWaterImpurityDataXML(objElement.feed_stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(objElement.Concentrate_Stream, goConfigDB)
                    goRosa.GetWaterImpurityDataXML(objElement.permeate_stream, goConfigDB)
                    objElement.ID = intElement
                    objElement.ProdName = goElementProd(1).RName
                    objElement.Membrane.ID = CShort(gvarMemIndex(intN, intPass))
                    'added objElement.Membrane.A_value 10/17/02
                    objElement.Membrane.A_value.Unit = strArea
                    objElement.Membrane.A_value.Unit_Index = itx
                    objElement.Membrane.MType = gstrMemTypeCode(intN, intPass)

                    ' Only the first element of a stage loads product data from XML. Each later
                    ' element is copied from element 1 of vessel 1, so element 1 must already be
                    ' added to that vessel before element 2 is built.
                    If intElement = 1 Then
                        AssignElementDataXML(objElement)
                    Else
                        'objstage.pressurevessels(1).elements(1) holds the 1st element, the only one loaded from product data
                        CpElements("AssignVariables2Object", objStage.PressureVessels(1).Elements(1), objElement, True)
                    End If
                    '10/19/2009
                    If objPass.fouling_factor > 0 And (objPass.fouling_factor <> objElement.Membrane.fouling_factor) Then
                        ' The pass fouling factor is taken from gvarComPac only when it lies in
                        ' (0, 1] and is 1 otherwise. It replaces the element's own value whenever
                        ' the two differ.
                        objElement.Membrane.fouling_factor = objPass.fouling_factor
                    End If
                    ' An element with no type means no product data was found. Error 106 is logged
                    ' and False is returned directly, without passing through ErrorHandler, and no
                    ' case is added.
                    If Trim(objElement.Ele_Type) = "" Then
                        intErrCode = 106
                        PrintLine(LogFile, "modRosaMain:AssignVariables2Object: ERRORCODE_NO_PROD_DATA: " & objElement.ProdName)
                        Return False
                    End If

                    'if error is not raised in readprodfiledata subroutine.
                    objStage.PressureVessels(1).Elements.Add(objElement, CStr(intElement))
                    ' Num_Elements ends as the last element number, which is the element count for
                    ' this stage.
                    objStage.PressureVessels(1).Num_Elements = intElement
                Next intNE

                'This code segment needs to be modified if booster and backP in the same stage
                If gintBackP(intPass) = True And gintBooster(intPass) = True Then
                    ' When a pass has both back pressure and a booster, the stage value goes to
                    ' BackPressure and the booster pressure is not set from it.
                    If IsDBNull(gvarBoost(intN, intPass)) = False And IsNumeric(gvarBoost(intN, intPass)) = True Then
                        objStage.BackPressure.Value = gvarBoost(intN, intPass)
                    End If
                Else
                    'objstage is already defined with a stage ID defined (add 10/25/2007)
                    If IsDBNull(gvarBoost(intN, intPass)) = False And IsNumeric(gvarBoost(intN, intPass)) = True Then
                        objStage.BoosterPump.Pressure.Value = gvarBoost(intN, intPass)
                    End If
                End If
                If IsDBNull(gvarCircGPM(intN, intPass)) = False Then
                    If IsNumeric(gvarCircGPM(intN, intPass)) = True Then objStage.RecircleStream.Flow.Value = gvarCircGPM(intN, intPass)
                End If
                If IsDBNull(gvarCircRat(intN, intPass)) = False Then
                    If IsNumeric(gvarCircRat(intN, intPass)) = True Then objStage.RecircleRatio = gvarCircRat(intN, intPass)
                End If
                objStage.RecircleFrom = gintCircFrom(intN, intPass)
                ' Any stage that recirculates marks the whole pass with StageRecirc, and this
                ' function never clears the flag.
                If objStage.RecircleFrom > 0 Then
                    objPass.StageRecirc = True
                End If
                vTds = objStage.feed_stream.TDS.Value
                ' Stages are keyed by stage number.
                objPass.Stages.Add(objStage, CStr(intL))
            Next intN
            ' Side stream and concentrate ratio are read at the pass number, not at intPass - 1.
            objPass.SideStream = gvarSideGPM(objPass.PassNum)

            objPass.Conc_Ratio = gvarSideRatio(objPass.PassNum)


            objPass.RecircOption = gintRecircOption
            '10/01/2007
            objPass.CalcPumpSetPoint()

            'with up scale activity, it needs to store the pass data in a collection. 12/21/01 
            objItem.RO_System.Passes.Add(objPass, CStr(intPass))

        Next intPass
        'Error Assigning the values for recovery (Rejected Product and Mixed Permeate Flow incorrectly doubled) 03/30/2016

        objItem.RO_System.Recovery = CalcSystemRecovery(objItem.RO_System.Passes) / 100
        ' System recovery over all passes is a percentage turned into a fraction, and scaling uses
        ' the same value.
        objItem.ScalingRecovery = objItem.RO_System.Recovery

        goRosa.AssignStreamUnit2Proj(objItem, objItem.WaterFed)

        ' Only existing projects are converted: to unit set 3 when gintMetric is set, or to unit
        ' set 1 otherwise. The conversion is skipped when the project already uses that set, and
        ' new projects keep the imported values unchanged.
        If gintMetric And blnNewProj = False Then
            If oProj.Unit.ID <> 3 Then '3 = 'SI;m^3/hr;bar' metric unit
                goRosa.ReCalcProjOnConvUnit(objItem, 3, oProj.Flow_Unit_Idx, strFlow, cROSAMain.QtyType.flowunit, False)
                goRosa.ReCalcProjOnConvUnit(objItem, 3, oProj.Press_Unit_Idx, strpUnit, cROSAMain.QtyType.PressureUnit, False)
            End If
            'if the state.dat file is U.S. unit system, need to convert data to US system if objitem is in SI
        ElseIf Not gintMetric And blnNewProj = False Then '10/14/2009
            If oProj.Unit.ID <> 1 Then
                goRosa.ReCalcProjOnConvUnit(objItem, 1, oProj.Flow_Unit_Idx, strFlow, cROSAMain.QtyType.flowunit, False)
                goRosa.ReCalcProjOnConvUnit(objItem, 1, oProj.Press_Unit_Idx, strpUnit, cROSAMain.QtyType.PressureUnit, False)
            End If
        End If

        ' ItemNum, one above the highest case number, becomes the key of the new case.
        oProj.Add(objItem, CStr(objItem.ItemNum))
        oProj(CStr(objItem.ItemNum)).WaterFed.TDS.Value = objItem.WaterFed.TDS.Value
        Return True  ' for success

' Any runtime error, including the equilibrium errors raised above, ends here. It is logged and
' False is returned without adding the case.
ErrorHandler:
        AssignVariables2Object = False
        EH.LogError(Err, "modRosaMain:AssignVariables2Object")
    End Function
#End Region

End Module
