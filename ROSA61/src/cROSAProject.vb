''' <summary>
''' Holds a design project's settings and its cases, keyed by text case number. Writes diagnostic
''' dumps to the file number in LogFile, and every dump method reads the case whose key is
''' nCurrentCase.
''' </summary>
Public Class cROSAProject

#Region "Project objects"
    ' Allow for cases
    Private mvarCase As New Collection

    ''' <summary>
    ''' These text units are separate from Press_Unit_Idx, Flow_Unit_Idx and Temperature_Unit, and
    ''' nothing in this class keeps them in step. WriteContent logs only the index values.
    ''' </summary>
    Public sTemperatureUnit As String
    Public sPressUnit As String
    Public sFlowUnit As String
    ''' <summary>
    ''' Starts False, as every Boolean field does. Add and RemoveCase leave it unchanged and no
    ''' method here sets it, so it reflects a save only as far as callers keep it up to date.
    ''' </summary>
    Public bHasBeenSaved As Boolean

    ''' <summary>
    ''' No case is created here, so a new project starts with an empty case collection.
    ''' GetMaxCaseNum returns 0, and each dump method fails at its first Cases(nCurrentCase) lookup
    ''' until a case has been added under that key.
    ''' </summary>
    Public Sub New()
        ' Field initializers run before the constructor body, so mvarUnit already holds a new
        ' cDesc here. Its ID starts at 1, as mvarID does.
        mvarUnit.ID = 1
    End Sub

    ''' <summary>
    ''' Returns False instead of raising when the case cannot be added, for example on a duplicate
    ''' key. Neither ByRef argument is reassigned.
    ''' </summary>
    Public Function Add(ByRef objNewMember As cROSAProjItem, ByRef sKey As String) As Boolean
        ' Only the insert sits inside the Try, so any exception Collection.Add throws, such as for
        ' a key already in use, becomes a False result instead of reaching the caller.
        Try
            ' Add the case to the collection
            mvarCase.Add(objNewMember, sKey)
            ' Reached only when the collection accepted the item, so True means the case can now
            ' be found with Cases(sKey). The item's ItemNum is not touched here; it keeps whatever
            ' the caller gave it until a later RemoveCase renumbers every case.
            Add = True
        Catch ex As System.Exception
            ' Inside a Visual Basic Catch block the Err object is filled from the caught
            ' exception, so Err.Description carries the same message as ex. The log line names the
            ' method but not the key that failed.
            PrintLine(LogFile, "*Error in cROSAProject:Add: " & Err.Description)
            ' A failed insert leaves the collection as it was, because Collection.Add throws
            ' before storing anything. The caller learns of the failure only from this return
            ' value and the log line.
            Add = False
        End Try
    End Function
    ' Remove a case from the collection
    Public Sub RemoveCase(ByRef sKey As String)
        ' i is a Short, so renumbering counts at most 32767 cases.
        Dim i As Short
        ' The new keys are built in a separate collection and swapped in at the end. A Collection
        ' cannot rename a key in place, and adding "2" to the old collection would clash with the
        ' case still stored under "2".
        Dim TheCollection As Collection
        Dim aCase As cROSAProjItem

        ' If sKey is not in the collection, Remove raises, the Catch logs it and the renumbering
        ' never runs, so every key and ItemNum stay as they were. An error during renumbering also
        ' keeps the old collection, since mvarCase is replaced only after the loop, though some
        ' ItemNum values may already have changed.
        Try
            ' Remove the case
            mvarCase.Remove(sKey)

            ' Reindex the cases in the Project
            TheCollection = New Collection

            ' Every remaining case is re-keyed as "1".."n" in its surviving order, and its ItemNum
            ' is set to match. For example, removing "2" from four cases turns the old "3" into
            ' "2" and the old "4" into "3". Keys chosen by callers of Add do not survive a
            ' removal.
            i = 1
            ' For Each walks the Collection in its stored order, which is insertion order, so the
            ' remaining cases keep their relative order.
            For Each aCase In mvarCase
                ' ItemNum is written before the item is added under its new key, so after the loop
                ' each case's ItemNum equals the number in its key.
                aCase.ItemNum = i
                ' CStr(i) gives plain keys such as "1" and "10" with no padding. Cases produces
                ' the same text when it is given nCurrentCase, so numeric lookups keep working
                ' after a removal.
                TheCollection.Add(aCase, CStr(i))
                i = i + 1
            Next
            mvarCase = Nothing
            mvarCase = New Collection
            ' Only this final assignment takes effect; the two lines before it are overwritten at
            ' once.
            mvarCase = TheCollection
        Catch ex As System.Exception
            PrintLine(LogFile, "*Error in cROSAProject:RemoveCase: " & Err.Description)
        End Try
    End Sub
    ' This is the default property within the collection class
    Default Public ReadOnly Property Cases(ByVal sKey As String) As cROSAProjItem
        Get
            ' sKey is a String, so a numeric argument such as nCurrentCase is converted to text
            ' and looked up as a key, not as a position. Cases(3) finds the item stored under "3".
            ' A missing key raises an error to the caller.
            Cases = mvarCase(sKey)
        End Get
    End Property
    ''' <summary>
    ''' Item and getCase both forward to Cases. All three share the same text-key lookup and raise
    ''' the same error on a missing key; only Cases is the default member, so project(k) goes
    ''' through Cases directly.
    ''' </summary>
    Public ReadOnly Property Item(ByVal sKey As String) As cROSAProjItem
        Get
            Item = Cases(sKey)
        End Get
    End Property
    ''' <summary>
    ''' Same lookup as Cases under a method name. The argument becomes text before the call, so
    ''' getCase(2) finds the case stored under "2", not the second one added.
    ''' </summary>
    Public Function getCase(ByVal sKey As String) As cROSAProjItem
        getCase = Cases(sKey)
    End Function
    ''' <summary>
    ''' WriteContent prints this value on its #Cases line. For example, after adding cases "1", "2"
    ''' and "3" and removing "2", it returns 2, and RemoveCase has re-keyed the remaining cases as
    ''' "1" and "2".
    ''' </summary>
    Public Function GetMaxCaseNum() As Integer
        ' Count equals the highest case number only while the keys run contiguously from "1".
        ' RemoveCase restores that; Add does not check it.
        GetMaxCaseNum = mvarCase.Count
    End Function

    ''' <summary>
    ''' Defaults to 0 until a caller sets it, as the flow and temperature indexes do.
    ''' </summary>
    Dim mvarPress_Unit_Idx As Short
    ''' <summary>
    ''' The setter stores any Short, including negative values, with no range check. WriteContent
    ''' prints the stored number on its Press Unit line.
    ''' </summary>
    Public Property Press_Unit_Idx() As Short
        Get
            Press_Unit_Idx = mvarPress_Unit_Idx
        End Get
        Set(ByVal Value As Short)
            mvarPress_Unit_Idx = Value
        End Set
    End Property
    Dim mvarFlow_Unit_Idx As Short
    ''' <summary>
    ''' Same pattern as Press_Unit_Idx: any Short is stored unchecked, and WriteContent prints it on
    ''' its Flow Unit line.
    ''' </summary>
    Public Property Flow_Unit_Idx() As Short
        Get
            Flow_Unit_Idx = mvarFlow_Unit_Idx
        End Get
        Set(ByVal Value As Short)
            mvarFlow_Unit_Idx = Value
        End Set
    End Property
    Dim mvarTemperature_Unit_Idx As Short
    ''' <summary>
    ''' Despite the name, this holds the index stored in mvarTemperature_Unit_Idx, like the pressure
    ''' and flow index properties.
    ''' </summary>
    Public Property Temperature_Unit() As Short
        Get
            Temperature_Unit = mvarTemperature_Unit_Idx
        End Get
        Set(ByVal Value As Short)
            mvarTemperature_Unit_Idx = Value
        End Set
    End Property
    ' Allow for units
    Dim mvarUnit As New cDesc
    ''' <summary>
    ''' Unlike the fields behind Analyzer and Language, this field is created when the object is
    ''' built. The getter's Nothing check therefore only comes into play after a caller assigns
    ''' Nothing.
    ''' </summary>
    Public Property Unit() As cDesc
        Get
            ' The getter never returns Nothing; a missing or cleared cDesc is replaced with a
            ' fresh one. Setting Unit to Nothing therefore loses the ID of 1 given in New. The
            ' next read returns a new cDesc with whatever a new cDesc holds.
            If (mvarUnit Is Nothing) Then
                mvarUnit = New cDesc
            End If
            Unit = mvarUnit
        End Get
        Set(ByVal Value As cDesc)
            ' The setter keeps the reference it is given, so the caller and the project share one
            ' cDesc. A later change to its fields through either one is seen by both.
            mvarUnit = Value
        End Set
    End Property
    ' Allow for analyzer
    Dim mvarAnalyzer As cPerson
    Public Property Analyzer() As cPerson
        Get
            ' Created on first read, so ListFeedData and WriteContent can read PersonName and
            ' Company even when no analyzer was ever assigned.
            If (mvarAnalyzer Is Nothing) Then
                mvarAnalyzer = New cPerson
            End If
            Analyzer = mvarAnalyzer
        End Get
        Set(ByVal Value As cPerson)
            ' Assigning Nothing is accepted. The next read then builds a new, blank cPerson, so
            ' reads never return Nothing, but the earlier name and company are gone.
            mvarAnalyzer = Value
        End Set
    End Property
    ' Allow for display hints
    Dim mvarDisplay_hint As Short
    ''' <summary>
    ''' A plain stored Short. WriteContent does not include it in the dump, so its value cannot be
    ''' checked from the log.
    ''' </summary>
    Public Property Display_hint() As Short
        Get
            Display_hint = mvarDisplay_hint
        End Get
        Set(ByVal Value As Short)
            mvarDisplay_hint = Value
        End Set
    End Property
    ' Allow for language
    Dim mvarLanguage As cDesc
    Public Property Language() As cDesc
        Get
            ' Created on first read like Analyzer. Unlike Unit, it gets no ID in New.
            If (mvarLanguage Is Nothing) Then
                mvarLanguage = New cDesc
            End If
            Language = mvarLanguage
        End Get
        Set(ByVal Value As cDesc)
            ' Same sharing rule as Unit: the reference is stored as given. Setting Nothing makes
            ' the next read create a new cDesc, which WriteContent then prints through RName.
            mvarLanguage = Value
        End Set
    End Property
    ' Allow for project description
    Dim mvarDescription As String
    ''' <summary>
    ''' Description, Proj_Info and Proj_Name are plain strings that start as Nothing. WriteContent
    ''' joins them with &amp;, which treats Nothing as empty, so an unset value prints as nothing
    ''' after its label.
    ''' </summary>
    Public Property Description() As String
        Get
            Description = mvarDescription
        End Get
        Set(ByVal Value As String)
            mvarDescription = Value
        End Set
    End Property
    ' Allow for project info
    Dim mvarProj_Info As String
    ''' <summary>
    ''' Stored as given, with no length or content check. WriteContent prints it on the Project Info
    ''' line.
    ''' </summary>
    Public Property Proj_Info() As String
        Get
            Proj_Info = mvarProj_Info
        End Get
        Set(ByVal Value As String)
            mvarProj_Info = Value
        End Set
    End Property
    ' Allow for project name
    Dim mvarProj_Name As String
    Public Property Proj_Name() As String
        Get
            Proj_Name = mvarProj_Name
        End Get
        Set(ByVal Value As String)
            mvarProj_Name = Value
        End Set
    End Property
    ' Allow for project ID
    Dim mvarID As Integer = 1
    ''' <summary>
    ''' The setter accepts any Integer, with no check for 0, negatives or a value shared with
    ''' another project. WriteContent prints it on the Project ID line.
    ''' </summary>
    Public Property ID() As Integer
        Get
            ID = mvarID
        End Get
        Set(ByVal Value As Integer)
            mvarID = Value
        End Set
    End Property
    ''' <summary>
    ''' Writes the feed summary for the current case. There is no error handler, so a missing case
    ''' or a short impurity list raises to the caller after part of the block is already in the log.
    ''' </summary>
    Sub ListFeedData()
        Dim d As Short
        Dim sSolute As String
        Dim BalConc As Double
        Dim AdjConc As Double
        Dim RejConc As Double

        ' The heading lines come first and need no case. Even a call that fails leaves the
        ' analyzer name and case number in the log.
        PrintLine(LogFile, "")
        ' Reading Analyzer creates a blank cPerson when none was set, so this line cannot fail on
        ' a missing analyzer. The name is then whatever a new cPerson holds.
        PrintLine(LogFile, "Analysis by: " & Analyzer.PersonName)
        PrintLine(LogFile, "Case #" & CStr(nCurrentCase))
        PrintLine(LogFile, "")
        PrintLine(LogFile, "FEED STREAM DATA")
        PrintLine(LogFile, "----------------")
        ' This is the first keyed lookup of the case. If no case is stored under the text of
        ' nCurrentCase, it raises here with only the heading lines written. Every later line
        ' repeats the lookup rather than holding the case in a variable.
        PrintLine(LogFile, "Water: " & Cases(nCurrentCase).WaterFed.Water_Type & "[" & CStr(Cases(nCurrentCase).WaterFed.WaterType_ID) & "]")
        ' TDS and Flow use two decimals, so a TDS of 1234.567 prints as 1234.57. pH and
        ' Temperature go through & in default format and can show more digits.
        PrintLine(LogFile, "TDS=" & Cases(nCurrentCase).WaterFed.TDS.Value.ToString("0.00"))
        PrintLine(LogFile, "pH=" & Cases(nCurrentCase).WaterFed.pH)
        ' The unit printed is the stream quantity's own Unit, not the project's Temperature_Unit
        ' index.
        PrintLine(LogFile, "Temperature=" & Cases(nCurrentCase).WaterFed.Temperature.Value & " " & Cases(nCurrentCase).WaterFed.Temperature.Unit)
        PrintLine(LogFile, "Flow=" & Cases(nCurrentCase).WaterFed.Flow.Value.ToString("0.00") & " " & Cases(nCurrentCase).WaterFed.Flow.Unit)
        PrintLine(LogFile, "Small Commercial=" & Cases(nCurrentCase).SmallCommercial)
        PrintLine(LogFile, "PWT dP=" & Cases(nCurrentCase).RO_System.EnablePWTdP)
        PrintLine(LogFile, "")
        ' Whenever WaterFed has any impurities, the loop reads exactly entries 1 to 18. A shorter
        ' list raises, and entries past 18 are never written.
        If Cases(nCurrentCase).WaterFed.Impurities.Count > 0 Then
            ' With several arguments, PrintLine places each one in the next print zone, which
            ' lines up the columns without padding.
            PrintLine(LogFile, "Solute", "Conc", "Adj", "Rej")
            PrintLine(LogFile, "------", "----", "-------", "------")
            ' Each row pairs whatever sits at position d in WaterFed, Fed_Adjusted and
            ' Fed_Rejected. The solute name comes from WaterFed alone, so the three lists must
            ' share one order for a row to describe one solute.
            For d = 1 To 18
                sSolute = Cases(nCurrentCase).WaterFed.Impurities.Item(d).Component.Short_Name
                BalConc = Cases(nCurrentCase).WaterFed.Impurities.Item(d).Concentration.Value
                ' An empty adjusted or rejected list prints 0.0000 in its column instead of
                ' skipping the row. A zero there can mean a real zero or no data.
                If Cases(nCurrentCase).Fed_Adjusted.Impurities.Count > 0 Then
                    ' A non-empty Fed_Adjusted list with fewer than 18 items raises at Item(d)
                    ' partway through the table. The rows already printed stay in the log.
                    AdjConc = Cases(nCurrentCase).Fed_Adjusted.Impurities.Item(d).Concentration.Value
                Else
                    AdjConc = 0
                End If
                If Cases(nCurrentCase).Fed_Rejected.Impurities.Count > 0 Then
                    ' The Rej column reads Equiv_Conc, while the Conc and Adj columns read
                    ' Concentration.
                    RejConc = Cases(nCurrentCase).Fed_Rejected.Impurities.Item(d).Equiv_Conc.Value
                Else
                    RejConc = 0
                End If
                ' Each value is formatted to four decimals, so 12.5 prints as 12.5000 and 0.00004
                ' rounds to 0.0000.
                PrintLine(LogFile, sSolute, BalConc.ToString("0.0000"), AdjConc.ToString("0.0000"), RejConc.ToString("0.0000"))
            Next d
        End If
    End Sub
    ''' <summary>
    ''' Logs the scaling settings of the current case. There is no error handler, so a missing case
    ''' raises to the caller after the three heading lines are written.
    ''' </summary>
    Sub ListScalingData()
        Dim StrScaling As String

        PrintLine(LogFile, "")
        PrintLine(LogFile, "SCALING DATA")
        PrintLine(LogFile, "------------")

        ' Only 0, 1 and 2 have text. Any other ScalingType leaves StrScaling as Nothing, which
        ' concatenates as an empty string and logs Scaling type=''.
        Select Case Cases(nCurrentCase).ScalingType
            Case 0
                StrScaling = "No chemicals added."
            Case 1
                StrScaling = "User-adjusted pH."
            Case 2
                StrScaling = "Ion-exchange softening."
        End Select
        PrintLine(LogFile, "Scaling type='" & StrScaling & "'")
        ' Dosing_Chem is read whatever the ScalingType is, so a case whose Dosing_Chem is Nothing
        ' raises here, even for type 0.
        PrintLine(LogFile, "Dosing Chem=" & Cases(nCurrentCase).Dosing_Chem.RName)
        ' ScalingRecovery is printed as stored. ListSystemData prints RO_System.Recovery, which is
        ' a separate property, so the two logs can show different recovery values.
        PrintLine(LogFile, "Recovery=" & Cases(nCurrentCase).ScalingRecovery)
        ' This pH comes from Fed_Adjusted, whereas ListFeedData prints WaterFed.pH, so the two
        ' blocks report two separate pH properties.
        PrintLine(LogFile, "pH=" & Cases(nCurrentCase).Fed_Adjusted.pH)

    End Sub
    ''' <summary>
    ''' Logs the system-level values that WriteContent also dumps, rounded to one decimal.
    ''' Convergences and Divergences appear only as counts.
    ''' </summary>
    Sub ListSystemData()
        PrintLine(LogFile, "")
        PrintLine(LogFile, "SYSTEM DATA")
        PrintLine(LogFile, "-----------")
        ' These lines read RO_System.feed_stream, the system's own stream object, not the case's
        ' WaterFed that ListFeedData prints.
        PrintLine(LogFile, "System Feed WaterTypeID=" & Cases(nCurrentCase).RO_System.feed_stream.WaterType_ID)
        ' Each "0.0" format rounds to one decimal. A TDS of 1234.56 prints as 1234.6, and a flow
        ' of 0.04 prints as 0.0.
        PrintLine(LogFile, "System Feed TDS=" & Cases(nCurrentCase).RO_System.feed_stream.TDS.Value.ToString("0.0"))
        PrintLine(LogFile, "System Feed Flow=" & Cases(nCurrentCase).RO_System.feed_stream.Flow.Value.ToString("0.0"))
        PrintLine(LogFile, "System Feed Temp=" & Cases(nCurrentCase).RO_System.feed_stream.Temperature.Value.ToString("0.0"))
        PrintLine(LogFile, "System Feed Pressure=" & Cases(nCurrentCase).RO_System.feed_stream.Pressure.Value.ToString("0.0"))
        ' Recovery, bBlendPermeate and EnablePWTdP print in default format, without rounding.
        PrintLine(LogFile, "System Recovery=" & Cases(nCurrentCase).RO_System.Recovery)
        PrintLine(LogFile, "System BlendPermeate=" & Cases(nCurrentCase).RO_System.bBlendPermeate)
        PrintLine(LogFile, "System BlendPermeateFlow=" & Cases(nCurrentCase).RO_System.BlendPermeateFlow.Value.ToString("0.0"))
        PrintLine(LogFile, "System EnablePWTdP=" & Cases(nCurrentCase).RO_System.EnablePWTdP)
        PrintLine(LogFile, "System Convergences=" & Cases(nCurrentCase).RO_System.Convergences.Count)
        PrintLine(LogFile, "System Divergences=" & Cases(nCurrentCase).RO_System.Divergences.Count)

    End Sub
    ''' <summary>
    ''' Covers only element 1 of vessel 1 in stage 1 of pass 1. Each of those collections must hold
    ''' at least one item or the call raises. Values that have a unit are followed by their unit
    ''' index in brackets.
    ''' </summary>
    Sub ListElementData()
        ' Every line walks the full path from the case down to element 1 again. Nothing is held in
        ' a local, so each line repeats every lookup on the way.
        PrintLine(LogFile, "")
        ' & turns nCurrentCase into text directly and gives the same digits that CStr gives in
        ' ListFeedData.
        PrintLine(LogFile, "ELEMENT DATA Case " & nCurrentCase)
        PrintLine(LogFile, "------------")
        PrintLine(LogFile, " PWTdP: " & Cases(nCurrentCase).RO_System.EnablePWTdP)
        PrintLine(LogFile, " Element(1) Type: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).Ele_Type)
        PrintLine(LogFile, " Element AdapterID: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).AdapterID)
        PrintLine(LogFile, " Element AdapterLength: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).AdapterLength)
        PrintLine(LogFile, " Element AvgLengthFactor: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).AvgLengthFactor)
        PrintLine(LogFile, " Element brineThickness: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).brineThickness.Value & "[" & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).brineThickness.Unit_Index & "]")
        PrintLine(LogFile, " Element ByPassFlowFactor: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).ByPassFlowFactor)
        PrintLine(LogFile, " Element Diff_Pressure_Coefficient: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).Diff_Pressure_Coefficient)
        PrintLine(LogFile, " Element Diff_Pressure_Exponent: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).Diff_Pressure_Exponent)
        PrintLine(LogFile, " Element Effective_Surface_Area: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).Effective_Surface_Area.Value & "[" & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).Effective_Surface_Area.Unit_Index & "]")
        PrintLine(LogFile, " Element Hydraulic_Diameter: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).Hydraulic_Diameter.Value & "[" & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).Hydraulic_Diameter.Unit_Index & "]")
        PrintLine(LogFile, " Element InterConnID: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).InterConnID)
        PrintLine(LogFile, " Element InterConnLength: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).InterConnLength)
        PrintLine(LogFile, " Element Leaf_Length: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).Leaf_Length.Value & "[" & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).Leaf_Length.Unit_Index & "]")
        PrintLine(LogFile, " Element PolarizationCoefficient: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).PolarizationCoefficient)
        PrintLine(LogFile, " Element PolarizationExponent: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).PolarizationExponent)
        PrintLine(LogFile, " Element PressDropCoefficient: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).PressDropCoefficient)
        ' pressure_limit prints its Value with no unit index, unlike the bracketed quantities
        ' above.
        PrintLine(LogFile, " Element pressure_limit: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).pressure_limit.Value)
        PrintLine(LogFile, " Element ProdName: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).ProdName)
        PrintLine(LogFile, " Element PWTID: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).PWTID)
        PrintLine(LogFile, " Element PWTLength: " & Cases(nCurrentCase).RO_System.Passes(1).Stages(1).PressureVessels(1).Elements(1).PWTLength)
    End Sub
    ''' <summary>
    ''' Lists every pass and stage of the current case. For each stage only pressure vessel 1 is
    ''' read, so its first element's product and its element count stand for the whole stage.
    ''' </summary>
    Sub ListConfigurationData()
        Dim a As Short
        Dim s As Short
        Dim tmp As Double
        Dim num_passes As Short
        PrintLine(LogFile, "")
        PrintLine(LogFile, "CONFIGURATION DATA")
        PrintLine(LogFile, "------------------")
        ' The loop runs zero times when the system has no passes.
        num_passes = Cases(nCurrentCase).RO_System.Passes.Count

        ' a runs over positions 1 to num_passes, and Passes(a) is a positional lookup. Passes are
        ' therefore listed in collection order and labelled by position, not by any stored pass
        ' number.
        For a = 1 To num_passes
            ' Feed stream
            PrintLine(LogFile, "Pass " & CStr(a) & " WaterTypeID=" & Cases(nCurrentCase).RO_System.Passes(a).feed_stream.WaterType_ID)
            PrintLine(LogFile, "Pass " & CStr(a) & " Feed TDS=" & Cases(nCurrentCase).RO_System.Passes(a).feed_stream.TDS.Value)
            PrintLine(LogFile, "Pass " & CStr(a) & " Feed Flow=" & Cases(nCurrentCase).RO_System.Passes(a).feed_stream.Flow.Value)
            ' The value is copied to a Double so it can be formatted to one decimal. Most other
            ' pass values print in default format.
            tmp = Cases(nCurrentCase).RO_System.Passes(a).permeate_stream.Flow.Value
            PrintLine(LogFile, "Pass " & CStr(a) & " Permeate Flow=" & tmp.ToString("0.0"))

            ' Pump
            PrintLine(LogFile, "Pass " & CStr(a) & " Pump Eff=" & Cases(nCurrentCase).RO_System.Passes(a).Pump.Efficiency)
            PrintLine(LogFile, "Pass " & CStr(a) & " Pump Press=" & Cases(nCurrentCase).RO_System.Passes(a).Pump.Pressure.Value)
            PrintLine(LogFile, "Pass " & CStr(a) & " Pump Power=" & Cases(nCurrentCase).RO_System.Passes(a).Pump.PumpPower.Value)

            ' Total area
            PrintLine(LogFile, "Pass " & CStr(a) & " Total Area=" & Cases(nCurrentCase).RO_System.Passes(a).TotalArea.Value)

            ' Recovery
            PrintLine(LogFile, "Pass " & CStr(a) & " Recovery=" & Cases(nCurrentCase).RO_System.Passes(a).Recovery)

            ' Fouling factor
            PrintLine(LogFile, "Pass " & CStr(a) & " Fouling Factor=" & Cases(nCurrentCase).RO_System.Passes(a).fouling_factor)

            ' Exit pressure
            PrintLine(LogFile, "Pass " & CStr(a) & " ExitPressure=" & Cases(nCurrentCase).RO_System.Passes(a).ExitPressure.Value)

            ' Side stream
            PrintLine(LogFile, "Pass " & CStr(a) & " SideStream=" & Cases(nCurrentCase).RO_System.Passes(a).SideStream)

            ' Recirc from here?
            PrintLine(LogFile, "Pass " & CStr(a) & " RecircOption=" & Cases(nCurrentCase).RO_System.Passes(a).RecircOption)

            ' Recirc from where
            PrintLine(LogFile, "Pass " & CStr(a) & " RecircFrom=" & Cases(nCurrentCase).RO_System.Passes(a).RecircFrom)

            ' Recirc to stage 1?
            PrintLine(LogFile, "Pass " & CStr(a) & " StageRecirc=" & Cases(nCurrentCase).RO_System.Passes(a).StageRecirc)

            ' Average flux
            tmp = Cases(nCurrentCase).RO_System.Passes(a).Ave_Flux.Value
            ' Average flux gets the same one-decimal rounding as Permeate Flow, so a flux of 13.46
            ' prints as 13.5.
            PrintLine(LogFile, "Pass " & CStr(a) & " Avg Flux=" & tmp.ToString("0.0"))

            ' Convergences
            PrintLine(LogFile, "Pass " & CStr(a) & " Convergences=" & Cases(nCurrentCase).RO_System.Passes(a).Convergences.Count)
            PrintLine(LogFile, "Pass " & CStr(a) & " Divergences=" & Cases(nCurrentCase).RO_System.Passes(a).Divergences.Count)

            ' Degas
            PrintLine(LogFile, "Pass " & CStr(a) & " SideFeed.DegasData=" & Cases(nCurrentCase).RO_System.Passes(a).SideFeed.DegasData)
            PrintLine(LogFile, "Pass " & CStr(a) & " SideFeed.DegasOption=" & Cases(nCurrentCase).RO_System.Passes(a).SideFeed.DegasOption)

            ' Stages
            For s = 1 To Cases(nCurrentCase).RO_System.Passes(a).Stages.Count
                PrintLine(LogFile, "")
                ' Vessel 1, element 1 stands for the whole stage. A stage with no vessels or no
                ' elements raises here, and with no handler the rest of the listing is never
                ' written.
                PrintLine(LogFile, "Stage " & CStr(s) & " Element=" & Cases(nCurrentCase).RO_System.Passes(a).Stages(s).PressureVessels(1).Elements(1).ProdName)

                ' Feed pressure
                PrintLine(LogFile, "Stage " & CStr(s) & " Pump Press=" & Cases(nCurrentCase).RO_System.Passes(a).Stages(s).BoosterPump.Pressure.Value)
                PrintLine(LogFile, "Stage " & CStr(s) & " Pump Power=" & Cases(nCurrentCase).RO_System.Passes(a).Stages(s).BoosterPump.PumpPower.Value)

                ' Backpressure
                PrintLine(LogFile, "Stage " & CStr(s) & " BackP=" & Cases(nCurrentCase).RO_System.Passes(a).Stages(s).BackPressure.Value)

                ' Pressure Drop
                PrintLine(LogFile, "Stage " & CStr(s) & " PDrop=" & Cases(nCurrentCase).RO_System.Passes(a).Stages(s).PressDropInPlumbing.Value)

                ' Recirc rate
                PrintLine(LogFile, "Stage " & CStr(s) & " RecircleStream.Flow=" & Cases(nCurrentCase).RO_System.Passes(a).Stages(s).RecircleStream.Flow.Value)
                PrintLine(LogFile, "")
                ' Num_PVs is the stored vessel count and is printed as it is, while only vessel 1
                ' is ever read.
                PrintLine(LogFile, "NumPVs=" & Cases(nCurrentCase).RO_System.Passes(a).Stages(s).Num_PVs)
                ' This counts the Elements collection of vessel 1, whereas WriteContent logs that
                ' vessel's Num_Elements property.
                PrintLine(LogFile, "NumElements=" & Cases(nCurrentCase).RO_System.Passes(a).Stages(s).PressureVessels(1).Elements.Count)
            Next s
            PrintLine(LogFile, "")
        Next a

    End Sub
    ''' <summary>
    ''' Dumps the project header and every stream, pass, stage, element and membrane of the current
    ''' case only, even though the case count is printed. sFrom is echoed so dumps made from
    ''' different places can be told apart.
    ''' </summary>
    Sub WriteContent(ByVal sFrom As String)
        Dim p As Short
        Dim sSolute As String
        Dim BalConc As Double
        Dim AdjConc As Double
        Dim EqConc As Double
        Dim d As Short
        Dim b As Short
        Dim s As Short
        Dim e As Short
        Dim j As Short

        ' Any error jumps to ErrHandler and ends the dump where it failed. The last complete
        ' section in the log shows how far it got.
        On Error GoTo ErrHandler

        PrintLine(LogFile, "")
        PrintLine(LogFile, "********************")
        PrintLine(LogFile, "* PROJECT CONTENTS *")
        PrintLine(LogFile, "********************")
        PrintLine(LogFile, "Location in program: " & sFrom)
        PrintLine(LogFile, "Project Name: " & Proj_Name)
        PrintLine(LogFile, "Project ID  : " & ID)
        PrintLine(LogFile, "Project Info: " & Proj_Info)
        PrintLine(LogFile, "Description : " & Description)
        ' Language and Analyzer build blank objects on first read, so these three lines never fail
        ' for an unset language or analyzer. They print whatever a new cDesc or cPerson holds.
        PrintLine(LogFile, "Language    : " & Language.RName)
        PrintLine(LogFile, "Analyzer    : " & Analyzer.PersonName)
        PrintLine(LogFile, "Company     : " & Analyzer.Company)
        PrintLine(LogFile, "Temp Unit   : " & Temperature_Unit)
        PrintLine(LogFile, "Press Unit  : " & Press_Unit_Idx)
        PrintLine(LogFile, "Flow Unit   : " & Flow_Unit_Idx)
        PrintLine(LogFile, "#Cases      : " & GetMaxCaseNum)
        ' b is a Short copy of nCurrentCase. Cases(b) converts it to the text key, as the other
        ' methods do.
        b = nCurrentCase

        PrintLine(LogFile, "******")
        PrintLine(LogFile, "Case " & b)
        PrintLine(LogFile, "******")

        ' WaterFeeds is walked by 1-based position with Item(s). Each feed's impurity table is
        ' printed only when its list is non-empty.
        For s = 1 To Cases(b).WaterFeeds.Count
            PrintLine(LogFile, "")
            ' Each line repeats Cases(b).WaterFeeds.Item(s), and nothing is held in a local. Each
            ' value is the one stored at the moment its line runs.
            PrintLine(LogFile, " WaterFeeds(" & s & ") ID=" & Cases(b).WaterFeeds.Item(s).WaterType_ID)
            PrintLine(LogFile, " WaterFeeds(" & s & ") Water=" & Cases(b).WaterFeeds.Item(s).Water_Type)
            PrintLine(LogFile, " WaterFeeds(" & s & ") Flow=" & Cases(b).WaterFeeds.Item(s).Flow.Value)
            PrintLine(LogFile, " WaterFeeds(" & s & ") Temp=" & Cases(b).WaterFeeds.Item(s).Temperature.Value)
            ' A feed with an empty impurity list prints only its four summary lines and gives no
            ' notice, as WaterFed does below.
            If Cases(b).WaterFeeds.Item(s).Impurities.Count > 0 Then

                ' The value columns are Concentration, Balance_Conc and Equiv_Conc, in that order.
                ' The variable names do not match the headings: BalConc holds Concentration and
                ' AdjConc holds Balance_Conc. Each table needs at least 18 impurities.
                PrintLine(LogFile, "Solute", "Conc", "BalConc", "EqConc")
                ' A feed holding between 1 and 17 impurities raises at Item(d) once d passes the
                ' count. The handler then ends the whole dump, so no later section is written to
                ' that log.
                For d = 1 To 18
                    sSolute = Cases(b).WaterFeeds.Item(s).Impurities.Item(d).Component.Short_Name
                    BalConc = Cases(b).WaterFeeds.Item(s).Impurities.Item(d).Concentration.Value
                    AdjConc = Cases(b).WaterFeeds.Item(s).Impurities.Item(d).Balance_Conc.Value
                    EqConc = Cases(b).WaterFeeds.Item(s).Impurities.Item(d).Equiv_Conc.Value
                    PrintLine(LogFile, sSolute, BalConc.ToString("0.0000"), AdjConc.ToString("0.0000"), EqConc.ToString("0.0000"))
                Next d
            End If
        Next s
        PrintLine(LogFile, "")
        ' WaterFed is a single stream, not a collection like WaterFeeds, and its summary also
        ' includes pH.
        PrintLine(LogFile, " WaterFed ID=" & Cases(b).WaterFed.WaterType_ID)
        PrintLine(LogFile, " WaterFed Water=" & Cases(b).WaterFed.Water_Type)
        PrintLine(LogFile, " WaterFed Flow=" & Cases(b).WaterFed.Flow.Value)
        PrintLine(LogFile, " WaterFed Temp=" & Cases(b).WaterFed.Temperature.Value)
        PrintLine(LogFile, " WaterFed pH=" & Cases(b).WaterFed.pH)
        ' An empty WaterFed list prints no notice at all. The adjusted, rejected and system
        ' streams below log a "missing" line instead.
        If Cases(b).WaterFed.Impurities.Count > 0 Then

            PrintLine(LogFile, "Solute", "Conc", "BalConc", "EqConc")
            For d = 1 To 18
                sSolute = Cases(b).WaterFed.Impurities.Item(d).Component.Short_Name
                BalConc = Cases(b).WaterFed.Impurities.Item(d).Concentration.Value
                AdjConc = Cases(b).WaterFed.Impurities.Item(d).Balance_Conc.Value
                EqConc = Cases(b).WaterFed.Impurities.Item(d).Equiv_Conc.Value
                PrintLine(LogFile, sSolute, BalConc.ToString("0.0000"), AdjConc.ToString("0.0000"), EqConc.ToString("0.0000"))
            Next
        End If

        PrintLine(LogFile, "")
        ' Fed_Adjusted and Fed_Rejected print their ID instead of WaterType_ID and Water_Type, and
        ' print no pH.
        PrintLine(LogFile, " Fed_Adjusted.ID=" & Cases(b).Fed_Adjusted.ID)
        PrintLine(LogFile, " Fed_Adjusted.Flow=" & Cases(b).Fed_Adjusted.Flow.Value)
        PrintLine(LogFile, " Fed_Adjusted.Temp=" & Cases(b).Fed_Adjusted.Temperature.Value)
        If Cases(b).Fed_Adjusted.Impurities.Count > 0 Then

            PrintLine(LogFile, "Solute", "Conc", "BalConc", "EqConc")
            For d = 1 To 18
                sSolute = Cases(b).Fed_Adjusted.Impurities.Item(d).Component.Short_Name
                BalConc = Cases(b).Fed_Adjusted.Impurities.Item(d).Concentration.Value
                AdjConc = Cases(b).Fed_Adjusted.Impurities.Item(d).Balance_Conc.Value
                EqConc = Cases(b).Fed_Adjusted.Impurities.Item(d).Equiv_Conc.Value
                PrintLine(LogFile, sSolute, BalConc.ToString("0.0000"), AdjConc.ToString("0.0000"), EqConc.ToString("0.0000"))
            Next
        Else
            PrintLine(LogFile, " Adjusted feed impurities missing.")
        End If

        PrintLine(LogFile, "")
        PrintLine(LogFile, " Fed_Rejected.ID=" & Cases(b).Fed_Rejected.ID)
        PrintLine(LogFile, " Fed_Rejected.Flow=" & Cases(b).Fed_Rejected.Flow.Value)
        PrintLine(LogFile, " Fed_Rejected.Temp=" & Cases(b).Fed_Rejected.Temperature.Value)
        If Cases(b).Fed_Rejected.Impurities.Count > 0 Then
            PrintLine(LogFile, "Solute", "Conc", "BalConc", "EqConc")
            For d = 1 To 18
                sSolute = Cases(b).Fed_Rejected.Impurities.Item(d).Component.Short_Name
                BalConc = Cases(b).Fed_Rejected.Impurities.Item(d).Concentration.Value
                AdjConc = Cases(b).Fed_Rejected.Impurities.Item(d).Balance_Conc.Value
                EqConc = Cases(b).Fed_Rejected.Impurities.Item(d).Equiv_Conc.Value
                PrintLine(LogFile, sSolute, BalConc.ToString("0.0000"), AdjConc.ToString("0.0000"), EqConc.ToString("0.0000"))
            Next
        Else
            PrintLine(LogFile, " Rejected feed impurities missing.")
        End If

        PrintLine(LogFile, "")
        ' These system values print unrounded, whereas ListSystemData rounds the same ones to one
        ' decimal, so the two dumps can show different digits for one value.
        PrintLine(LogFile, " System Feed TDS=" & Cases(b).RO_System.feed_stream.TDS.Value)
        PrintLine(LogFile, " System Feed WaterID=" & Cases(b).RO_System.feed_stream.WaterType_ID)
        PrintLine(LogFile, " System Feed Flow=" & Cases(b).RO_System.feed_stream.Flow.Value)
        PrintLine(LogFile, " System Feed Temp=" & Cases(b).RO_System.feed_stream.Temperature.Value)
        PrintLine(LogFile, " System Feed Pressure=" & Cases(b).RO_System.feed_stream.Pressure.Value)
        PrintLine(LogFile, " System Recovery=" & Cases(b).RO_System.Recovery)
        PrintLine(LogFile, " System ID=" & Cases(b).RO_System.ID)
        PrintLine(LogFile, " System SName=" & Cases(b).RO_System.SName)
        PrintLine(LogFile, " System Description=" & Cases(b).RO_System.Description)
        PrintLine(LogFile, " System BlendPermeate=" & Cases(b).RO_System.bBlendPermeate)
        PrintLine(LogFile, " System BlendPermeateFlow=" & Cases(b).RO_System.BlendPermeateFlow.Value)
        PrintLine(LogFile, " System EnablePWTdP=" & Cases(b).RO_System.EnablePWTdP)
        PrintLine(LogFile, " System Convergences=" & Cases(b).RO_System.Convergences.Count)
        PrintLine(LogFile, " System Divergences=" & Cases(b).RO_System.Divergences.Count)

        ' Each junction logs its sources and destinations as raw index and type values, exactly as
        ' stored.
        If Cases(b).RO_System.Convergences.Count > 0 Then
            '  Convergences
            For j = 1 To Cases(b).RO_System.Convergences.Count
                ' Item(j) is a positional read, so junctions are numbered in the log by their
                ' place in the collection, not by any stored ID.
                PrintLine(LogFile, " Convergences(" & j & ").Feed1_source_Idx=" & Cases(b).RO_System.Convergences.Item(j).Feed1_source_Idx)
                PrintLine(LogFile, " Convergences(" & j & ").Feed1_source_type=" & Cases(b).RO_System.Convergences.Item(j).Feed1_source_type)
                PrintLine(LogFile, " Convergences(" & j & ").Feed2_source_Idx=" & Cases(b).RO_System.Convergences.Item(j).Feed2_source_Idx)
                PrintLine(LogFile, " Convergences(" & j & ").Feed2_source_type=" & Cases(b).RO_System.Convergences.Item(j).Feed2_source_type)
                PrintLine(LogFile, " Convergences(" & j & ").Out_Destination_Idx=" & Cases(b).RO_System.Convergences.Item(j).Out_Destination_Idx)
                PrintLine(LogFile, " Convergences(" & j & ").Out_Destination_type=" & Cases(b).RO_System.Convergences.Item(j).Out_Destination_type)
            Next
        End If
        If Cases(b).RO_System.Divergences.Count > 0 Then
            ' Divergences
            For j = 1 To Cases(b).RO_System.Divergences.Count
                PrintLine(LogFile, " Divergences(" & j & ").Feed_source_Idx=" & Cases(b).RO_System.Divergences.Item(j).Feed_source_Idx)
                PrintLine(LogFile, " Divergences(" & j & ").Feed_source_type=" & Cases(b).RO_System.Divergences.Item(j).Feed_source_type)
                PrintLine(LogFile, " Divergences(" & j & ").Out1_Destination_Idx=" & Cases(b).RO_System.Divergences.Item(j).Out1_Destination_Idx)
                PrintLine(LogFile, " Divergences(" & j & ").Out1_Destination_type=" & Cases(b).RO_System.Divergences.Item(j).Out1_Destination_type)
                PrintLine(LogFile, " Divergences(" & j & ").Out2_Destination_Idx=" & Cases(b).RO_System.Divergences.Item(j).Out2_Destination_Idx)
                PrintLine(LogFile, " Divergences(" & j & ").Ou2t_Destination_type=" & Cases(b).RO_System.Divergences.Item(j).Out2_Destination_type)
            Next
        End If

        PrintLine(LogFile, "")
        PrintLine(LogFile, "System feed stream:")
        ' The system feed, permeate and concentrate streams each print either a four-column table
        ' or a one-line missing notice. Unlike the stage recycle stream, they have no flow test.
        If Cases(b).RO_System.feed_stream.Impurities.Count > 0 Then
            PrintLine(LogFile, "Solute", "Conc", "BalConc", "EqConc")
            For d = 1 To 18
                sSolute = Cases(b).RO_System.feed_stream.Impurities.Item(d).Component.Short_Name
                BalConc = Cases(b).RO_System.feed_stream.Impurities.Item(d).Concentration.Value
                AdjConc = Cases(b).RO_System.feed_stream.Impurities.Item(d).Balance_Conc.Value
                EqConc = Cases(b).RO_System.feed_stream.Impurities.Item(d).Equiv_Conc.Value
                PrintLine(LogFile, sSolute, BalConc.ToString("0.0000"), AdjConc.ToString("0.0000"), EqConc.ToString("0.0000"))
            Next
            ' With two arguments, the TDS value lands in the next print zone instead of directly
            ' after the equals sign.
            PrintLine(LogFile, "System Feed TDS=", Cases(nCurrentCase).RO_System.feed_stream.TDS.Value)
        Else
            PrintLine(LogFile, " System feed impurities missing.")
        End If

        PrintLine(LogFile, "")
        PrintLine(LogFile, "System permeate stream:")
        If Cases(b).RO_System.permeate_stream.Impurities.Count > 0 Then
            PrintLine(LogFile, "Solute", "Conc", "BalConc", "EqConc")
            For d = 1 To 18
                sSolute = Cases(b).RO_System.permeate_stream.Impurities.Item(d).Component.Short_Name
                BalConc = Cases(b).RO_System.permeate_stream.Impurities.Item(d).Concentration.Value
                AdjConc = Cases(b).RO_System.permeate_stream.Impurities.Item(d).Balance_Conc.Value
                EqConc = Cases(b).RO_System.permeate_stream.Impurities.Item(d).Equiv_Conc.Value
                PrintLine(LogFile, sSolute, BalConc.ToString("0.0000"), AdjConc.ToString("0.0000"), EqConc.ToString("0.0000"))
            Next
        Else
            PrintLine(LogFile, " System permeate impurities missing.")
        End If

        PrintLine(LogFile, "")
        PrintLine(LogFile, "System concentrate stream:")
        If Cases(b).RO_System.Concentrate_Stream.Impurities.Count > 0 Then
            PrintLine(LogFile, "Solute", "Conc", "BalConc", "EqConc")
            For d = 1 To 18
                sSolute = Cases(b).RO_System.Concentrate_Stream.Impurities.Item(d).Component.Short_Name
                BalConc = Cases(b).RO_System.Concentrate_Stream.Impurities.Item(d).Concentration.Value
                AdjConc = Cases(b).RO_System.Concentrate_Stream.Impurities.Item(d).Balance_Conc.Value
                EqConc = Cases(b).RO_System.Concentrate_Stream.Impurities.Item(d).Equiv_Conc.Value
                PrintLine(LogFile, sSolute, BalConc.ToString("0.0000"), AdjConc.ToString("0.0000"), EqConc.ToString("0.0000"))
            Next
        Else
            PrintLine(LogFile, " System concentrate impurities missing.")
        End If
        ' Passes, stages and elements are all walked by 1-based position.
        For p = 1 To Cases(b).RO_System.Passes.Count
            PrintLine(LogFile, "")
            PrintLine(LogFile, " Pass " & p & " FeedWaterID=" & Cases(b).RO_System.Passes(p).feed_stream.WaterType_ID)

            ' Feed stream
            PrintLine(LogFile, " Pass " & p & " Feed TDS=" & Cases(b).RO_System.Passes(p).feed_stream.TDS.Value)
            PrintLine(LogFile, " Pass " & p & " Feed Flow=" & Cases(b).RO_System.Passes(p).feed_stream.Flow.Value)
            PrintLine(LogFile, " Pass " & p & " Feed Temp=" & Cases(b).RO_System.Passes(p).feed_stream.Temperature.Value)

            ' Pump
            PrintLine(LogFile, " Pass " & p & " Pump Eff=" & Cases(b).RO_System.Passes(p).Pump.Efficiency)
            PrintLine(LogFile, " Pass " & p & " Pump Press=" & Cases(b).RO_System.Passes(p).Pump.Pressure.Value)
            PrintLine(LogFile, " Pass " & p & " Pump Power=" & Cases(b).RO_System.Passes(p).Pump.PumpPower.Value)

            ' Feed source
            PrintLine(LogFile, " Pass " & p & " Feed_source_type=" & Cases(b).RO_System.Passes(p).Feed_source_type)
            PrintLine(LogFile, " Pass " & p & " Feed_source_Idx=" & Cases(b).RO_System.Passes(p).Feed_source_Idx)

            ' Permeate & concentrate destinations
            PrintLine(LogFile, " Pass " & p & " Permeate_Target_Type=" & Cases(b).RO_System.Passes(p).Permeate_Target_Type)
            PrintLine(LogFile, " Pass " & p & " Permeate_Target_Idx=" & Cases(b).RO_System.Passes(p).Permeate_Target_Idx)
            PrintLine(LogFile, " Pass " & p & " Concentrate_Target_type=" & Cases(b).RO_System.Passes(p).Concentrate_Target_type)
            PrintLine(LogFile, " Pass " & p & " Concentrate_Target_Idx=" & Cases(b).RO_System.Passes(p).Concentrate_Target_Idx)

            ' Misc pass items
            PrintLine(LogFile, " Pass " & p & " ID=" & Cases(b).RO_System.Passes(p).ID)
            PrintLine(LogFile, " Pass " & p & " Pass_Name=" & Cases(b).RO_System.Passes(p).Pass_Name)
            PrintLine(LogFile, " Pass " & p & " Control_ID=" & Cases(b).RO_System.Passes(p).Control_ID)
            PrintLine(LogFile, " Pass " & p & " PassNum=" & Cases(b).RO_System.Passes(p).PassNum)
            PrintLine(LogFile, " Pass " & p & " TotalArea=" & Cases(b).RO_System.Passes(p).TotalArea.Value)
            PrintLine(LogFile, " Pass " & p & " Recovery=" & Cases(b).RO_System.Passes(p).Recovery)
            PrintLine(LogFile, " Pass " & p & " fouling_factor=" & Cases(b).RO_System.Passes(p).fouling_factor)
            PrintLine(LogFile, " Pass " & p & " ExitPressure=" & Cases(b).RO_System.Passes(p).ExitPressure.Value)
            PrintLine(LogFile, " Pass " & p & " SideStream=" & Cases(b).RO_System.Passes(p).SideStream)
            ' Conc_Ratio appears in this dump only; ListConfigurationData does not print it.
            PrintLine(LogFile, " Pass " & p & " Conc_Ratio=" & Cases(b).RO_System.Passes(p).Conc_Ratio)
            PrintLine(LogFile, " Pass " & p & " RecircOption=" & Cases(b).RO_System.Passes(p).RecircOption)
            PrintLine(LogFile, " Pass " & p & " RecircFrom=" & Cases(b).RO_System.Passes(p).RecircFrom)
            PrintLine(LogFile, " Pass " & p & " StageRecirc=" & Cases(b).RO_System.Passes(p).StageRecirc)
            PrintLine(LogFile, " Pass " & p & " Ave_Flux=" & Cases(b).RO_System.Passes(p).Ave_Flux.Value)
            PrintLine(LogFile, " Pass " & p & " Convergences.Count=" & Cases(b).RO_System.Passes(p).Convergences.Count)
            PrintLine(LogFile, " Pass " & p & " Divergences.Count=" & Cases(b).RO_System.Passes(p).Divergences.Count)
            PrintLine(LogFile, " Pass " & p & " SideFeed.DegasData=" & Cases(b).RO_System.Passes(p).SideFeed.DegasData)
            PrintLine(LogFile, " Pass " & p & " SideFeed.DegasOption=" & Cases(b).RO_System.Passes(p).SideFeed.DegasOption)
            ' Pass-level junctions use the same Convergences(j) and Divergences(j) labels as the
            ' system-level ones. In the log they are told apart only by coming after a Pass
            ' header.
            If Cases(b).RO_System.Passes(p).Convergences.Count > 0 Then
                '  Convergences
                For j = 1 To Cases(b).RO_System.Passes(p).Convergences.Count
                    PrintLine(LogFile, " Convergences(" & j & ").Feed1_source_Idx=" & Cases(b).RO_System.Passes(p).Convergences.Item(j).Feed1_source_Idx)
                    PrintLine(LogFile, " Convergences(" & j & ").Feed1_source_type=" & Cases(b).RO_System.Passes(p).Convergences.Item(j).Feed1_source_type)
                    PrintLine(LogFile, " Convergences(" & j & ").Feed2_source_Idx=" & Cases(b).RO_System.Passes(p).Convergences.Item(j).Feed2_source_Idx)
                    PrintLine(LogFile, " Convergences(" & j & ").Feed2_source_type=" & Cases(b).RO_System.Passes(p).Convergences.Item(j).Feed2_source_type)
                    PrintLine(LogFile, " Convergences(" & j & ").Out_Destination_Idx=" & Cases(b).RO_System.Passes(p).Convergences.Item(j).Out_Destination_Idx)
                    PrintLine(LogFile, " Convergences(" & j & ").Out_Destination_type=" & Cases(b).RO_System.Passes(p).Convergences.Item(j).Out_Destination_type)
                Next
            End If
            If Cases(b).RO_System.Passes(p).Divergences.Count > 0 Then
                ' Divergences
                For j = 1 To Cases(b).RO_System.Passes(p).Divergences.Count
                    PrintLine(LogFile, " Divergences(" & j & ").Feed_source_Idx=" & Cases(b).RO_System.Passes(p).Divergences.Item(j).Feed_source_Idx)
                    PrintLine(LogFile, " Divergences(" & j & ").Feed_source_type=" & Cases(b).RO_System.Passes(p).Divergences.Item(j).Feed_source_type)
                    PrintLine(LogFile, " Divergences(" & j & ").Out1_Destination_Idx=" & Cases(b).RO_System.Passes(p).Divergences.Item(j).Out1_Destination_Idx)
                    PrintLine(LogFile, " Divergences(" & j & ").Out1_Destination_type=" & Cases(b).RO_System.Passes(p).Divergences.Item(j).Out1_Destination_type)
                    PrintLine(LogFile, " Divergences(" & j & ").Out2_Destination_Idx=" & Cases(b).RO_System.Passes(p).Divergences.Item(j).Out2_Destination_Idx)
                    PrintLine(LogFile, " Divergences(" & j & ").Out2_Destination_type=" & Cases(b).RO_System.Passes(p).Divergences.Item(j).Out2_Destination_type)
                Next
            End If

            PrintLine(LogFile, "")
            PrintLine(LogFile, "Pass permeate stream:")
            ' Pass-level notices name the pass number, so an empty list can be traced to one pass.
            ' The system-level notices above carry no number.
            If Cases(b).RO_System.Passes(p).permeate_stream.Impurities.Count > 0 Then
                PrintLine(LogFile, "Solute", "Conc", "BalConc", "EqConc")
                For d = 1 To 18
                    sSolute = Cases(b).RO_System.Passes(p).permeate_stream.Impurities.Item(d).Component.Short_Name
                    BalConc = Cases(b).RO_System.Passes(p).permeate_stream.Impurities.Item(d).Concentration.Value
                    AdjConc = Cases(b).RO_System.Passes(p).permeate_stream.Impurities.Item(d).Balance_Conc.Value
                    EqConc = Cases(b).RO_System.Passes(p).permeate_stream.Impurities.Item(d).Equiv_Conc.Value
                    PrintLine(LogFile, sSolute, BalConc.ToString("0.0000"), AdjConc.ToString("0.0000"), EqConc.ToString("0.0000"))
                Next
            Else
                PrintLine(LogFile, " Pass " & p & " does not have a permeate impurities collection.")
            End If

            PrintLine(LogFile, "")
            PrintLine(LogFile, "Pass concentrate stream:")
            If Cases(b).RO_System.Passes(p).Concentrate_Stream.Impurities.Count > 0 Then
                PrintLine(LogFile, "Solute", "Conc", "BalConc", "EqConc")
                For d = 1 To 18
                    sSolute = Cases(b).RO_System.Passes(p).Concentrate_Stream.Impurities.Item(d).Component.Short_Name
                    BalConc = Cases(b).RO_System.Passes(p).Concentrate_Stream.Impurities.Item(d).Concentration.Value
                    AdjConc = Cases(b).RO_System.Passes(p).Concentrate_Stream.Impurities.Item(d).Balance_Conc.Value
                    EqConc = Cases(b).RO_System.Passes(p).Concentrate_Stream.Impurities.Item(d).Equiv_Conc.Value
                    PrintLine(LogFile, sSolute, BalConc.ToString("0.0000"), AdjConc.ToString("0.0000"), EqConc.ToString("0.0000"))
                Next
            Else
                PrintLine(LogFile, " Pass " & p & " does not have a Concentrate impurities collection.")
            End If

            PrintLine(LogFile, "")
            PrintLine(LogFile, "Pass feed stream:")
            ' The pass feed table comes after the permeate and concentrate tables, while the
            ' system block prints the feed first.
            If Cases(b).RO_System.Passes(p).feed_stream.Impurities.Count > 0 Then
                PrintLine(LogFile, "Solute", "Conc", "BalConc", "EqConc")
                For d = 1 To 18
                    sSolute = Cases(b).RO_System.Passes(p).feed_stream.Impurities.Item(d).Component.Short_Name
                    BalConc = Cases(b).RO_System.Passes(p).feed_stream.Impurities.Item(d).Concentration.Value
                    AdjConc = Cases(b).RO_System.Passes(p).feed_stream.Impurities.Item(d).Balance_Conc.Value
                    EqConc = Cases(b).RO_System.Passes(p).feed_stream.Impurities.Item(d).Equiv_Conc.Value
                    PrintLine(LogFile, sSolute, BalConc.ToString("0.0000"), AdjConc.ToString("0.0000"), EqConc.ToString("0.0000"))
                Next
            Else
                PrintLine(LogFile, " Pass " & p & " does not have a feed impurities collection.")
            End If
            ' For each stage, its summary lines, its four stream tables and then the elements of
            ' vessel 1 are all written before the next stage starts.
            For s = 1 To Cases(b).RO_System.Passes(p).Stages.Count
                PrintLine(LogFile, "")
                PrintLine(LogFile, " Stage " & s & " FeedWaterID=" & Cases(b).RO_System.Passes(p).Stages(s).feed_stream.WaterType_ID)
                PrintLine(LogFile, " Stage " & s & " Feed TDS=" & Cases(b).RO_System.Passes(p).Stages(s).feed_stream.TDS.Value)
                PrintLine(LogFile, " Stage " & s & " Feed Flow=" & Cases(b).RO_System.Passes(p).Stages(s).feed_stream.Flow.Value)
                PrintLine(LogFile, " Stage " & s & " Feed Temp=" & Cases(b).RO_System.Passes(p).Stages(s).feed_stream.Temperature.Value)
                ' Stage feed lines include Pressure, which the pass feed lines above do not print.
                PrintLine(LogFile, " Stage " & s & " Feed Press=" & Cases(b).RO_System.Passes(p).Stages(s).feed_stream.Pressure.Value)

                ' Feed pressure
                PrintLine(LogFile, " Stage " & s & " Pump Press=" & Cases(b).RO_System.Passes(p).Stages(s).BoosterPump.Pressure.Value)
                PrintLine(LogFile, " Stage " & s & " Pump Power=" & Cases(b).RO_System.Passes(p).Stages(s).BoosterPump.PumpPower.Value)
                PrintLine(LogFile, " Stage " & s & " Pump Eff=" & Cases(b).RO_System.Passes(p).Stages(s).BoosterPump.Efficiency)
                ' The option value prints after the pump values, which are written whatever the
                ' option holds.
                PrintLine(LogFile, " Stage " & s & " Pump Opt=" & Cases(b).RO_System.Passes(p).Stages(s).BoosterPumpOption)

                ' Backpressure
                PrintLine(LogFile, " Stage " & s & " BackP=" & Cases(b).RO_System.Passes(p).Stages(s).BackPressure.Value)

                ' Pressure Drop
                PrintLine(LogFile, " Stage " & s & " PDrop=" & Cases(b).RO_System.Passes(p).Stages(s).PressDropInPlumbing.Value)

                ' Feed source
                PrintLine(LogFile, " Stage " & s & " Feed_source_Idx=" & Cases(b).RO_System.Passes(p).Stages(s).Feed_source_Idx)
                PrintLine(LogFile, " Stage " & s & " Feed_source_type=" & Cases(b).RO_System.Passes(p).Stages(s).Feed_source_type)

                ' Permeate & concentrate destinations
                PrintLine(LogFile, " Stage " & s & " Concentrate_Destination_Idx=" & Cases(b).RO_System.Passes(p).Stages(s).Concentrate_Destination_Idx)
                PrintLine(LogFile, " Stage " & s & " Concentrate_Destination_type=" & Cases(b).RO_System.Passes(p).Stages(s).Concentrate_destination_type)
                PrintLine(LogFile, " Stage " & s & " Permeate_Destination_Idx=" & Cases(b).RO_System.Passes(p).Stages(s).Permeate_Destination_Idx)
                PrintLine(LogFile, " Stage " & s & " Permeate_Destination_type=" & Cases(b).RO_System.Passes(p).Stages(s).permeate_destination_type)

                ' Recirc rate
                PrintLine(LogFile, " Stage " & s & " RecircleStream.Flow=" & Cases(b).RO_System.Passes(p).Stages(s).RecircleStream.Flow.Value)

                PrintLine(LogFile, "")
                PrintLine(LogFile, "Stage feed stream:")
                If Cases(b).RO_System.Passes(p).Stages(s).feed_stream.Impurities.Count > 0 Then
                    PrintLine(LogFile, "Solute", "Conc", "BalConc", "EqConc")
                    For d = 1 To 18
                        sSolute = Cases(b).RO_System.Passes(p).Stages(s).feed_stream.Impurities.Item(d).Component.Short_Name
                        BalConc = Cases(b).RO_System.Passes(p).Stages(s).feed_stream.Impurities.Item(d).Concentration.Value
                        AdjConc = Cases(b).RO_System.Passes(p).Stages(s).feed_stream.Impurities.Item(d).Balance_Conc.Value
                        EqConc = Cases(b).RO_System.Passes(p).Stages(s).feed_stream.Impurities.Item(d).Equiv_Conc.Value
                        PrintLine(LogFile, sSolute, BalConc.ToString("0.0000"), AdjConc.ToString("0.0000"), EqConc.ToString("0.0000"))
                    Next
                Else
                    PrintLine(LogFile, " Stage " & s & " feed impurities missing.")
                End If

                PrintLine(LogFile, "")
                PrintLine(LogFile, "Stage permeate stream:")
                If Cases(b).RO_System.Passes(p).Stages(s).permeate_stream.Impurities.Count > 0 Then
                    PrintLine(LogFile, "Solute", "Conc", "BalConc", "EqConc")
                    For d = 1 To 18
                        sSolute = Cases(b).RO_System.Passes(p).Stages(s).permeate_stream.Impurities.Item(d).Component.Short_Name
                        BalConc = Cases(b).RO_System.Passes(p).Stages(s).permeate_stream.Impurities.Item(d).Concentration.Value
                        AdjConc = Cases(b).RO_System.Passes(p).Stages(s).permeate_stream.Impurities.Item(d).Balance_Conc.Value
                        EqConc = Cases(b).RO_System.Passes(p).Stages(s).permeate_stream.Impurities.Item(d).Equiv_Conc.Value
                        PrintLine(LogFile, sSolute, BalConc.ToString("0.0000"), AdjConc.ToString("0.0000"), EqConc.ToString("0.0000"))
                    Next
                Else
                    PrintLine(LogFile, " Stage " & s & " permeate impurities missing.")
                End If

                PrintLine(LogFile, "")
                PrintLine(LogFile, "Stage concentrate stream:")
                If Cases(b).RO_System.Passes(p).Stages(s).Concentrate_Stream.Impurities.Count > 0 Then
                    PrintLine(LogFile, "Solute", "Conc", "BalConc", "EqConc")
                    For d = 1 To 18
                        sSolute = Cases(b).RO_System.Passes(p).Stages(s).Concentrate_Stream.Impurities.Item(d).Component.Short_Name
                        BalConc = Cases(b).RO_System.Passes(p).Stages(s).Concentrate_Stream.Impurities.Item(d).Concentration.Value
                        AdjConc = Cases(b).RO_System.Passes(p).Stages(s).Concentrate_Stream.Impurities.Item(d).Balance_Conc.Value
                        EqConc = Cases(b).RO_System.Passes(p).Stages(s).Concentrate_Stream.Impurities.Item(d).Equiv_Conc.Value
                        PrintLine(LogFile, sSolute, BalConc.ToString("0.0000"), AdjConc.ToString("0.0000"), EqConc.ToString("0.0000"))
                    Next
                Else
                    PrintLine(LogFile, " Stage " & s & " Concentrate impurities missing.")
                End If

                PrintLine(LogFile, "")
                PrintLine(LogFile, "Stage recircle stream:")
                ' The recycle stream is the only one whose missing notice depends on its flow as
                ' well as on its list being empty.
                If Cases(b).RO_System.Passes(p).Stages(s).RecircleStream.Impurities.Count > 0 Then
                    PrintLine(LogFile, "Solute", "Conc", "BalConc", "EqConc")
                    For d = 1 To 18
                        sSolute = Cases(b).RO_System.Passes(p).Stages(s).RecircleStream.Impurities.Item(d).Component.Short_Name
                        BalConc = Cases(b).RO_System.Passes(p).Stages(s).RecircleStream.Impurities.Item(d).Concentration.Value
                        AdjConc = Cases(b).RO_System.Passes(p).Stages(s).RecircleStream.Impurities.Item(d).Balance_Conc.Value
                        EqConc = Cases(b).RO_System.Passes(p).Stages(s).RecircleStream.Impurities.Item(d).Equiv_Conc.Value
                        PrintLine(LogFile, sSolute, BalConc.ToString("0.0000"), AdjConc.ToString("0.0000"), EqConc.ToString("0.0000"))
                    Next
                ElseIf Cases(b).RO_System.Passes(p).Stages(s).RecircleStream.Flow.Value > 0 Then
                    PrintLine(LogFile, " Stage " & s & " RecircleStream impurities missing.")
                End If
                PrintLine(LogFile, "")
                PrintLine(LogFile, " NumPVs=" & Cases(b).RO_System.Passes(p).Stages(s).Num_PVs)
                ' Num_Elements is the stored property, while the loop below runs over
                ' Elements.Count, so the dump can show the two disagreeing.
                PrintLine(LogFile, " NumElements=" & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Num_Elements)

                ' Only vessel 1 of each stage is walked. The three vessel stream counts are
                ' repeated before every element, and always describe vessel 1.
                For e = 1 To Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements.Count
                    ' These three lines give only the impurity counts of vessel 1's own streams,
                    ' and no table follows them.
                    PrintLine(LogFile, " PV feed_stream count: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).feed_stream.Impurities.Count)
                    PrintLine(LogFile, " PV conc_stream count: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Concentrate_Stream.Impurities.Count)
                    PrintLine(LogFile, " PV perm_stream count: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).permeate_stream.Impurities.Count)
                    PrintLine(LogFile, "")

                    ' The element fields match ListElementData plus PathLength and BaseProduct.
                    ' They run over every element e of vessel 1 instead of element 1 only.
                    PrintLine(LogFile, " Element(" & e & ") Type : " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Ele_Type)
                    PrintLine(LogFile, " Element AdapterID: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).AdapterID)
                    PrintLine(LogFile, " Element AdapterLength: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).AdapterLength)
                    PrintLine(LogFile, " Element AvgLengthFactor: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).AvgLengthFactor)
                    PrintLine(LogFile, " Element brineThickness: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).brineThickness.Value & "[" & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).brineThickness.Unit_Index & "]")
                    ' PathLength prints its Value with no unit index, unlike brineThickness above
                    ' it.
                    PrintLine(LogFile, " Element PathLength: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).pathLength.Value)
                    PrintLine(LogFile, " Element ByPassFlowFactor: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).ByPassFlowFactor)
                    PrintLine(LogFile, " Element Diff_Pressure_Coefficient: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Diff_Pressure_Coefficient)
                    PrintLine(LogFile, " Element Diff_Pressure_Exponent: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Diff_Pressure_Exponent)
                    PrintLine(LogFile, " Element Effective_Surface_Area: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Effective_Surface_Area.Value & "[" & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Effective_Surface_Area.Unit_Index & "]")
                    PrintLine(LogFile, " Element Hydraulic_Diameter: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Hydraulic_Diameter.Value & "[" & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Hydraulic_Diameter.Unit_Index & "]")
                    PrintLine(LogFile, " Element InterConnID: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).InterConnID)
                    PrintLine(LogFile, " Element InterConnLength: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).InterConnLength)
                    PrintLine(LogFile, " Element Leaf_Length: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Leaf_Length.Value & "[" & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Leaf_Length.Unit_Index & "]")
                    PrintLine(LogFile, " Element PolarizationCoefficient: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).PolarizationCoefficient)
                    PrintLine(LogFile, " Element PolarizationExponent: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).PolarizationExponent)
                    PrintLine(LogFile, " Element PressDropCoefficient: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).PressDropCoefficient)
                    PrintLine(LogFile, " Element pressure_limit: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).pressure_limit.Value)
                    PrintLine(LogFile, " Element ProdName: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).ProdName)
                    PrintLine(LogFile, " Element BaseProduct: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).sBaseProduct)
                    PrintLine(LogFile, " Element PWTID: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).PWTID)
                    PrintLine(LogFile, " Element PWTLength: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).PWTLength)

                    PrintLine(LogFile, "")
                    ' A_value is the only membrane value printed with a unit index; the rest print
                    ' bare.
                    PrintLine(LogFile, " Membrane A-value: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.A_value.Value & "[" & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.A_value.Unit_Index & "]")
                    PrintLine(LogFile, " Membrane BVal_pH_CO_A: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.BVal_pH_CO_A)
                    PrintLine(LogFile, " Membrane BVal_pH_CO_B: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.BVal_pH_CO_B)
                    PrintLine(LogFile, " Membrane BVal_pH_CO_C: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.BVal_pH_CO_C)
                    PrintLine(LogFile, " Membrane BVal_pH_CO_D: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.BVal_pH_CO_D)
                    PrintLine(LogFile, " Membrane BVal_pH_CO_E: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.BVal_pH_CO_E)
                    PrintLine(LogFile, " Membrane BVal_pH_CO_F: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.BVal_pH_CO_F)
                    PrintLine(LogFile, " Membrane BVal_pH_CO_G: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.BVal_pH_CO_G)
                    PrintLine(LogFile, " Membrane BVal_pH_CO_CalcType: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.BVal_pH_CO_CalcType)
                    PrintLine(LogFile, " Membrane ID: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.ID)
                    PrintLine(LogFile, " Membrane CaIndex: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.CaIndex)
                    PrintLine(LogFile, " Membrane CanCalcBoron: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.CanCalcBoron)
                    PrintLine(LogFile, " Membrane CanCalcPhos: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.CanCalcPhos)
                    PrintLine(LogFile, " Membrane fouling_factor: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.fouling_factor)
                    PrintLine(LogFile, " Membrane initial_performance_factor: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.initial_performance_factor)
                    PrintLine(LogFile, " Membrane leakage_factor: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.leakage_factor)
                    PrintLine(LogFile, " Membrane MgIndex: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.MgIndex)
                    PrintLine(LogFile, " Membrane MiscCheck: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.MiscCheck)
                    PrintLine(LogFile, " Membrane MType: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.MType)
                    PrintLine(LogFile, " Membrane MTypeCode: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.MTypeCode)
                    PrintLine(LogFile, " Membrane NaIndex: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.NaIndex)
                    PrintLine(LogFile, " Membrane PercentPolySulfoneSolids: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.dPercentPolySulfoneSolids)
                    ' The membrane's pressure_limit is printed without .Value, while the element's
                    ' pressure_limit above is read through .Value, so the two lines come from
                    ' differently shaped members.
                    PrintLine(LogFile, " Membrane pressure_limit: " & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.pressure_limit)

                    ' Each B-value stream has a summary Bvalue plus indexed items. Items 1 to 18
                    ' must all exist or the dump stops here.
                    PrintLine(LogFile, " Membrane.B_value_Na_stream.Bvalue=" & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.B_value_Na_stream.Bvalue.Qty.Value)
                    PrintLine(LogFile, " Membrane.B_value_Mg_stream.Bvalue=" & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.B_value_Mg_stream.Bvalue.Qty.Value)
                    PrintLine(LogFile, " Membrane.B_value_Ca_stream.Bvalue=" & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.B_value_Ca_stream.Bvalue.Qty.Value)

                    PrintLine(LogFile, "")
                    For d = 1 To 18
                        ' Only the quantity of each item is logged, without its index, so rows are
                        ' identified by their order from 1 to 18.
                        PrintLine(LogFile, " Na B-val=" & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.B_value_Na_stream.Item(d).Qty.Value)
                    Next d

                    PrintLine(LogFile, "")
                    ' The Mg and Ca lists follow the same rule as Na: items 1 to 18 must exist.
                    ' The three lists are printed one after another, not side by side.
                    For d = 1 To 18
                        PrintLine(LogFile, " Mg B-val=" & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.B_value_Mg_stream.Item(d).Qty.Value)
                    Next d

                    PrintLine(LogFile, "")
                    For d = 1 To 18
                        PrintLine(LogFile, " Ca B-val=" & Cases(b).RO_System.Passes(p).Stages(s).PressureVessels(1).Elements(e).Membrane.B_value_Ca_stream.Item(d).Qty.Value)
                    Next d
                Next e
            Next s
        Next p

        ' The footer is written only when every section succeeded. The error path skips it, so a
        ' log without this footer marks a dump that stopped early.
        PrintLine(LogFile, "")
        PrintLine(LogFile, "*********************************")
        PrintLine(LogFile, "End of oRosaProject:WriteContent.")
        PrintLine(LogFile, "*********************************")
        PrintLine(LogFile, "")
        ' Exit Sub stops a finished dump from falling through into the handler and logging an
        ' exception that never happened.
        Exit Sub

ErrHandler:
        ' The description goes to the log and to EH.colMsg. The error is not raised again, so the
        ' caller sees a normal return even when the dump stopped early.
        PrintLine(LogFile, "*Exception cRosaProject.WriteContent: " & Err.Description)
        EH.colMsg.Add(Err.Description)
    End Sub
#End Region
End Class
