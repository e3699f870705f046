' Calculates one pressure vessel as a chain of elements in series. The vessel feed enters element
' 1, each later element is fed by the previous element's concentrate, the element permeates are
' merged into the vessel permeate, and the last element's concentrate becomes the vessel
' concentrate. Before the elements run, each element's permeate pressure is built from the drops
' (DPconnector, DPFlow) that CalcPWTPressureDrops stored on the elements in an earlier call, so
' those drops lag one calculation behind. Stage sets StageNumber (through its ID), the vessel feed
' and the vessel permeate pressure before calling perform_calculations.
Imports VB = Microsoft.VisualBasic
Public Class Pressure_Vessel

    ''' <summary>
    ''' Elements are indexed from 1 in flow order; perform_calculations reads mvarElement(1) without
    ''' a check, so at least one element is needed.
    ''' </summary>
    Private mvarElement As New colElements
    Private mvarFeed_Stream As Stream
    Private mvarPermeate_Stream As Stream
    Private mvarConcentrate_Stream As Stream
    Private mvarPermeatePressure As Double
    ''' <summary>
    ''' Only its parity is used, to pick the permeate outlet end; 0, the value when never set,
    ''' counts as even.
    ''' </summary>
    Private mvarStage As Integer

    Sub New()
        MyBase.New()

        mvarFeed_Stream = New Stream("Pressure_Vessel.Feed")
        mvarPermeate_Stream = New Stream("Pressure_Vessel.Permeate")
        mvarConcentrate_Stream = New Stream("Pressure_Vessel.Concentrate")
    End Sub
    Public ReadOnly Property Element() As colElements
        Get
            Element = mvarElement
        End Get
    End Property
    Public Property Feed_Stream() As Stream
        Get
            Feed_Stream = mvarFeed_Stream
        End Get
        Set(ByVal Value As Stream)
            mvarFeed_Stream = Value
        End Set
    End Property
    Public ReadOnly Property Permeate_Stream() As Stream
        Get
            Permeate_Stream = mvarPermeate_Stream
        End Get
    End Property
    Public Property Concentrate_Stream() As Stream
        Get
            Concentrate_Stream = mvarConcentrate_Stream
        End Get
        Set(ByVal Value As Stream)
            mvarConcentrate_Stream = Value
        End Set
    End Property
    Public Property PermeatePressure() As Double
        Get
            PermeatePressure = mvarPermeatePressure
        End Get
        Set(ByVal Value As Double)
            mvarPermeatePressure = Value
        End Set
    End Property
    ''' <summary>
    ''' Stage.ID sets this from the number after the 'S' in the stage ID.
    ''' </summary>
    Public WriteOnly Property StageNumber() As Integer
        Set(ByVal nStage As Integer)
            mvarStage = nStage
        End Set
    End Property
    ''' <summary>
    ''' Returns 0 on success, -1 after an exception, or a nonzero element status: any from element
    ''' 1, and from later elements any except 3 and 4.
    ''' </summary>
    Public Function perform_calculations(ByRef ComplexCalc As Boolean) As Short

        Dim i As Short
        Dim err_status As Short
        Dim IsLast As Boolean
        Dim CpySmg As Boolean
        Dim UpdatePressure As Boolean
        Dim nTotaflux As Double
        Dim LastPLMPressure As Double
        Dim StartPLMPressure As Double
        Dim EvenStage As Boolean

        On Error GoTo err_perform_calculations

        ' nCurrentElement is shared state naming the element being calculated, updated before each
        ' element runs.
        nCurrentElement = 1

        mvarElement(1).Feed_Stream = mvarFeed_Stream

        ' This is the backpressure Stage put on the vessel permeate; it anchors the pressure chain
        ' and is put back at the end.
        StartPLMPressure = mvarPermeate_Stream.Pressure
        LastPLMPressure = StartPLMPressure

        EvenStage = (mvarStage Mod 2 = 0)

        ' Even stages build the permeate pressures from element 1 upward: previous pressure plus
        ' own connector drop, half its own tube drop and half the previous element's tube drop.
        ' With start 10 and every DPconnector 1 and DPFlow 2, element 1 gets 10+1+1=12, element 2
        ' gets 12+1+1+1=15, and element 3 gets 18.
        If EvenStage Then
            For i = 1 To mvarElement.Count
                mvarElement(i).Permeate_Stream.Pressure = LastPLMPressure + mvarElement(i).DPconnector + mvarElement(i).DPFlow / 2
                If i > 1 Then
                    mvarElement(i).Permeate_Stream.Pressure = mvarElement(i).Permeate_Stream.Pressure + mvarElement(i - 1).DPFlow / 2
                End If
                LastPLMPressure = mvarElement(i).Permeate_Stream.Pressure
            Next i

        Else
            ' Odd stages run the same sum from the last element down to element 1, so with
            ' positive drops the highest pressure ends at element 1.
            For i = mvarElement.Count To 1 Step -1
                mvarElement(i).Permeate_Stream.Pressure = LastPLMPressure + mvarElement(i).DPconnector + mvarElement(i).DPFlow / 2
                If i < mvarElement.Count Then
                    mvarElement(i).Permeate_Stream.Pressure = mvarElement(i).Permeate_Stream.Pressure + mvarElement(i + 1).DPFlow / 2
                End If
                LastPLMPressure = mvarElement(i).Permeate_Stream.Pressure
            Next i

        End If


        ' Any nonzero status from element 1 ends the vessel calculation; codes other than 3 and 4
        ' leave the vessel streams as they were.
        err_status = mvarElement(1).perform_calculations(ComplexCalc, "PV119")
        If err_status <> 0 Then
            'set streams to flow direct from feed to concentrate
            If err_status = 3 Then 'aborted for too high crossflow velocity
                mvarPermeate_Stream.flow = 0
                mvarConcentrate_Stream.flow = mvarFeed_Stream.flow
            ElseIf err_status = 4 Then 'aborted for no crossflow velocity
                mvarPermeate_Stream.flow = mvarFeed_Stream.flow
                mvarConcentrate_Stream.flow = 0
            End If
            perform_calculations = err_status
            Exit Function
        End If

        ' The vessel permeate starts as a copy of element 1's permeate, and the later elements are
        ' merged into it.
        mvarPermeate_Stream.copy_from(mvarElement(1).Permeate_Stream, "PV.perform_calcs")

        nTotaflux = mvarElement(1).Permeate_Stream.flow

        i = 1
        ' The adapter branch (IsLastElement) is taken at the permeate outlet end, which is the
        ' same end where the pressure loops above start. That is element 1 for even stages or a
        ' one-element vessel, and the last element for odd stages.
        CalcPWTPressureDrops(mvarElement(i), mvarPermeate_Stream, EvenStage Or mvarElement.Count = 1)

        For i = 2 To mvarElement.Count

            nCurrentElement = i
            ' Element i-1's concentrate becomes element i's feed, chaining the elements in series.
            mvarElement(i).Feed_Stream = mvarElement(i - 1).Concentrate_Stream

            err_status = mvarElement(i).perform_calculations(ComplexCalc, "PV192")

            ' Statuses 3 and 4 from later elements do not stop the chain; that element's permeate
            ' is still merged with whatever flows it was left with.
            If err_status <> 0 And err_status <> 3 And err_status <> 4 Then
                perform_calculations = err_status
                Exit Function
            End If

            ' The vessel permeate is merged with element i's permeate. The merged vessel permeate
            ' is then handed to CalcPWTPressureDrops as the tube flow at this element.
            mvarPermeate_Stream.merge_streams(mvarPermeate_Stream, mvarElement(i).Permeate_Stream)

            nTotaflux = nTotaflux + mvarElement(i).Permeate_Stream.flow
            ' For odd stages the adapter branch is used only at the last element.
            CalcPWTPressureDrops(mvarElement(i), mvarPermeate_Stream, i = mvarElement.Count And Not EvenStage)

        Next i

        ' Puts back the entry permeate pressure, whatever copy_from and merge_streams left there,
        ' so Stage reads the backpressure it set.
        mvarPermeate_Stream.Pressure = StartPLMPressure
        ' Element.Count and mvarElement.Count name the same collection.
        mvarConcentrate_Stream = mvarElement.Item(Element.Count).Concentrate_Stream

        Exit Function

err_perform_calculations:
        ' Errors are logged to EH.colMsg and reported as -1, and the streams keep whatever partial
        ' results were already written.
        EH.colMsg.Add("*Exception in Pressure_Vessel:perform_calculations: " & Err.Description)
        perform_calculations = -1
        Exit Function

    End Function

    ''' <summary>
    ''' Estimates the permeate-tube pressure drops at one element and stores them on it as DPFlow
    ''' and DPconnector, for the next permeate pressure setup in perform_calculations. CurPermeate
    ''' carries the permeate accumulated so far including this element, and
    ''' CurElement.Permeate_Stream carries this element's own share.
    ''' </summary>
    Private Sub CalcPWTPressureDrops(ByRef CurElement As Element, ByRef CurPermeate As Stream, ByRef IsLastElement As Boolean)
        Dim AxialVelocity As Double
        Dim reynolds As Double
        Dim ffactor As Double
        Dim DPFlow As Double
        Dim DPConnectors As Double
        Dim Jintercon As Double
        Dim kinvisc As Double
        Dim PWTID As Double
        Dim PWTLength As Double
        Dim NTCID As Double
        Dim NTCLength As Double
        Dim AdapterID As Double
        Dim AdapterLength As Double
        Dim OutletID As Double
        Dim CurLengthFactor As Double
        Dim InletFlow As Double
        Dim OutletFlow As Double
        Dim PWTXArea As Double
        Dim NTCXArea As Double
        Dim CalcPressure As Double
        Dim Potential_Energy As Double


        On Error GoTo err_CalcPWTPressureDrops

        ' An AvgLengthFactor of 0 zeroes both drops and skips everything below, so the tube
        ' dimensions are never read.
        If CurElement.ElementType.AvgLengthFactor = 0 Then
            CurElement.DPFlow = 0
            CurElement.DPconnector = 0
            Exit Sub
        End If

        PWTID = CurElement.ElementType.PWTID
        PWTLength = CurElement.ElementType.PWTLength
        Jintercon = CurElement.ElementType.InterConnID
        NTCLength = CurElement.ElementType.InterConnLength
        AdapterID = CurElement.ElementType.AdapterID
        AdapterLength = CurElement.ElementType.AdapterLength
        OutletID = CurElement.ElementType.PermOutletID
        CurLengthFactor = CurElement.ElementType.AvgLengthFactor
        InletFlow = CurPermeate.flow / 448.83114
        OutletFlow = CurElement.Permeate_Stream.flow / 448.83114

        PWTXArea = 0.7853981633974475 * (PWTID / 12) ^ 2
        ' 2·InletFlow − OutletFlow is twice the mean of the tube flow with (InletFlow) and without
        ' (InletFlow − OutletFlow) this element's permeate. For example, 10 and 4 give 16, twice
        ' the mean of 10 and 6; AvgLengthFactor then scales it.
        AxialVelocity = CurLengthFactor * (2 * InletFlow - OutletFlow) / (PWTXArea)
        reynolds = (AxialVelocity * 62.4 * (PWTID / 12)) / 0.00067197
        ' Friction factor from the Reynolds number in base 10 (Log(x)/Log(10)). Zero flow gives
        ' Math.Log(0) = negative infinity rather than an exception, so ffactor becomes 0.
        ffactor = 1 / ((1.82 * (System.Math.Log(reynolds) / System.Math.Log(10)) - 1.64) ^ 2)

        'Calculate PWT dP for Stream Flow
        DPFlow = 31.2 * AxialVelocity ^ 2 * ffactor * (PWTLength / 12) / (PWTID / 12) / 4651.2

        'Assign PWTDP to the element so that it is saved for use in other calculations
        CurElement.DPFlow = DPFlow

        Dim RampFlow As Double
        Dim RampOut As Double

        ' A second term is added to DPFlow. Going by the code, RampFlow is the flow already in the
        ' tube from earlier elements (InletFlow − OutletFlow), and RampOut is this element's own
        ' permeate; both are divided by the same area term as PWTXArea.
        RampFlow = (InletFlow - OutletFlow) / (0.7853981633974475 * (PWTID / 12) ^ 2)
        RampOut = OutletFlow / (0.7853981633974475 * (PWTID / 12) ^ 2)
        DPFlow = 124.8 * (RampFlow * RampOut + RampOut * RampOut / 2) / 4651.2

        CurElement.DPFlow = CurElement.DPFlow + DPFlow

        'Calculate Connector DPs
        If IsLastElement Then
            ' The connector velocity uses the full accumulated InletFlow: through the adapter
            ' diameter at the outlet end, or through the interconnector diameter elsewhere.
            AxialVelocity = InletFlow / (0.7853981633974475 * (AdapterID / 12) ^ 2)
            reynolds = (AxialVelocity * 62.4 * (AdapterID / 12)) / 0.00067197
        Else
            AxialVelocity = InletFlow / (0.7853981633974475 * (Jintercon / 12) ^ 2)
            reynolds = (AxialVelocity * 62.4 * (Jintercon / 12)) / 0.00067197
        End If

        ffactor = 1 / ((1.82 * (System.Math.Log(reynolds) / System.Math.Log(10)) - 1.64) ^ 2)
        ' Despite its name, NTCXArea holds the velocity-squared head term that multiplies the loss
        ' coefficients below.
        NTCXArea = 31.2 * AxialVelocity ^ 2 / 4651.2

        If IsLastElement Then
            ' Outlet-end loss: friction over the adapter length, plus one diameter-change term
            ' against the tube diameter and one against the permeate outlet diameter.
            DPConnectors = NTCXArea * (ffactor * AdapterLength / AdapterID + 0.5 * (1 - (AdapterID / PWTID) ^ 2) + (1 - (AdapterID / OutletID) ^ 2) ^ 2)
        Else
            ' Interconnector loss: friction over its length, plus two diameter-change terms, both
            ' taken against the tube diameter.
            DPConnectors = NTCXArea * (ffactor * NTCLength / Jintercon + 0.5 * (1 - (Jintercon / PWTID) ^ 2) + (1 - (Jintercon / PWTID) ^ 2) ^ 2)
        End If
        CurElement.DPconnector = DPConnectors

        Exit Sub

err_CalcPWTPressureDrops:
        ' Only logs. The element keeps any drop already assigned above, and perform_calculations
        ' goes on with the next element.
        EH.colMsg.Add("*Exception in Pressure_Vessel:CalcPWTPressureDrops: " & Err.Description)

    End Sub



End Class
