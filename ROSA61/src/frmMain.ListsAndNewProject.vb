Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Xml
Imports System.Array
Imports System.Math
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports DrawArrow
Imports C1.Win.C1TrueDBGrid
Imports VB = Microsoft.VisualBasic
Imports System.Globalization
Imports System.Xml.Serialization


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub GetRegistryInfo()
        On Error GoTo errHandler

        clsAppRegistry.GetUserValues(sName, sCompany, sDir, sUnitsID, sBalChem, sTemp, sReportLanguage)

        txtName.Text = sName
        txtCompany.Text = sCompany
        If IsNumeric(sUnitsID) Then
            ' The stored unit ID counts from 1 and the combo index from 0, so ID 2 selects item 1.
            ' This holds only while cboUnits lists goUnitSets in order with consecutive IDs. An
            ' out-of-range ID raises an error that skips the temperature setup below.
            cboUnits.SelectedIndex = CInt(sUnitsID) - 1
            cState.nUnitIndex = CShort(sUnitsID)
        End If
        cboBalChem.Text = sBalChem
        cboTempUnit.Text = sTemp
        lblDefaultDir.Text = cState.sDefaultFolder
        '--- Assign temperature unit
        If sTemp.Chars(0) = "C" Then
            ' Only the first character of the stored temperature unit is tested, and any value not
            ' starting with C means Fahrenheit. An empty value raises an error and skips the rest
            ' of this routine. nTemperatureUnitIndex counts from 1 (1 = °C, 2 = °F), while the
            ' combo index counts from 0.
            cboTempUnit.SelectedIndex = 0
            lblFeedTempUnit.Text = "°C"
            lblOpTempUnit.Text = "°C"
            lblScalingTempUnit.Text = "°C"
            lblSysTempUnit.Text = "°C"
            cState.nTemperatureUnitIndex = 1
            cState.sTemperatureUnit = "°C"
        Else
            cboTempUnit.SelectedIndex = 1
            lblFeedTempUnit.Text = "°F"
            lblOpTempUnit.Text = "°F"
            lblScalingTempUnit.Text = "°F"
            lblSysTempUnit.Text = "°F"
            cState.nTemperatureUnitIndex = 2
            cState.sTemperatureUnit = "°F"
        End If

        '--- If bSaveOutputFilesInSameAsInputFileFolder & bSaveOutputFilesInSpecifiedFolder are both false, then
        '    default to store output files in default folder.
        If Not cState.bSaveOutputFilesInSameAsInputFileFolder And _
        Not cState.bSaveOutputFilesInSpecifiedFolder Then
            cState.bSaveOutputFilesInDefaultFolder = True
        End If

        Exit Sub
