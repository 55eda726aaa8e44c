' Mirrors the synthesizer's state onto this control panel and gates which controls and menu
' entries the user can reach. RefreshAllAttributes takes a FullState snapshot, converts its raw
' fields to Hz and dBm, and writes them into the up-down controls, text boxes and combo boxes. It
' then marks start, stop and step fields with the error back color when their values conflict.
' EnableAllControls, SetContextMenuItemList and ShowSweepChangeHeight switch control availability
' and layout. Shared state links them: the InUpdate guard, the per-field *InUpdate flags,
' BadCalData, and CurrSynth.SynthObj.Sweeping, which a refresh writes and the next refresh reads
' to pick its validation path.
Imports System.Math

Partial Public Class PrivaTo
    Inherits System.Windows.Forms.UserControl

#Region " Attributes "
#End Region

#Region " GUI Update "
    ' This namespace will update the state of the GUI to match the current state of the synthesizer
    ' based on the values of a FullState structure.

    ' global variables to determine state of the updates
    ' on the screen as well as indicating the GUI's
    ' desire to edit text fields.

    ' This collection will hold all the sweep control items.
    ' This will allow us to display them (or hide them) in a simple loop.


    ' These flags determine whether we should update the frequency values
    ' We skip this if the user is modifying the fields.  This allows for
    ' the free entry of text into the fields until such time as the user presses
    ' the ENTER key (or a similar update action).

    ' This routine will access the FullState structure
    ' (which should always be uptodate) to update
    ' updatable parameters on the screen.
    Private Function RefreshAllAttributes() As Boolean
        ' Returns False without touching the screen when no synthesizer object exists or a refresh
        ' is already running, so re-entrant calls from control change events cannot loop.
        If CurrSynth.SynthObj Is Nothing Or InUpdate Then Return False
        InUpdate = True
        Dim FS As FullState.FullState_t
        Dim dVal As Double
        Dim dValStart As Double, dValStop As Double
        Dim CalStr As String = ""
        Dim errorNum As UInteger = 0
        Dim uVal As UInteger


        ' InUpdate is a great way to not let other things interfere or get us in 
        ' an endless loop.


        ' Get a FS structure based on the current state.

        If FullState.FillAttributes(FS) Then
            ' FillAttributes returning True is treated as a failed snapshot; InUpdate has to be
            ' cleared before leaving, otherwise every later refresh would stop at the guard above.
            InUpdate = False
            Return False
        End If

        ' The compatibility checkbox is only refreshed for version 2 snapshots on firmware newer
        ' than 2.1. It is checked only when GetT2100CompatMode returns 0 and the object's
        ' T2100CompMode string is "T2100".
        If FS.Ver = 2 And CurrSynth.SynthObj.SwRev > 2.1 Then
            If (CurrSynth.SynthObj.GetT2100CompatMode() = 0) And CurrSynth.SynthObj.T2100CompMode = "T2100" Then
                T2100_Compatible.Checked = True
            Else
                T2100_Compatible.Checked = False
            End If

        End If

        'Frequency handling
        'Frequency is always returned in Hz.
        FullState.GetFreqHZ(CurrSynth.SynthObj.GFSVer, FS.Freq, dVal)

        ' The Hz value is assigned straight to the control, so it must already lie between the
        ' control's Minimum and Maximum set below.
        FrequencyUpDown.Value = dVal

        FullState.GetFreqHZ(CurrSynth.SynthObj.GFSVer, FS.FreqRes, dVal)

        ' The frequency resolution is pushed to the device object and the controls only when it is
        ' positive and has changed. Repeated refreshes therefore do not keep resetting the ranges.
        If dVal > 0 And (dVal <> CurrSynth.SynthObj.FrequencyResolution) Then
            CurrSynth.SynthObj.FrequencyResolution = dVal
            FrequencyUpDown.Resolution = CurrSynth.SynthObj.FrequencyResolution
            FrequencyUpDown.Maximum = CurrSynth.SynthObj.MaxFrequency
            FrequencyUpDown.Minimum = CurrSynth.SynthObj.MinFrequency

            ' Reset the frequncy step values.
            FreqStepUpDown.Maximum = (FrequencyUpDown.Maximum - FrequencyUpDown.Minimum)
            ' The step control spans from one resolution unit up to the full tuning range. For
            ' example, Minimum 10e6 and Maximum 20e9 give a step Maximum of 19.99e9.
            FreqStepUpDown.Minimum = FrequencyUpDown.Resolution
            FreqStepUpDown.Resolution = FrequencyUpDown.Resolution
            FreqStepUpDown.Increment = FreqStepUpDown.Resolution
        End If

        FullState.GetFreqHZ(CurrSynth.SynthObj.GFSVer, FS.FreqStart, dValStart)
        ' The text is rewritten only while the user is not editing the field, so typed but
        ' uncommitted text survives a refresh. Clearing the error color here is provisional; the
        ' start/stop comparison further down sets it again.
        If FreqStartInUpdate = False Then
            ' Hz is divided by the display scale before formatting. With a scale of 1e6, 2.5e9 Hz
            ' is shown as 2500 in the configured format.
            TextBox_FreqStart.Text = Format(dValStart / CurrSynth.SynthObj.FrequencyDisplayScale, CurrSynth.SynthObj.FreqDisplayFormat)
            If TextBox_FreqStart.BackColor = m_ErrorBackColor Then
                TextBox_FreqStart.BackColor = m_NormalBackColor
            End If
        End If

        FullState.GetFreqHZ(CurrSynth.SynthObj.GFSVer, FS.FreqStop, dValStop)
        If FreqStopInUpdate = False Then
            TextBox_FreqStop.Text = Format(dValStop / CurrSynth.SynthObj.FrequencyDisplayScale, CurrSynth.SynthObj.FreqDisplayFormat)
            If TextBox_FreqStop.BackColor = m_ErrorBackColor Then
                TextBox_FreqStop.BackColor = m_NormalBackColor
            End If

        End If

        ' dVal keeps this step value in Hz until the power section overwrites it; the step check
        ' below relies on it.
        FullState.GetFreqHZ(CurrSynth.SynthObj.GFSVer, FS.FreqStep, dVal)

        FreqStepUpDown.Value = dVal

        ' Need to validate the frequency data.
        Dim FreqStartTemp As Double
        Dim FreqStopTemp As Double
        Dim PowerStartTemp As Double
        Dim PowerStopTemp As Double
        Dim FreqStepTemp As Double
        Dim PowerStepTemp As Double
        Dim operStatus As UShort
        ' When neither field is being edited, the device values themselves are compared: start
        ' above stop marks both fields red, otherwise both go back to normal.
        If (FreqStartInUpdate = False) And (FreqStopInUpdate = False) Then
            If (dValStart > dValStop) Then
                TextBox_FreqStart.BackColor = m_ErrorBackColor
                TextBox_FreqStop.BackColor = m_ErrorBackColor
            Else
                TextBox_FreqStart.BackColor = m_NormalBackColor
                TextBox_FreqStop.BackColor = m_NormalBackColor
            End If
        Else
            ' While a field is being edited and a sweep runs, the typed text is parsed instead. A
            ' field whose text does not parse is marked red on its own. Both texts are in display
            ' units, so comparing them needs no scaling.
            If CurrSynth.SynthObj.Sweeping Then
                If (Get_Double_From_String(TextBox_FreqStart.Text, FreqStartTemp) = True) Then
                    If (Get_Double_From_String(TextBox_FreqStop.Text, FreqStopTemp) = True) Then
                        If (FreqStartTemp > FreqStopTemp) Then
                            TextBox_FreqStart.BackColor = m_ErrorBackColor
                            TextBox_FreqStop.BackColor = m_ErrorBackColor
                        Else
                            ' On a valid pair, only a field that is not being edited is reset to
                            ' normal. The field under edit keeps whatever color its editor gave
                            ' it.
                            If (FreqStartInUpdate = False) Then
                                TextBox_FreqStart.BackColor = m_NormalBackColor
                            Else
                                If (FreqStopInUpdate = False) Then
                                    TextBox_FreqStop.BackColor = m_NormalBackColor
                                End If
                            End If
                        End If
                    Else
                        TextBox_FreqStop.BackColor = m_ErrorBackColor
                    End If
                Else
                    TextBox_FreqStart.BackColor = m_ErrorBackColor
                End If
            End If
        End If

        ' The step is only checked once start and stop are both valid. A step larger than the span
        ' is flagged; with start 1e9 and stop 2e9, a step of 1.5e9 turns red. A zero or negative
        ' span never flags the step.
        If TextBox_FreqStart.BackColor = m_NormalBackColor And TextBox_FreqStop.BackColor = m_NormalBackColor Then
            If (Not CurrSynth.SynthObj.Sweeping) Then
                If (((dValStop - dValStart) > 0) And (dVal > (dValStop - dValStart))) Then
                    FreqStepUpDown.TextField_1.BackColor = m_ErrorBackColor
                Else
                    FreqStepUpDown.TextField_1.BackColor = m_NormalBackColor
                End If
            Else
                ' During a sweep the typed step text is used, scaled back to Hz to match dValStart
                ' and dValStop. With a scale of 1e6, text 5 becomes 5e6. An unparsable step is
                ' flagged red, and a valid one is left alone while the control is being modified.
                If (Get_Double_From_String(FreqStepUpDown.TextField_1.Text, FreqStepTemp) = True) Then
                    FreqStepTemp *= CurrSynth.SynthObj.FrequencyDisplayScale
                    If (((dValStop - dValStart) > 0) And (FreqStepTemp > (dValStop - dValStart))) Then
                        FreqStepUpDown.TextField_1.BackColor = m_ErrorBackColor
                    Else
                        If (FreqStepUpDown.IsBeingModified = False) Then
                            FreqStepUpDown.TextField_1.BackColor = m_NormalBackColor
                        End If
                    End If
                Else
                    FreqStepUpDown.TextField_1.BackColor = m_ErrorBackColor
                End If
            End If
        End If

        ' ********
        ' CAL TABLE
        If (CurrSynth.Model <> "2100") Then

            ' The calibration status is queried only for models other than "2100" and only until
            ' bad data has been seen. Once BadCalData latches True the query stops until
            ' EnableAllControls clears it. If the port read fails, the label keeps its previous
            ' state.
            If BadCalData = False And SynthSerial.ReadComPort(CurrSynth.SynthObj.PortHandle, "r #h7B", CalStr) = 0 Then
                ' A reply starting with "#H" is read as the four hex digits after the prefix, so
                ' "#H0080" gives &H80. Any other non-empty reply is converted as a decimal number,
                ' and an empty reply leaves errorNum at 0, which hides the label.
                If Mid(CalStr, 1, 2) = "#H" Then
                    errorNum = Convert.ToUInt32(Mid(CalStr, 3, 4), 16)
                ElseIf CalStr <> "" Then
                    errorNum = CalStr
                End If

                ' Bit &H80 takes priority over &H40. It shows "C" and latches BadCalData, while
                ' &H40 alone shows "*" without latching.
                If (errorNum And &H80) Then
                    PowOutLabel.Visible = True
                    PowOutLabel.Text = "C"
                    BadCalData = True
                ElseIf (errorNum And &H40) Then
                    PowOutLabel.Visible = True
                    PowOutLabel.Text = "*"
                Else
                    PowOutLabel.Visible = False

                End If
            End If
        End If
        'Power Level
        FullState.GetPowerDBM(CurrSynth.SynthObj.GFSVer, FS.Pow, dVal)

        PowerUpDown.Value = dVal

        ' On firmware 1.8 the power start and stop come from a direct device query instead of the
        ' snapshot. A nonzero return marks the field red, and that color remains only while the
        ' user is editing, because the rewrite below clears it otherwise.
        If CurrSynth.SynthObj.SwRev = 1.8 Then
            If CurrSynth.SynthObj.GetPowerStart(dValStart) <> 0 Then
                TextBox_PowerStart.BackColor = m_ErrorBackColor
            End If
        Else
            FullState.GetPowerDBM(CurrSynth.SynthObj.GFSVer, FS.PowStart, dValStart)
        End If
        If (PowerStartInUpdate = False) Then
            TextBox_PowerStart.Text = Format(dValStart / CurrSynth.SynthObj.PowerDisplayScale, CurrSynth.SynthObj.PowerDisplayFormat)
            If TextBox_PowerStart.BackColor = m_ErrorBackColor Then
                TextBox_PowerStart.BackColor = m_NormalBackColor
            End If
        End If


        If CurrSynth.SynthObj.SwRev = 1.8 Then
            If CurrSynth.SynthObj.GetPowerStop(dValStop) <> 0 Then
                TextBox_PowerStop.BackColor = m_ErrorBackColor
            End If
        Else
            FullState.GetPowerDBM(CurrSynth.SynthObj.GFSVer, FS.PowStop, dValStop)
        End If

        If (PowerStopInUpdate = False) Then
            TextBox_PowerStop.Text = Format(dValStop / CurrSynth.SynthObj.PowerDisplayScale, CurrSynth.SynthObj.PowerDisplayFormat)
            If TextBox_PowerStop.BackColor = m_ErrorBackColor Then
                TextBox_PowerStop.BackColor = m_NormalBackColor
            End If
        End If

        ' The power step conversion is keyed on the model name, unlike the other conversions,
        ' which use GFSVer.
        FullState.GetPowerStepDBM(CurrSynth.Model, FS.PowStep, dVal)

        PowerStepUpDown.Value = dVal

        ' Need to validate the Power data.
        If (PowerStartInUpdate = False) And (PowerStopInUpdate = False) Then
            If (dValStart > dValStop) Then
                TextBox_PowerStart.BackColor = m_ErrorBackColor
                TextBox_PowerStop.BackColor = m_ErrorBackColor
            Else
                TextBox_PowerStart.BackColor = m_NormalBackColor
                TextBox_PowerStop.BackColor = m_NormalBackColor
            End If
        Else
            If CurrSynth.SynthObj.Sweeping Then
                If (Get_Double_From_String(TextBox_PowerStart.Text, PowerStartTemp) = True) Then
                    If (Get_Double_From_String(TextBox_PowerStop.Text, PowerStopTemp) = True) Then
                        If (PowerStartTemp > PowerStopTemp) Then
                            TextBox_PowerStart.BackColor = m_ErrorBackColor
                            TextBox_PowerStop.BackColor = m_ErrorBackColor
                        Else
                            If (PowerStartInUpdate = False) Then
                                TextBox_PowerStart.BackColor = m_NormalBackColor
                            Else
                                If (PowerStopInUpdate = False) Then
                                    TextBox_PowerStop.BackColor = m_NormalBackColor
                                End If
                            End If
                        End If
                    Else
                        TextBox_PowerStop.BackColor = m_ErrorBackColor
                    End If
                Else
                    TextBox_PowerStart.BackColor = m_ErrorBackColor
                End If
            End If
        End If

        If TextBox_PowerStart.BackColor = m_NormalBackColor And TextBox_PowerStop.BackColor = m_NormalBackColor Then
            If (Not CurrSynth.SynthObj.Sweeping) Then
                If (((dValStop - dValStart) > 0) And (dVal > (dValStop - dValStart))) Then
                    PowerStepUpDown.TextField_1.BackColor = m_ErrorBackColor
                Else
                    PowerStepUpDown.TextField_1.BackColor = m_NormalBackColor
                End If
            Else
                If (Get_Double_From_String(PowerStepUpDown.TextField_1.Text, PowerStepTemp) = True) Then
                    ' The typed power step is multiplied by PowerDisplayScale so it compares
                    ' against the dBm span in the same units as dValStart and dValStop.
                    PowerStepTemp *= CurrSynth.SynthObj.PowerDisplayScale
                    If (((dValStop - dValStart) > 0) And (PowerStepTemp > (dValStop - dValStart))) Then
                        PowerStepUpDown.TextField_1.BackColor = m_ErrorBackColor
                    Else
                        If (PowerStepUpDown.IsBeingModified = False) Then
                            PowerStepUpDown.TextField_1.BackColor = m_NormalBackColor
                        End If
                    End If
                Else
                    PowerStepUpDown.TextField_1.BackColor = m_ErrorBackColor
                End If
            End If
        End If

        'Remote status
        CheckBox_Remote.Checked = FS.Remote <> 0


        'Lockout Status
        CheckBox_Lockout.Checked = FS.KLOC <> 0

        'RF Output Status
        CheckBox_RFOutputOn.Checked = FS.Outp <> 0

        'Continuous Status
        CheckBox_Cont.Checked = FS.InitCont <> 0

        'Sweep Mode
        If ComboxSweepInUpdate = False Then
            ' The sweep mode combo and the Start/Stop buttons are refreshed only while the user is
            ' not using the combo, so an open selection is not overwritten.
            Dim PowerEnum As TALDAVEX_Sweep_Mode_Enum
            Dim FreqEnum As TALDAVEX_Sweep_Mode_Enum
            PowerEnum = FS.PowMode
            FreqEnum = FS.FreqMode
            ' The tests run in order, so FreqMode FIX decides the text whatever PowMode holds.
            ' Both modes at SWEEP give the combined list entry, and any remaining combination
            ' falls through to "No Sweep".
            If FreqEnum = TALDAVEXSynthCommon.TALDAVEX_Sweep_Mode_Enum.TALDAVEX_Sweep_Mode_FIX Then
                ComboBox_Sweep.Text = "Frequency Sweep"
            ElseIf PowerEnum = TALDAVEXSynthCommon.TALDAVEX_Sweep_Mode_Enum.TALDAVEX_Sweep_Mode_FIX Then
                ComboBox_Sweep.Text = "Power Sweep"
            ElseIf FreqEnum = TALDAVEXSynthCommon.TALDAVEX_Sweep_Mode_Enum.TALDAVEX_Sweep_Mode_SWEEP And PowerEnum = TALDAVEXSynthCommon.TALDAVEX_Sweep_Mode_Enum.TALDAVEX_Sweep_Mode_SWEEP Then
                ComboBox_Sweep.Text = "Frequency+Power List"
            ElseIf FreqEnum = TALDAVEXSynthCommon.TALDAVEX_Sweep_Mode_Enum.TALDAVEX_Sweep_Mode_SWEEP Then
                ComboBox_Sweep.Text = "Frequency List"
            ElseIf PowerEnum = TALDAVEXSynthCommon.TALDAVEX_Sweep_Mode_Enum.TALDAVEX_Sweep_Mode_SWEEP Then
                ComboBox_Sweep.Text = "Power List"
            Else
                ComboBox_Sweep.Text = "No Sweep"
            End If

            ' Sweep Control Buttons
            If ComboBox_Sweep.Text = "No Sweep" Then
                Button_Start.Enabled = False
                Button_Stop.Enabled = False
            ElseIf ComboBox_Sweep.Text = "Frequency Sweep" And (TextBox_FreqStart.BackColor = m_ErrorBackColor Or TextBox_FreqStop.BackColor = m_ErrorBackColor) Then
                Button_Start.Enabled = False
                Button_Stop.Enabled = False
            ElseIf ComboBox_Sweep.Text = "Power Sweep" And (TextBox_PowerStart.BackColor = m_ErrorBackColor Or TextBox_PowerStop.BackColor = m_ErrorBackColor) Then
                Button_Start.Enabled = False
                Button_Stop.Enabled = False
            ElseIf (((FS.OPER_SWE And 16) = 0) And ((FS.OPER_TRIG_WAIT And 16) = 0)) Then
                Button_Start.Enabled = True
                Button_Stop.Enabled = False

                CurrSynth.SynthObj.Sweeping = False

            Else
                Button_Start.Enabled = False
                Button_Stop.Enabled = True
                CurrSynth.SynthObj.Sweeping = True
            End If
        End If

        'Sweep Parameters
        'Number of Steps
        uVal = FS.SweepCount
        SweepUpDown.Value = uVal

        'Dwell
        dVal = FS.SweepDwell / 1000000.0
        DwellTimeUpDown.Value = dVal
        'Sweep Direction
        If ComboxDirectionInUpdate = False Then
            If FS.SweepDir = 0 Then
                ComboBox_Direction.Text = "UP"
            Else
                ComboBox_Direction.Text = "DOWN"
            End If
        End If

        'Trigger Source
        Dim TrigSrcStr As String = ""
        If ComboxTrigSourceInUpdate = False Then
            ' On firmware 1.8 the trigger source is read as a string and mapped to the same codes
            ' as the snapshot field: IMM to 0, EXT to 1, anything else to 2.
            If CurrSynth.SynthObj.SwRev = 1.8 Then
                'Reading from the synthesizer because the version in the FS structure is returning the value for everything
                If CurrSynth.SynthObj.GetTrigSource(TrigSrcStr) = 0 Then
                    If TrigSrcStr = "IMM" Then
                        uVal = 0
                    ElseIf TrigSrcStr = "EXT" Then
                        uVal = 1
                    Else
                        uVal = 2
                    End If
                End If
            Else
                uVal = FS.TrigSrc
            End If
            ' Code 0 is shown as "IMMediate", 1 as "EXTernal", and any other value as "BUS".
            If uVal = 0 Then
                ComboBox_TrigSource.Text = "IMMediate"

            ElseIf uVal = 1 Then
                ComboBox_TrigSource.Text = "EXTernal"
            Else
                ComboBox_TrigSource.Text = "BUS"
            End If

            
        End If
        'Software trigger Button
        'Enabled state
        If CurrSynth.SynthObj.SwRev = 1.8 Then
            ' The software trigger button is enabled only while the device waits for a trigger. On
            ' firmware 1.8 that is bit &H20 of the live operation condition. On later firmware it
            ' is bit &H10 of OPER_TRIG_WAIT, and only when the trigger source is not immediate
            ' (code 0).
            If CurrSynth.SynthObj.OperCondition(operStatus) = TALDAVEX_ERROR_CODES.TALDAVEX_OK Then

                If (operStatus And &H20) Then
                    Button_Trig.Enabled = True
                Else
                    Button_Trig.Enabled = False
                End If
            End If
        Else

            ' Latest Firmware.  Correct status byte.
            If FS.TrigSrc <> 0 And (FS.OPER_TRIG_WAIT And &H10) <> 0 Then
                Button_Trig.Enabled = True
            Else
                Button_Trig.Enabled = False
            End If
        End If


        'Slope
        If ComboxTrigSlopeInUpdate = False Then
            ' Slope codes map 0 to "POSitive" and 1 to "NEGative"; any other value is shown as
            ' "EITHer".
            uVal = FS.TrigSlope
            If uVal = 0 Then

                ComboBox_TrigSlope.Text = "POSitive"
            ElseIf uVal = 1 Then
                ComboBox_TrigSlope.Text = "NEGative"
            Else
                ComboBox_TrigSlope.Text = "EITHer"
            End If

        End If


        ' Runs last so the spin increments of the main frequency and power controls use the step
        ' values written earlier in this refresh.
        FrequencyUpDown.Increment = FreqStepUpDown.Value
        PowerUpDown.Increment = PowerStepUpDown.Value

        ' The guard is released only on this path and the failure path above. A True return means
        ' the screen now matches the snapshot.
        InUpdate = False
        Return True

    End Function

