''' <summary>
''' Writes diagnostic text dumps of water streams and stage settings to the log file numbered
''' LogFile using PrintLine, so every method needs that file already open for output. LogStream
''' walks a project item from its water feeds down through the RO system's first pass and, for each
''' stage, that stage's first pressure vessel and first element, printing each stream's ID and first
''' 18 impurity concentrations. WaterOnly prints one stream and traps its own errors. LogStream and
''' StageDump have no handler, so a missing object or index raises to the caller after partial
''' output has already been written.
''' </summary>
Public Class cStreamDump

    ''' <summary>
    ''' sLocation is only echoed into the banner so that several dumps in one log can be told apart;
    ''' it does not change what is printed. Output order is fixed: WaterFed, each WaterFeeds entry,
    ''' Fed_Adjusted, Fed_Rejected, the system streams, the pass 1 streams, then the streams of each
    ''' stage.
    ''' </summary>
    Public Shared Sub LogStream(ByVal oPI As cROSAProjItem, ByVal sLocation As String)
        PrintLine(LogFile, "")
        PrintLine(LogFile, "----------------------------------------------------------------------")
        PrintLine(LogFile, "cStreamDump:LogStream" & " Location: " & sLocation)
        PrintLine(LogFile, "----------------------------------------------------------------------")
        PrintLine(LogFile, "")

        PrintLine(LogFile, "WaterFed Stream ID: " & oPI.WaterFed.ID)

        ' C1 and C2 are Int16 counters reused across loops. C1 indexes impurities, and WaterFeeds
        ' in the first nested loop. C2 indexes stages, and impurities inside the WaterFeeds loop.
        Dim C1, C2 As Int16

        ' Impurities is read with indexes 1 through 18, so each stream must hold at least 18
        ' entries; fewer raises an index error here, and no handler catches it.
        For C1 = 1 To 18
            PrintLine(LogFile, " WaterFed Conc: " & oPI.WaterFed.Impurities(C1).Component.Short_Name & "=" & oPI.WaterFed.Impurities(C1).Concentration.Value)
        Next

        PrintLine(LogFile, "oPI.WaterFeeds.Count=" & oPI.WaterFeeds.Count)

        ' This is a 1-based loop over WaterFeeds; when Count is 0 the body never runs and only the
        ' count line appears.
        For C1 = 1 To oPI.WaterFeeds.Count
            PrintLine(LogFile, "")
            PrintLine(LogFile, "WaterFeeds(" & C1 & ")ID=" & oPI.WaterFeeds(C1).ID)
            For C2 = 1 To 18
                PrintLine(LogFile, " Conc: " & oPI.WaterFeeds(C1).Impurities(C2).Component.Short_Name & "=" & oPI.WaterFeeds(C1).Impurities(C2).Concentration.Value)
            Next
        Next

        PrintLine(LogFile, "")
        PrintLine(LogFile, "Fed_Adjusted Stream ID: " & oPI.Fed_Adjusted.ID)
        For C1 = 1 To 18
            PrintLine(LogFile, " Fed_Adjusted Conc: " & oPI.Fed_Adjusted.Impurities(C1).Component.Short_Name & "=" & oPI.Fed_Adjusted.Impurities(C1).Concentration.Value)
        Next

        PrintLine(LogFile, "")
        PrintLine(LogFile, "Fed_Rejected Stream ID: " & oPI.Fed_Rejected.ID)
        For C1 = 1 To 18
            PrintLine(LogFile, " Fed_Rejected Conc: " & oPI.Fed_Rejected.Impurities(C1).Component.Short_Name & "=" & oPI.Fed_Rejected.Impurities(C1).Concentration.Value)
        Next

        PrintLine(LogFile, "")
        PrintLine(LogFile, "SYSTEM Conc Stream ID: " & oPI.RO_System.Concentrate_Stream.ID)
        For C1 = 1 To 18
            PrintLine(LogFile, " System Conc: " & oPI.RO_System.Concentrate_Stream.Impurities(C1).Component.Short_Name & "=" & oPI.RO_System.Concentrate_Stream.Impurities(C1).Concentration.Value)
        Next

        PrintLine(LogFile, "")
        PrintLine(LogFile, "SYSTEM Feed Stream ID: " & oPI.RO_System.feed_stream.ID)
        For C1 = 1 To 18
            PrintLine(LogFile, " System Feed: " & oPI.RO_System.feed_stream.Impurities(C1).Component.Short_Name & "=" & oPI.RO_System.feed_stream.Impurities(C1).Concentration.Value)
        Next

        PrintLine(LogFile, "")
        PrintLine(LogFile, "SYSTEM Perm Stream ID: " & oPI.RO_System.permeate_stream.ID)
        For C1 = 1 To 18
            PrintLine(LogFile, " System Perm: " & oPI.RO_System.permeate_stream.Impurities(C1).Component.Short_Name & "=" & oPI.RO_System.permeate_stream.Impurities(C1).Concentration.Value)
        Next

        PrintLine(LogFile, "")
        ' Only Passes(1) is dumped, so any further passes in RO_System do not appear in the log.
        PrintLine(LogFile, "PASS Conc Stream ID: " & oPI.RO_System.Passes(1).Concentrate_Stream.ID)
        For C1 = 1 To 18
            PrintLine(LogFile, " Pass Conc: " & oPI.RO_System.Passes(1).Concentrate_Stream.Impurities(C1).Component.Short_Name & "=" & oPI.RO_System.Passes(1).Concentrate_Stream.Impurities(C1).Concentration.Value)
        Next

        PrintLine(LogFile, "")
        PrintLine(LogFile, "PASS Feed Stream ID: " & oPI.RO_System.Passes(1).feed_stream.ID)
        For C1 = 1 To 18
            PrintLine(LogFile, " Pass Feed: " & oPI.RO_System.Passes(1).feed_stream.Impurities(C1).Component.Short_Name & "=" & oPI.RO_System.Passes(1).feed_stream.Impurities(C1).Concentration.Value)
        Next

        PrintLine(LogFile, "")
        PrintLine(LogFile, "PASS Perm Stream ID: " & oPI.RO_System.Passes(1).permeate_stream.ID)
        For C1 = 1 To 18
            PrintLine(LogFile, " Pass Perm: " & oPI.RO_System.Passes(1).permeate_stream.Impurities(C1).Component.Short_Name & "=" & oPI.RO_System.Passes(1).permeate_stream.Impurities(C1).Concentration.Value)
        Next
        ' For each stage of pass 1, the stage's concentrate, feed and permeate streams are
        ' printed, followed by the same three streams of its first pressure vessel and of that
        ' vessel's first element. For example, with 2 stages this block emits 18 stream sections,
        ' each made of a blank line, an ID line and 18 concentration lines.
        For C2 = 1 To oPI.RO_System.Passes(1).Stages.Count
            PrintLine(LogFile, "")
            PrintLine(LogFile, "STAGE#" & C2 & " Conc Stream ID: " & oPI.RO_System.Passes(1).Stages(C2).Concentrate_Stream.ID)
            For C1 = 1 To 18
                PrintLine(LogFile, " Stage Conc: " & oPI.RO_System.Passes(1).Stages(C2).Concentrate_Stream.Impurities(C1).Component.Short_Name & "=" & oPI.RO_System.Passes(1).Stages(C2).Concentrate_Stream.Impurities(C1).Concentration.Value)
            Next
            PrintLine(LogFile, "")
            PrintLine(LogFile, "STAGE#" & C2 & " Feed Stream ID: " & oPI.RO_System.Passes(1).Stages(C2).feed_stream.ID)
            For C1 = 1 To 18
                PrintLine(LogFile, " Stage Feed: " & oPI.RO_System.Passes(1).Stages(C2).feed_stream.Impurities(C1).Component.Short_Name & "=" & oPI.RO_System.Passes(1).Stages(C2).feed_stream.Impurities(C1).Concentration.Value)
            Next
            PrintLine(LogFile, "")
            PrintLine(LogFile, "STAGE#" & C2 & " Perm Stream ID: " & oPI.RO_System.Passes(1).Stages(C2).permeate_stream.ID)
            For C1 = 1 To 18
                PrintLine(LogFile, " Stage Perm: " & oPI.RO_System.Passes(1).Stages(C2).permeate_stream.Impurities(C1).Component.Short_Name & "=" & oPI.RO_System.Passes(1).Stages(C2).permeate_stream.Impurities(C1).Concentration.Value)
            Next
            'now do PV's
            PrintLine(LogFile, "")
            ' Only PressureVessels(1) is read, so other vessels in the stage are not shown; a
            ' stage with no vessels raises here.
            PrintLine(LogFile, "PV Conc Stream ID: " & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).Concentrate_Stream.ID)
            For C1 = 1 To 18
                PrintLine(LogFile, " PV Conc: " & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).Concentrate_Stream.Impurities(C1).Component.Short_Name & "=" & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).Concentrate_Stream.Impurities(C1).Concentration.Value)
            Next
            PrintLine(LogFile, "")
            PrintLine(LogFile, "PV Feed Stream ID: " & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).feed_stream.ID)
            For C1 = 1 To 18
                PrintLine(LogFile, " PV Feed: " & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).feed_stream.Impurities(C1).Component.Short_Name & "=" & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).feed_stream.Impurities(C1).Concentration.Value)
            Next
            PrintLine(LogFile, "")
            PrintLine(LogFile, "PV Perm Stream ID: " & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).permeate_stream.ID)
            For C1 = 1 To 18
                PrintLine(LogFile, " PV Perm: " & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).permeate_stream.Impurities(C1).Component.Short_Name & "=" & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).permeate_stream.Impurities(C1).Concentration.Value)
            Next
            'now do element
            PrintLine(LogFile, "")
            ' Likewise, only Elements(1) of that first vessel is dumped.
            PrintLine(LogFile, "Element Conc Stream ID: " & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).Elements(1).Concentrate_Stream.ID)
            For C1 = 1 To 18
                PrintLine(LogFile, " Element Conc: " & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).Elements(1).Concentrate_Stream.Impurities(C1).Component.Short_Name & "=" & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).Elements(1).Concentrate_Stream.Impurities(C1).Concentration.Value)
            Next
            PrintLine(LogFile, "")
            PrintLine(LogFile, "Element Feed Stream ID: " & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).Elements(1).feed_stream.ID)
            For C1 = 1 To 18
                PrintLine(LogFile, " Element Feed: " & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).Elements(1).feed_stream.Impurities(C1).Component.Short_Name & "=" & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).Elements(1).feed_stream.Impurities(C1).Concentration.Value)
            Next

            PrintLine(LogFile, "")
            PrintLine(LogFile, "Element Perm Stream ID: " & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).Elements(1).permeate_stream.ID)
            For C1 = 1 To 18
                PrintLine(LogFile, " Element Perm: " & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).Elements(1).permeate_stream.Impurities(C1).Component.Short_Name & "=" & oPI.RO_System.Passes(1).Stages(C2).PressureVessels(1).Elements(1).permeate_stream.Impurities(C1).Concentration.Value)
            Next
        Next

        PrintLine(LogFile, "")
    End Sub

    ''' <summary>
    ''' Prints a single stream: its owner, the first 18 impurity concentrations, then flow, TDS and
    ''' temperature. Each value is taken from .Value and turned into text by the &amp; operator.
    ''' </summary>
    Public Shared Sub WaterOnly(ByVal oW As cWater)
        ' Any runtime error in the body, such as oW being Nothing or Impurities holding fewer than
        ' 18 entries, jumps to NoStream. Lines printed before the failure stay in the log, so a
        ' dump may end partway.
        On Error GoTo NoStream
        Dim I As Int16
        PrintLine(LogFile, "")
        PrintLine(LogFile, "STREAMDUMP Stream owner: " & oW.MyOwner)
        For I = 1 To 18
            PrintLine(LogFile, " " & oW.Impurities(I).Component.Short_Name & "=" & oW.Impurities(I).Concentration.Value)
        Next
        PrintLine(LogFile, " Flow=" & oW.Flow.Value)
        PrintLine(LogFile, " TDS=" & oW.TDS.Value)
        PrintLine(LogFile, " Temp=" & oW.Temperature.Value)
        PrintLine(LogFile, "")

        ' Exit Sub keeps the normal path from falling through into the handler below.
        Exit Sub
' The handler writes the error text to the log, adds the same text to EH.colMsg, and then returns
' without raising the error again.
NoStream:
        PrintLine(LogFile, "*Exception in cStreamDump:waterOnly: " & Err.Description)
        EH.colMsg.Add(Err.Description)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Prints one stage's properties as Name=value lines. Efficiency, the Idx and type fields,
    ''' RecircleFrom, RecircleRatio and Stage_Name are concatenated directly, while the others are
    ''' read through .Value. With no error handler, a Nothing S or BoosterPump raises to the caller
    ''' after any lines already written. No trailing blank line is added, unlike the other dumps.
    ''' </summary>
    Public Shared Sub StageDump(ByVal S As cStage)
        PrintLine(LogFile, "")
        PrintLine(LogFile, "Info on Stage: " & S.ID)
        PrintLine(LogFile, "Ave_Flux=" & S.Ave_Flux.Value)
        PrintLine(LogFile, "BackPressure=" & S.BackPressure.Value)
        PrintLine(LogFile, "BoosterPump.Control_ID=" & S.BoosterPump.Control_ID)
        PrintLine(LogFile, "BoosterPump.Efficiency=" & S.BoosterPump.Efficiency)
        PrintLine(LogFile, "BoosterPump.Pressure=" & S.BoosterPump.Pressure.Value)
        PrintLine(LogFile, "BoosterPump.PumpPower=" & S.BoosterPump.PumpPower.Value)
        PrintLine(LogFile, "Concentrate_Destination_Idx=" & S.Concentrate_Destination_Idx)
        PrintLine(LogFile, "Concentrate_Destination_type=" & S.Concentrate_destination_type)
        PrintLine(LogFile, "Feed_source_Idx=" & S.Feed_source_Idx)
        PrintLine(LogFile, "Feed_source_type=" & S.Feed_source_type)
        PrintLine(LogFile, "Permeate_Destination_Idx=" & S.Permeate_Destination_Idx)
        PrintLine(LogFile, "Permeate_Destination_type=" & S.permeate_destination_type)
        PrintLine(LogFile, "PressDropInPlumbing=" & S.PressDropInPlumbing.Value)
        PrintLine(LogFile, "RecircleFrom=" & S.RecircleFrom)
        PrintLine(LogFile, "RecircleRatio=" & S.RecircleRatio)
        PrintLine(LogFile, "Stage_Name=" & S.Stage_Name)
    End Sub

End Class