errHandler:
        ' The error is logged and not rethrown; any assignments after the failing one are skipped.
        RosaMain.EH.LogError(Err, "frmMain:GetRegistryInfo")

    End Sub

    '------------------------------
    Private Sub FillWaterTypesXML()
        Dim i As Short
        Dim rowWater As DataRow
        Dim arF As New ArrayList
        Dim rowWaterTypes() As DataRow
        Dim Description, sValue As String
        Dim nWaterID As Short
        Dim Wtype As String

        '--- XML data is read only, so it is not possible to add records to the XML "database"
        '    therefore manual addition of water types will be saved to the registry
        RosaMain.WatersT = New clsWaterTypes
        For i = 1 To goWaterType.Count
            '--- Add Rows

            RosaMain.WatersT.AddRow( _
                goWaterType.Item(i).ID, _
                goWaterType.Item(i).RName, _
                goWaterType.Item(i).Descs(1))
        Next i

        ' The DataSource must be cleared before Items.Clear, because Windows Forms does not allow
        ' editing the items of a bound combo box.
        cboWater.DataSource = Nothing
        cboWater.Items.Clear()
        If oProject.Item(cState.nCurrentCase).SmallCommercial = 0 Then
            ' For small-commercial projects, only rows with sys_idx 1 are dropped. For other
            ' projects, only rows with sys_idx below 2 are listed.
            rowWaterTypes = RosaMain.WatersT.WatersTable.Select("sys_idx < 2")
        Else
            rowWaterTypes = RosaMain.WatersT.WatersTable.Select("sys_idx <> 1")
        End If

        '--- Try to select current water type for both languages
        nWaterID = oProject.Item(CStr(cState.nCurrentCase)).WaterFeeds.Item(cState.nCurrentFeed).ID

        '--- Select the appropriate resource copy based on the current culture...
        With CultureInfo.CurrentCulture
            ' Only these two culture names add items. Under any other culture the list stays empty
            ' and Wtype stays Nothing, so Water_Type is left as it was below.
            Select Case .Name
                Case "en-US"
                    For Each rowWater In rowWaterTypes

                        arF.Add(New clsListItem(CStr(rowWater("Description")), CStr(rowWater("Index"))))

                        ' If no row matches the feed's ID, Wtype stays Nothing.
                        If nWaterID = CInt(rowWater("Index")) Then
                            Wtype = CStr(rowWater("Description"))
                        End If
                    Next rowWater
                Case "zh-CN"

                    For Each rowWater In rowWaterTypes
                        ' Resource key per water type, e.g. Index 3 gives "wid=3".
                        Description = "wid=" & rowWater("Index")
                        sValue = rm.GetString(Description)

                        arF.Add(New clsListItem(sValue, CStr(rowWater("Index"))))

                        If nWaterID = CInt(rowWater("Index")) Then
                            Wtype = sValue
                        End If
                    Next rowWater

            End Select

            cboWater.DataSource = arF

            cboWater.DisplayMember = "Text"
            cboWater.ValueMember = "Value"

            ' The label found above is written back so Water_Type matches the current culture's
            ' list text. A feed whose type is not in the list keeps its Water_Type.
            If Not Wtype Is Nothing Then oProject.Item(cState.nCurrentCase).WaterFeeds.Item(cState.nCurrentFeed).Water_Type = Wtype
            oProject.Item(cState.nCurrentCase).WaterFeeds.Item(cState.nCurrentFeed).ID = nWaterID

            UpdateWaterTypeList()
        End With

    End Sub

    '-----------------------------------------------------------------------------
    '   DATE:       April 21, 2005
    '   PURPOSE:    Load the available chemicals in the corresponding combo box
    '-----------------------------------------------------------------------------
    Private Sub LoadDosingChems()
        Dim nChemIndex As Short

        On Error GoTo errHandler

        ' Only cboDosingChem gets the sNone entry at index 0, so its indexes run one ahead of
        ' cboScalingDosingChem for the same chemical.
        cboDosingChem.Items.Add(sNone)
        For nChemIndex = 1 To goDosingChems.Count
            cboDosingChem.Items.Add(goDosingChems.Item(nChemIndex).RName)
            cboScalingDosingChem.Items.Add(goDosingChems.Item(nChemIndex).RName)
        Next nChemIndex

        '--- Set combos to a default value
        cboDosingChem.SelectedIndex = 0
        ' With goDosingChems empty, the scaling combo has no item 0, and this raises an error,
        ' leaving the project's Dosing_Chem unset. Otherwise the first listed chemical becomes the
        ' default, paired with ID 1.
        cboScalingDosingChem.SelectedIndex = 0
        oProject.Item(cState.nCurrentCase).Dosing_Chem.RName = cboScalingDosingChem.SelectedItem
        oProject.Item(cState.nCurrentCase).Dosing_Chem.ID = 1

        Exit Sub

errHandler:
        RosaMain.EH.LogError(Err, "frmMain:LoadDosingChems")

    End Sub

    Private Sub LoadUnits()
        Dim i As Integer
        Dim Units As New ArrayList
        Dim Descs As String
        Dim sValue As String

        On Error GoTo errHandler

        ' The DataSource is cleared first because the items of a bound combo box cannot be
        ' cleared.
        cboUnits.DataSource = Nothing
        cboUnits.Items.Clear()


        ' The combo order follows goUnitSets; other cultures leave the list empty.
        For i = 1 To goUnitSets.Count
            Select Case CultureInfo.CurrentCulture.Name
                Case "en-US"
                    Units.Add(New clsListItem(goUnitSets.Item(i).RName, CStr(goUnitSets.Item(i).ID)))
                Case "zh-CN"
                    Descs = "uid=" & goUnitSets.Item(i).ID
                    sValue = rm.GetString(Descs)
                    Units.Add(New clsListItem(sValue, CStr(goUnitSets.Item(i).ID)))
            End Select
        Next i
        cboUnits.DataSource = Units

        cboUnits.DisplayMember = "Text"
        cboUnits.ValueMember = "Value"

        Exit Sub