#End Region

#Region " Sweep Handling "

    ' This routine will disable or enable all user interface components
    Private Sub EnableAllControls(ByVal enable As Boolean)
        ' Receives the live operation condition bits for the enable branch.
        Dim oc As Integer

        ' The enable branch also decides which controls and menu entries appear for the attached
        ' model, firmware revision (SwRev), FPGA revision and GFSVer. The disable branch only
        ' switches controls off.
        If enable Then
            CheckBox_Remote.Enabled = True
            CheckBox_Lockout.Enabled = True
            CheckBox_RFOutputOn.Enabled = True
            FrequencyUpDown.Enabled = True
            FreqStepUpDown.Enabled = True
            TextBox_FreqStart.Enabled = True
            TextBox_FreqStop.Enabled = True
            PowerUpDown.Enabled = True
            PowerStepUpDown.Enabled = True
            TextBox_PowerStart.Enabled = True
            TextBox_PowerStop.Enabled = True

            If CurrSynth.Model = "2100" Then
                PowOutLabel.Visible = False
            End If
            ' Clearing BadCalData lets RefreshAllAttributes query the calibration status again
            ' after a reconnect.
            BadCalData = False

            ' The initial button state comes from the combo text. The next refresh corrects it
            ' from the device's sweep status bits.
            If ComboBox_Sweep.Text <> "No Sweep" Then
                Button_Start.Enabled = True
                Button_Stop.Enabled = False
            Else
                Button_Start.Enabled = False
                Button_Stop.Enabled = False
            End If
            CheckBox_Cont.Enabled = True
            ComboBox_Sweep.Enabled = True
            SweepUpDown.Enabled = True
            DwellTimeUpDown.Enabled = True
            ComboBox_Direction.Enabled = True
            ComboBox_TrigSource.Enabled = True
            ' The trigger slope selector is offered only on firmware newer than 1.8.
            If CurrSynth.SynthObj Is Nothing = False And CurrSynth.SynthObj.SwRev > 1.8 Then
                LabelSlope.Enabled = True
                ComboBox_TrigSlope.Enabled = True

            Else
                LabelSlope.Enabled = False
                ComboBox_TrigSlope.Enabled = False
            End If

            If CurrSynth.SynthObj Is Nothing = False And CurrSynth.SynthObj.SwRev > 1.8 And CurrSynth.SynthObj.GFSVer = 2 Then
                T2100_Compatible.Visible = True
            Else
                T2100_Compatible.Visible = False
            End If
            ' Each menu entry has its own gate. Output blanking requires firmware 2.3 or later,
            ' FPGA revision 4.6 or later, GFSVer 2, and a model other than "2100". Temperature
            ' compensation requires model "2270" or "2240" and revisions strictly above 2.3 and
            ' 4.6. The frequency list requires one of three models and firmware above 2.4.
            If CurrSynth.SynthObj Is Nothing = False And CurrSynth.SynthObj.SwRev >= 2.3 And CurrSynth.SynthObj.FpgaRev >= 4.6 And CurrSynth.SynthObj.GFSVer = 2 And Not (CurrSynth.Model = "2100") Then
                OutputBlankingToolStripMenuItem.Visible = True
            Else
                OutputBlankingToolStripMenuItem.Visible = False
            End If

            If CurrSynth.SynthObj Is Nothing = False And (CurrSynth.Model = "2270" Or CurrSynth.Model = "2240") And CurrSynth.SynthObj.SwRev > 2.3 And CurrSynth.SynthObj.FpgaRev > 4.6 And CurrSynth.SynthObj.GFSVer = 2 Then
                TempCompensationToolStripMenuItem.Visible = True
            Else
                TempCompensationToolStripMenuItem.Visible = False
            End If
            If CurrSynth.SynthObj Is Nothing = False And (CurrSynth.Model = "2270" Or CurrSynth.Model = "2240" Or CurrSynth.Model = "2220") And CurrSynth.SynthObj.SwRev > 2.4 And CurrSynth.SynthObj.GFSVer = 2 Then
                FrequencyListToolStripMenuItem.Visible = True
            Else
                FrequencyListToolStripMenuItem.Visible = False
            End If

            'For some reason, when you first open the COM port it resets your attenuator with the switches open... Here's some code to make sure it gets reset properly
            If (CurrSynth.SynthObj.OperCondition(oc) = TALDAVEX_ERROR_CODES.TALDAVEX_OK) Then
                ' If either bit &H8 or &H20 is set in the operation condition, StartSweep is
                ' called.
                If (oc And &H8) Or (oc And &H20) Then
                    StartSweep()
                End If

            End If

            'freq List window needs to be closed at startup
            If FreqListObj IsNot Nothing Then
                ' An already open frequency list window is reconnected and reloaded when the model
                ' and firmware support lists, and closed otherwise. This matches the gate used for
                ' its menu entry above.
                If (CurrSynth.Model = "2270" Or CurrSynth.Model = "2240" Or CurrSynth.Model = "2220") And CurrSynth.SynthObj.SwRev > 2.4 Then
                    FreqListObj.ReconnFreqList()
                    FreqListObj.LoadGUIList(True)
                Else
                    FreqListObj.Close()
                End If

            End If
        Else
            ' The sweep timer is stopped before the controls are disabled. PowOutLabel and the
            ' menu entries are left as they are.
            TimerSweep.Enabled = False
            CheckBox_Remote.Enabled = False
            CheckBox_Lockout.Enabled = False
            CheckBox_RFOutputOn.Enabled = False
            FrequencyUpDown.Enabled = False
            FreqStepUpDown.Enabled = False
            TextBox_FreqStart.Enabled = False
            TextBox_FreqStop.Enabled = False
            PowerUpDown.Enabled = False
            PowerStepUpDown.Enabled = False
            TextBox_PowerStart.Enabled = False
            TextBox_PowerStop.Enabled = False
            Button_Start.Enabled = False
            Button_Stop.Enabled = False
            Button_Trig.Enabled = False
            CheckBox_Cont.Enabled = False
            ComboBox_Sweep.Enabled = False
            SweepUpDown.Enabled = False
            DwellTimeUpDown.Enabled = False
            ComboBox_Direction.Enabled = False
            ComboBox_TrigSource.Enabled = False
            ComboBox_TrigSlope.Enabled = False
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Sets which of the eight context menu entries, at indexes 0 to 7, are usable for the given
    ''' connection event. "ReMap Hardware" derives the state from the synthesizer object itself.
    ''' "REFRESH" and any unrecognised string change nothing.
    ''' </summary>
    Private Sub SetContextMenuItemList(ByVal valStr As String)
        If valStr = "ReMap Hardware" Then
            ' No object leaves only entry 0. An open object enables every entry except 1. A closed
            ' object enables only entries 0 and 1.
            If CurrSynth.SynthObj Is Nothing Then
                ContextMenuStrip1.Items(0).Enabled = True
                ContextMenuStrip1.Items(1).Enabled = False
                ContextMenuStrip1.Items(2).Enabled = False
                ContextMenuStrip1.Items(3).Enabled = False
                ContextMenuStrip1.Items(4).Enabled = False
                ContextMenuStrip1.Items(5).Enabled = False
                ContextMenuStrip1.Items(6).Enabled = False
                ContextMenuStrip1.Items(7).Enabled = False

            ElseIf CurrSynth.SynthObj.IsOpen Then
                ContextMenuStrip1.Items(0).Enabled = True
                ContextMenuStrip1.Items(1).Enabled = False
                ContextMenuStrip1.Items(2).Enabled = True
                ContextMenuStrip1.Items(3).Enabled = True
                ContextMenuStrip1.Items(4).Enabled = True
                ContextMenuStrip1.Items(5).Enabled = True
                ContextMenuStrip1.Items(6).Enabled = True
                ContextMenuStrip1.Items(7).Enabled = True
            Else
                ContextMenuStrip1.Items(0).Enabled = True
                ContextMenuStrip1.Items(1).Enabled = True
                ContextMenuStrip1.Items(2).Enabled = False
                ContextMenuStrip1.Items(3).Enabled = False
                ContextMenuStrip1.Items(4).Enabled = False
                ContextMenuStrip1.Items(5).Enabled = False
                ContextMenuStrip1.Items(6).Enabled = False
                ContextMenuStrip1.Items(7).Enabled = False
            End If
        ElseIf valStr = "OPEN" Then
            ' After opening, entries 0 and 1 are disabled and entries 2 to 7 are enabled, the
            ' reverse of the closed state below.
            ContextMenuStrip1.Items(0).Enabled = False
            ContextMenuStrip1.Items(1).Enabled = False
            ContextMenuStrip1.Items(2).Enabled = True
            ContextMenuStrip1.Items(3).Enabled = True
            ContextMenuStrip1.Items(4).Enabled = True
            ContextMenuStrip1.Items(5).Enabled = True
            ContextMenuStrip1.Items(6).Enabled = True
            ContextMenuStrip1.Items(7).Enabled = True
        ElseIf valStr = "REFRESH" Then
        ElseIf valStr = "CLOSE" Then

            ContextMenuStrip1.Items(0).Enabled = True
            ContextMenuStrip1.Items(1).Enabled = False
            ContextMenuStrip1.Items(2).Enabled = False
            ContextMenuStrip1.Items(3).Enabled = False
            ContextMenuStrip1.Items(4).Enabled = False
            ContextMenuStrip1.Items(5).Enabled = False
            ContextMenuStrip1.Items(6).Enabled = False
            ContextMenuStrip1.Items(7).Enabled = False


        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the sweep controls and moves the power row to fit. When enabled, the power
    ''' row and control height use fixed positions. When disabled, the power row sits just under the
    ''' frequency control.
    ''' </summary>
    Private Sub ShowSweepChangeHeight(ByVal enable As Boolean)
        Dim objSweep As Control
        Dim newHeight As Integer
        Dim origHeight As Integer

        Dim powerLevelLabelTop As Integer
        Dim powerLevelTop As Integer

        origHeight = Me.Height
        If enable Then
            'Sweep visible height
            'set the height and starting point for the power level controls
            powerLevelLabelTop = 188
            powerLevelTop = 176
            newHeight = 394

        Else
            'Sweep invisible height
            powerLevelTop = FrequencyUpDown.Top + FrequencyUpDown.Height + 5
            powerLevelLabelTop = powerLevelTop + 13

            newHeight = powerLevelTop + PowerUpDown.Height + 5
        End If
        PowerLabel.Top = powerLevelLabelTop
        PowOutLabel.Top = powerLevelLabelTop
        PowerStepLabel.Top = powerLevelLabelTop

        PowerUpDown.Top = powerLevelTop
        PowerStepUpDown.Top = powerLevelTop


        ' Visibility is applied through BaseSweepControlCollection, so a sweep control missing
        ' from that collection keeps its current visibility.
        For Each objSweep In BaseSweepControlCollection
            objSweep.Visible = enable
        Next


        Me.Height = newHeight
    End Sub

End Class