errHandler:
        RosaMain.EH.LogError(Err, "frmMain:Units")
    End Sub


    Private Sub btnSpecs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSpecs.Click
        ' With an empty combo, the upper bound is -1, which gives a zero-length array.
        Dim astr(cboElements.Items.Count - 1) As String
        Dim frmSpecs As frmSpecs

        cboElements.Items.CopyTo(astr, 0)
        frmSpecs = New frmSpecs(cboElements.Text, astr)
        frmSpecs.ShowDialog()
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Dim frmAbout As frmAbout

        frmAbout = New frmAbout()
        ' The form is shown modeless, so each click opens another instance.
        frmAbout.Show()
    End Sub

    Private Sub mnuPreferences_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub chkEnterSolutes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnterSolutes.CheckedChanged
        Dim j As Short
        Dim Idx As Short
        Dim nAnions As Double
        Dim nIndex As Short
        Dim nCationSum As Double

        On Error GoTo errHandler

        ' This skips recalculation while Checked is set during form loading.
        If bFormLoaded = False Then
            Exit Sub
        End If

        If chkEnterSolutes.Checked = False Then

            '--- Feed concentrations will be calculated from the feed TDS and feed flow
            lblMsg.Text = ""

            oProject.Item(cState.nCurrentCase).EnterIons = False
            btnWaterLib.Visible = False
            btnSaveWaterProfile.Visible = False
            udFeedStreams.Enabled = False
            mblnEnableScaling = False

            '--- If the user changed from EnterIons this check is necessary to 
            '    deal with this change.
            ShowFeedTDS("chkEnterSolutes", oProject.Item(cState.nCurrentCase).WaterFed.TDS.Value)

            txtFeedTDS.BackColor = Color.White

            '--- Load ions from TDS into the Feed object
            LoadIonsFromTDS(CDbl(txtFeedTDS.Text))
            LoadCalIonConc2Grid(oProject.Item(cState.nCurrentCase).WaterFed, "chkEnterSolutes")

            nCationSum = LoadTotalIons()

            LoadCalIonConc2Grid(oProject.Item(cState.nCurrentCase).WaterFed, "chkEnterSolutes")

            ShowFeedTDS("chkEnterSolutes", oProject.Item(cState.nCurrentCase).WaterFed.TDS.Value)
        Else
            btnWaterLib.Visible = True
            btnSaveWaterProfile.Visible = True

            '--- Check to see if "en-US to English or "zh-CN" to Chinese
            If CultureInfo.CurrentCulture.Name = "en-US" Then
                lblMsg.Text = "Note: Any changes in raw feedwater composition will affect scaling calculations. Please review scaling calculations."
                lblMsg.ForeColor = Color.Red

            End If
            If CultureInfo.CurrentCulture.Name = "zh-CN" Then
                lblMsg.Text = rm.GetString("FeedWaterMsg")
                lblMsg.ForeColor = Color.Red
            End If

            oProject.Item(cState.nCurrentCase).EnterIons = True
            '--- Get index value of form display index of feeds
            If IsNumeric(cboFeedNo.Text) Then
                ' A non-numeric feed number falls back to feed 1 and is written back to the combo.
                Idx = CShort(cboFeedNo.Text)
            Else
                Idx = 1
                cboFeedNo.Text = CStr(Idx)
            End If

            ' Feeds are matched by FeedNum, not by position. If none matches, nCurrentFeed keeps
            ' its previous value; if several match, the last one wins.
            For j = 1 To oProject.Item(cState.nCurrentCase).WaterFeeds.Count
                If oProject.Item(cState.nCurrentCase).WaterFeeds.Item(j).FeedNum = Idx Then
                    cState.nCurrentFeed = j
                End If
            Next j
            ' The mixed feed's ion concentrations are zeroed so nothing derived from TDS carries
            ' over into entered-ion mode.
            For nIndex = 1 To oProject.Item(cState.nCurrentCase).WaterFed.Impurities.Count
                oProject.Item(cState.nCurrentCase).WaterFed.Impurities(nIndex).Concentration.Value = 0
            Next nIndex

            With oProject.Item(cState.nCurrentCase).WaterFeeds.Item(cState.nCurrentFeed)
                '--- Set T & Flow to zero so that calculations are not performed until
                '    ions are loaded
                .TDS.Value = 0
                txtFeedPh.Text = Format(.pH, "#0.0#")
                lblTDSUnit.Text = .TDS.Unit
                UpdateTemperatures("chkEnterSolutes")

                FormatFeedFlow(.Flow.Value)
                lblFeedFlowUnit.Text = .Flow.Unit

                ' A fraction of 0 is treated as unset and becomes 1, i.e. 100%. A fraction of 0.25
                ' displays as "25.0".
                If (.Feeding_Fraction = 0) Then .Feeding_Fraction = 1

                txtFeedPct.Text = Format(.Feeding_Fraction * 100, "#0.0#")
                ShowFeedTDS("chkEnterSolutes", .TDS.Value)

                txtFeedTDS.BackColor = Color.LightGray

            End With

            '--- Set bEnableScaling based on TDS and other factors (Hardness, Alkalinity, sulfate, silicate, solubility)
            'from CalculateScaling sub
            mblnEnableScaling = ChkScaling()

            ' With a single feed, scaling is retried after copying that feed's water type to the
            ' mixed feed and forcing its fraction to 1.
            If mblnEnableScaling = False And (oProject.Item(cState.nCurrentCase).WaterFeeds.Count = 1) Then
                oProject.Item(cState.nCurrentCase).WaterFed.Water_Type = oProject.Item(cState.nCurrentCase).WaterFeeds.Item(1).Water_Type
                oProject.Item(cState.nCurrentCase).WaterFeeds.Item(1).Feeding_Fraction = 1
                mblnEnableScaling = ChkScaling()
            End If

            '--- Load the ions table display
            If cState.nCurrentFeed <= oProject.Item(cState.nCurrentCase).WaterFeeds.Count Then
                '--- Display ions information of current feed
                LoadCalIonConc2Grid(oProject.Item(cState.nCurrentCase).WaterFeeds.Item(cState.nCurrentFeed), "chkEnterSolutes")

                '--- Call this in case there is more than one feed. and this calculation needs to be done with the
                '    feed fraction factored in.
                oProject.Item(cState.nCurrentCase).CalWaterMixture("chkEnterSolutes_CheckedChanged")
                nAnions = LoadTotalIons()

            End If

            mblnEnableScaling = ChkScaling()
            DisplayConcSum()
            TDBGridIons.Focus()

        End If

        ' This runs for both branches, after EnterIons has been set, so the controls follow the
        ' mode just chosen.
        Ctls4EnterIons(oProject.Item(cState.nCurrentCase).EnterIons, "chkEnterSolutes_CheckedChanged")

        Exit Sub
errHandler:
        RosaMain.EH.LogError(Err, "frmMain:chkEnterSolutes_CheckedChanged")

    End Sub


    '--------------------------------------------------------
    '   PURPOSE:    Create new project, this needs to fill
    '               out more data
    '   DATE:       5/2/2007
    '--------------------------------------------------------
    Private Sub NewProject(ByVal sFrom As String)
        Dim nMaxCase As Integer
        Dim nFeed As Integer
        Dim ndx As Short
        Dim sUnits As String
        Dim ccIon As cDesc
        Dim cROSAObj As cROSAProjItem

        On Error GoTo errHandler

        PrintLine(RosaMain.LogFile, "frmMain:NewProject from " & sFrom)

        '--- This creates blank project, but we need to populate it
        oProject = New cROSAProject()
        cState.nCurrentCase = 1
        cState.bDraw = True
        '--- Assign all variables to object in order to make the objects consistent
        Call RosaMain.AssignVariables2Object(oProject, True)

        nMaxCase = oProject.GetMaxCaseNum
        nFeed = oProject.Item(cState.nCurrentCase).RO_System.Passes.Count

        ' This reads pass 1, so the default project must hold at least one pass.
        sUnits = oProject.Item(cState.nCurrentCase).RO_System.Passes.Item(1).feed_stream.Flow.Unit

        ' Values show two decimals, e.g. 75 gives "75.00%".
        lblSysRecoveryData.Text = gvarRecov(1).ToString("0.00") & "%"
        lblSysFeedFlowData.Text = gvarFeedGPM(1).ToString("0.00") & " " & sUnits
        lblSysPermFlowData.Text = gvarPermFlow(1).ToString("0.00") & " " & sUnits


        ' Set default order of data.
        OrderRec(0) = 1
        OrderFeed(0) = 2
        OrderFlux(0) = 3

        ' Set default order of data.
        OrderRec(1) = 1
        OrderFeed(1) = 2
        OrderFlux(1) = 3


        Call ToggleCurrentCase(1)
        cState.nCurrentFeed = 1

        cboCase.Items.Clear()
        cboCase.Items.Add("1")
        cboCase.SelectedIndex = 0

        oProject.Unit.RName = goRosa.GetDescName(goUnitSets, CShort(oProject.Unit.ID))

        '--- Load more default values
        Call DisplayFeedingData(False, "frmMain:NewProject")

        ' The comparison with "" is true for any non-empty trimmed name. ccIon is assigned back
        ' afterwards so the case holds the object as it stands after the call.
        If Trim(oProject.Item(cState.nCurrentCase).Balance_Chem.RName) > "" Then
            ccIon = oProject.Item(cState.nCurrentCase).Balance_Chem
            GetIonsFromChemical(ccIon, mstrBalCatIon, mstrBalAnion)
            oProject.Item(cState.nCurrentCase).Balance_Chem = ccIon
        End If
        If Trim(oProject.Item(cState.nCurrentCase).Dosing_Chem.RName) > "" Then
            ccIon = oProject.Item(cState.nCurrentCase).Dosing_Chem
            GetIonsFromChemical(ccIon, mstrDosingCatIon, mstrDosingAnion)
            oProject.Item(cState.nCurrentCase).Dosing_Chem = ccIon
        End If

        '--- Set minimum values
        cROSAObj = oProject.Item(cState.nCurrentCase)
        Call IniMinimumValues(cROSAObj)

        Call LoadScalingData2Grid()
        Call Ctls4EnterIons(oProject.Item(cState.nCurrentCase).EnterIons, "NewProject")


        txtProjectName.Text = "MyProject"
        oProject.Proj_Name = txtProjectName.Text

        oProject.Description = txtProjectInfo.Text

        ' This runs last, so the stored preferences for name, units and temperature are applied
        ' after the defaults above are displayed.
        Call GetRegistryInfo()

        Exit Sub
errHandler:
        RosaMain.EH.LogError(Err, "frmMain:NewProject")

    End Sub

    '--------------------------------------------------------------------------------
    '   PURPOSE:    Although this should be called after EVERY display change
    '               It then calls all the individual functions needed for all steps
    '               This is the routine to call if a specific change is made that
    '               and the data is already in the oProject structure the UpdateTable
    '               function can then be called.
    '   CREATED:    1/8/2005
    '   CHANGES:
    '    Makes call parameters consistent with call

    Private Sub DisplayFeedingData(ByVal blnEnterIon As Boolean, ByVal sFrom As String)
        Dim fTDS As Double
        Dim wTemp As cWater
        Dim wSys As cWater
        Dim cROSAObj As cROSAProjItem

        On Error GoTo errHandler

        '--- Update the type (e.g. seawater, BWRO river) when nCurrentFeed changes
        '    in the combo box
        If bFormLoaded Then UpdateWaterTypeList()

        If blnEnterIon = True Then

            '--- Calc total from concentrations
            '--- calculate the TDS first....
            oProject.Item(cState.nCurrentCase).WaterFeeds.Item(cState.nCurrentFeed).CalBalancedConc(cWater.CalBase.IonicConc, mstrBalCatIon, mstrBalAnion)

            LoadIonConc2Grid(oProject.Item(cState.nCurrentCase).WaterFeeds.Item(cState.nCurrentFeed))

            CalcMixTemp(oProject.Item(cState.nCurrentCase))

            wSys = oProject.Item(cState.nCurrentCase).WaterFed

            ' With several feeds the system pH is derived from the mixture, so it is shown in a
            ' label rather than in the editable textbox.
            If oProject.Item(cState.nCurrentCase).WaterFeeds.Count > 1 Then
                lblSystemPh.Text = Format(wSys.pH, "#0.00")                                ' system pH can't be entered, therefor is displayed in label
            Else
                txtFeedPh.Text = Format(wSys.pH, "#0.0#")
            End If

            lblTDSUnit.Text = wSys.TDS.Unit


            FormatFeedFlow(wSys.Flow.Value)
            lblFeedFlowUnit.Text = wSys.Flow.Unit

            wSys = Nothing

            '--- Load Feed Percent Variable, we don't need to recalc this
            wTemp = oProject.Item(cState.nCurrentCase).WaterFeeds.Item(cState.nCurrentFeed)

            txtFeedPct.Text = Format(wTemp.Feeding_Fraction * 100, "#0.0#")

            UpdateTemperatures("DisplayFeedingData")

            '--- Load the pH into the correct textbox
            txtFeedPh.Text = Format(wTemp.pH, "#0.0#")

            wTemp = Nothing
            '  WATER HAS BEEN BALANCED - RESET DISPLAY
            ' Calc TDS of bal. water and display
            '--- We have a system pH.
            ShowFeedTDS("DisplayFeedingData", FeedsTDSSum()) ' this is the TDS which remains the same if changing feed compositions
        Else
            ' (Re)Calculate Feed Water Properties
            ShowFeedTDS("DisplayFeedingData", oProject.Item(1).RO_System.Passes.Item(1).feed_stream.TDS.Value)
            ' Ions are rederived only for a positive TDS; a TDS of 0 keeps the concentrations
            ' already held.
            If oProject.Item(cState.nCurrentCase).WaterFed.TDS.Value > 0 Then
                fTDS = oProject.Item(cState.nCurrentCase).WaterFed.TDS.Value ' field is (re)entered, so new values are required
                ' ion concentration may have been calculated before in combination with system pH
                LoadIonsFromTDS(fTDS)
            End If
            cROSAObj = oProject.Item(cState.nCurrentCase)

            Call LoadIonConc2Grid(cROSAObj.WaterFed)
            wTemp = oProject.Item(cState.nCurrentCase).WaterFed

            '--- Load the pH into the correct textbox
            txtFeedPh.Text = Format(wTemp.pH, "#0.0#")

            lblTDSUnit.Text = wTemp.TDS.Unit

            UpdateTemperatures("DisplayFeedingData")


            ' PRINT FEED FLOW DATA

            FormatFeedFlow(wTemp.Flow.Value)
            lblFeedFlowUnit.Text = wTemp.Flow.Unit
            ' In TDS mode there is one computed feed, so the percentage is always 100.
            txtFeedPct.Text = "100"
            wTemp = Nothing
        End If

        ' This call runs last on both paths, so the displayed TDS always ends as the mixed feed's
        ' value.
        fTDS = oProject.Item(cState.nCurrentCase).WaterFed.TDS.Value
        ShowFeedTDS("DisplayFeedingData", fTDS)
        Exit Sub
errHandler:
        RosaMain.EH.LogError(Err, "frmMain:DisplayFeedingData")
    End Sub


    '-----------------------------------------------
    '   PURPOSE:    Load the scaling data to the grid
    '   DATE:       4/7/2005 ... 11/1/2007
    '   CHANGES:    Return if units are determined
    '-----------------------------------------------
    '--- Added LoadScalingConc call to load the scaling concentrations into the grid
    Private Sub LoadScalingData2Grid()
        Dim s_unit As String
        Dim nRows, Idx As Short

        On Error GoTo errHandler

        s_unit = oProject.Item(cState.nCurrentCase).WaterFed.TDS.Unit
        ' Without a TDS unit the grid is left unbound and keeps its previous contents.
        If s_unit = vbNullString Then Exit Sub

        nRows = 14
        Idx = 4

        ' A fresh table is built on each call, so rows do not accumulate across loads.
        ScalingT = New clsScalingTable
        Call LoadScalingConc2Grid(oProject.Item(cState.nCurrentCase), "frmMain:LoadScalingData2Grid")


        ' The grid is bound before captions are set, because its columns come from the bound
        ' table.
        TDBGridScaling.DataSource = ScalingT.ScalingTable ' bind data to grid

        '--- NOTE: localization for column captions from resource file
        With CultureInfo.CurrentCulture
            Select Case .Name
                Case "en-US"
                    TDBGridScaling.Columns(1).Caption = "Feed"
                    TDBGridScaling.Columns(2).Caption = "Adj. Feed"
                    TDBGridScaling.Columns(3).Caption = "Concentrate"
                Case "zh-CN"
                    ' Without the resource manager, the English captions are used.
                    If Not rm Is Nothing Then
                        TDBGridScaling.Columns(1).Caption = rm.GetString("Feed")
                        TDBGridScaling.Columns(2).Caption = rm.GetString("AdjFeed")
                        TDBGridScaling.Columns(3).Caption = rm.GetString("Concentrate")
                    Else
                        TDBGridScaling.Columns(1).Caption = "Feed"
                        TDBGridScaling.Columns(2).Caption = "Adj. Feed"
                        TDBGridScaling.Columns(3).Caption = "Concentrate"
                    End If
            End Select
            TDBGridScaling.Columns(0).Caption = ""
            TDBGridScaling.Splits.Item(0).DisplayColumns(0).AutoSize()
            TDBGridScaling.Splits.Item(0).DisplayColumns(0).Locked = True

            ' Each of the three value columns takes 18.18% of the grid width, about 54.5% in all,
            ' e.g. 100 px each on a 550 px grid.
            TDBGridScaling.Splits.Item(0).DisplayColumns.Item(1).Width = 0.1818 * TDBGridScaling.Width
            TDBGridScaling.Splits.Item(0).DisplayColumns.Item(1).Locked = True
            TDBGridScaling.Splits.Item(0).DisplayColumns.Item(1).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far

            TDBGridScaling.Splits.Item(0).DisplayColumns.Item(2).Width = 0.1818 * TDBGridScaling.Width
            TDBGridScaling.Splits.Item(0).DisplayColumns.Item(2).Locked = True
            TDBGridScaling.Splits.Item(0).DisplayColumns.Item(2).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far

            TDBGridScaling.Splits.Item(0).DisplayColumns.Item(3).Width = 0.1818 * TDBGridScaling.Width
            TDBGridScaling.Splits.Item(0).DisplayColumns.Item(3).Locked = True
            TDBGridScaling.Splits.Item(0).DisplayColumns.Item(3).Style.HorizontalAlignment = C1.Win.C1TrueDBGrid.AlignHorzEnum.Far

            ' Column 4 stays bound but is hidden from the user.
            TDBGridScaling.Splits.Item(0).DisplayColumns.Item(4).Visible = False
        End With
        '--- Note: C1TrueDBGrid automatically sets the first column to fill the remaining cells

        Exit Sub
errHandler:
        RosaMain.EH.LogError(Err, "frmMain:LoadScalingData2Grid")
    End Sub

    Private Sub Ctls4EnterIons(ByVal blnEnable As Boolean, ByVal sFrom As String)
        '  This controls enable feed TDS when using calculate from TDS
        '  or enable ion concentrations when using enter ions.
        '  All other controls that could be effected by switching between
        '  the two modes are enabled/disabled in this one function
        If blnEnable Then
            ' ENTER IONS
            LockIonColumns(False, Color.White)
            ' In entered-ion mode the TDS is derived from the ions, so it is read-only. txtFeedPh
            ' and lblFeedPH are enabled here but never disabled in the other branch.
            txtFeedTDS.ReadOnly = True
            txtFeedPh.Enabled = True

            txtFeedPct.Enabled = True
            lblFNo.Enabled = True
            lblFeedPct.Enabled = True
            lblFeedPctUnit.Enabled = True
            lblFeedPH.Enabled = True
            lblNFS.Enabled = True
            cboFeedNo.Enabled = True
            udFeedStreams.Enabled = True
            grpChargeBal.Enabled = True

        Else
            ' CALC TDS
            LockIonColumns(True, Color.Gray)
            txtFeedTDS.ReadOnly = False
            txtFeedTDS.ForeColor = Color.DarkBlue
            txtFeedTDS.BackColor = Color.White

            txtFeedPct.Enabled = False
            lblFNo.Enabled = False
            lblFeedPct.Enabled = False
            lblFeedPctUnit.Enabled = False
            lblNFS.Enabled = False
            cboFeedNo.Enabled = False
            udFeedStreams.Enabled = False
            grpChargeBal.Enabled = False

        End If

    End Sub


End Class
