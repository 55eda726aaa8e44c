' Drives a synthesizer's sweep, trigger and connection state from the control's combo boxes,
' buttons, menus and two timers. It calls SynthClass methods on CurrSynth.SynthObj and colours
' each combo box by the TALDAVEX code the call returns. Most device-facing handlers return at once
' when no device object exists or InUpdate is set, and the setting handlers finish with
' RefreshAllAttributes so the display follows every write. A sweep runs as Button_Start_Click
' starting it on the device, then StartSweep locking the swept inputs and list controls and
' starting TimerSweep. ProcessSweep then polls the condition register on each tick and unlocks
' everything once the sweep has ended. Opening builds the device object and copies CurrSynth into
' SynthList, while Timer_PollDevice_Tick uses WMI to spot vanished ports and tears down their
' entries.
Partial Public Class PrivaTo
    Inherits System.Windows.Forms.UserControl

#Region " Private Functions "

#Region " Sweep "

    ' Control processing handlers
    Private Sub Process_SweepMode()

        ' Check that we have an instance pointer.
        If (CurrSynth.SynthObj Is Nothing Or InUpdate = True) Then
            Exit Sub
        End If
        ' A disabled combo box is ignored, so a selection change made while the controls are
        ' greyed out sends nothing to the device.
        If (ComboBox_Sweep.Enabled = False) Then
            Exit Sub
        End If

        ' Set in update.
        ComboxSweepInUpdate = True

        ' Create local variables.
        Dim PRet1 As TALDAVEX_ERROR_CODES = TALDAVEX_ERROR_CODES.TALDAVEX_FAILED_TO_WRITE_DEVICE
        ' The first two results start as a write failure, so a mode that no branch knows shows the
        ' error colour; the third and fourth start as success, since not every branch sends them.
        Dim PRet2 As TALDAVEX_ERROR_CODES = TALDAVEX_ERROR_CODES.TALDAVEX_FAILED_TO_WRITE_DEVICE
        Dim PRet3 As TALDAVEX_ERROR_CODES = TALDAVEX_ERROR_CODES.TALDAVEX_OK
        Dim PRet4 As TALDAVEX_ERROR_CODES = TALDAVEX_ERROR_CODES.TALDAVEX_OK

        ' Process mode.
        If (ComboBox_Sweep.Text = "No Sweep") Then

            ' Each branch first returns both sweeps to CW before selecting the one it needs.
            ' This keeps a mode left over from the previous selection from staying active.
            PRet1 = CurrSynth.SynthObj.SetPowerSweepMode(PowSweepMode.CW)
            PRet2 = CurrSynth.SynthObj.SetFreqSweepMode(FreqSweepMode.CW)
            ' No Sweep offers neither Start nor Stop and gives both frequency and power back to
            ' the user for direct entry.
            Me.Button_Start.Enabled = False
            Me.Button_Stop.Enabled = False
            Me.FrequencyUpDown.Enabled = True
            Me.PowerUpDown.Enabled = True

        ElseIf (ComboBox_Sweep.Text = "Frequency Sweep") Then

            PRet1 = CurrSynth.SynthObj.SetPowerSweepMode(PowSweepMode.CW)
            ' PRet3 holds the result of returning frequency to CW, so a failure there still turns
            ' the box red even when the Sweep command itself succeeds.
            PRet3 = CurrSynth.SynthObj.SetFreqSweepMode(FreqSweepMode.CW)
            PRet2 = CurrSynth.SynthObj.SetFreqSweepMode(FreqSweepMode.Sweep)
            ' The swept quantity's input is locked while the other one stays editable.
            Me.FrequencyUpDown.Enabled = False
            If (Me.PowerUpDown.Enable = False) Then
                Me.PowerUpDown.Enable = True
            End If
            ' With CheckBox_Cont ticked the sweep is taken as already running: Stop is offered,
            ' TimerSweep starts polling through ProcessSweep and Sweeping is set. When it is
            ' unticked, Start is offered and nothing is polled until Button_Start_Click runs. The
            ' later branches repeat this block.
            If (Me.CheckBox_Cont.Checked = True) Then
                Me.Button_Start.Enabled = False
                Me.Button_Stop.Enabled = True
                Me.TimerSweep.Enabled = True
                CurrSynth.SynthObj.Sweeping = True
            Else
                Me.Button_Start.Enabled = True
                Me.Button_Stop.Enabled = False
                CurrSynth.SynthObj.Sweeping = False
            End If

        ElseIf (ComboBox_Sweep.Text = "Power Sweep") Then

            ' Power Sweep mirrors the frequency branch with the roles swapped: frequency is only
            ' put into CW, and power goes through CW to Sweep.
            PRet1 = CurrSynth.SynthObj.SetFreqSweepMode(FreqSweepMode.CW)
            PRet2 = CurrSynth.SynthObj.SetPowerSweepMode(PowSweepMode.CW)
            PRet3 = CurrSynth.SynthObj.SetPowerSweepMode(PowSweepMode.Sweep)
            Me.PowerUpDown.Enabled = False
            If (Me.FrequencyUpDown.Enable = False) Then
                Me.FrequencyUpDown.Enable = True
            End If
            If (Me.CheckBox_Cont.Checked = True) Then
                Me.Button_Start.Enabled = False
                Me.Button_Stop.Enabled = True
                Me.TimerSweep.Enabled = True
                CurrSynth.SynthObj.Sweeping = True
            Else
                Me.Button_Start.Enabled = True
                Me.Button_Stop.Enabled = False
                CurrSynth.SynthObj.Sweeping = False
            End If

        ElseIf (ComboBox_Sweep.Text = "Frequency List") Then

            PRet1 = CurrSynth.SynthObj.SetFreqSweepMode(FreqSweepMode.CW)
            PRet2 = CurrSynth.SynthObj.SetPowerSweepMode(PowSweepMode.CW)
            ' The list modes also pass through CW first and then select List only on the quantity
            ' that steps through the list.
            PRet3 = CurrSynth.SynthObj.SetFreqSweepMode(FreqSweepMode.List)
            Me.FrequencyUpDown.Enabled = False
            Me.PowerUpDown.Enable = True
            If (Me.CheckBox_Cont.Checked = True) Then
                Me.Button_Start.Enabled = False
                Me.Button_Stop.Enabled = True
                Me.TimerSweep.Enabled = True
                CurrSynth.SynthObj.Sweeping = True
            Else
                Me.Button_Start.Enabled = True
                Me.Button_Stop.Enabled = False
                CurrSynth.SynthObj.Sweeping = False
            End If

        ElseIf (ComboBox_Sweep.Text = "Power List") Then

            PRet1 = CurrSynth.SynthObj.SetFreqSweepMode(FreqSweepMode.CW)
            PRet2 = CurrSynth.SynthObj.SetPowerSweepMode(PowSweepMode.CW)
            PRet3 = CurrSynth.SynthObj.SetPowerSweepMode(PowSweepMode.List)
            Me.FrequencyUpDown.Enabled = True
            Me.PowerUpDown.Enabled = False
            If (Me.CheckBox_Cont.Checked = True) Then
                Me.Button_Start.Enabled = False
                Me.Button_Stop.Enabled = True
                Me.TimerSweep.Enabled = True
                CurrSynth.SynthObj.Sweeping = True
            Else
                Me.Button_Start.Enabled = True
                Me.Button_Stop.Enabled = False
                CurrSynth.SynthObj.Sweeping = False
            End If

        ElseIf (ComboBox_Sweep.Text = "Frequency+Power List") Then

            PRet1 = CurrSynth.SynthObj.SetFreqSweepMode(FreqSweepMode.CW)
            PRet2 = CurrSynth.SynthObj.SetPowerSweepMode(PowSweepMode.CW)
            ' The combined list puts both quantities into List, so PRet3 and PRet4 both count
            ' toward the error colour and both inputs are locked.
            PRet3 = CurrSynth.SynthObj.SetFreqSweepMode(FreqSweepMode.List)
            PRet4 = CurrSynth.SynthObj.SetPowerSweepMode(PowSweepMode.List)
            Me.FrequencyUpDown.Enabled = False
            Me.PowerUpDown.Enabled = False
            If (Me.CheckBox_Cont.Checked = True) Then
                Me.Button_Start.Enabled = False
                Me.Button_Stop.Enabled = True
                Me.TimerSweep.Enabled = True
                CurrSynth.SynthObj.Sweeping = True
            Else
                Me.Button_Start.Enabled = True
                Me.Button_Stop.Enabled = False
                CurrSynth.SynthObj.Sweeping = False
            End If

        End If
        
        ' Process error.
        If ((PRet1 <> TALDAVEX_ERROR_CODES.TALDAVEX_OK) Or (PRet2 <> TALDAVEX_ERROR_CODES.TALDAVEX_OK) Or (PRet3 <> TALDAVEX_ERROR_CODES.TALDAVEX_OK) Or (PRet4 <> TALDAVEX_ERROR_CODES.TALDAVEX_OK)) Then
            ' A failure in any of the up to four results colours the whole box; nothing shows
            ' which command failed.
            Me.ComboBox_Sweep.BackColor = m_ErrorBackColor
        Else
            ' Success restores the normal colour and clears a red left by an earlier failed
            ' selection.
            If (Me.ComboBox_Sweep.BackColor <> m_NormalBackColor) Then
                Me.ComboBox_Sweep.BackColor = m_NormalBackColor
            End If
        End If

        ' Set in update.
        ComboxSweepInUpdate = False

        ' Refresh all controls.
        Me.RefreshAllAttributes()

    End Sub
    ''' <summary>
    ''' SelectedIndexChanged also fires when code sets SelectedIndex, so the InUpdate and Enabled
    ''' checks in Process_SweepMode are the only filter between a change and a device write.
    ''' </summary>
    Private Sub ComboBox_Sweep_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Sweep.SelectedIndexChanged
        Me.Process_SweepMode()
    End Sub
    ''' <summary>
    ''' The flag stays raised while the list is open, and DropDownClosed lowers it;
    ''' Process_SweepMode also raises and lowers it around its own writes.
    ''' </summary>
    Private Sub ComboBox_Sweep_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Sweep.DropDown
        ComboxSweepInUpdate = True
    End Sub
    Private Sub ComboBox_Sweep_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Sweep.DropDownClosed
        ComboxSweepInUpdate = False
    End Sub
  
    ''' <summary>
    ''' Sends the sweep count whenever the up/down reports a change, unless the synth is missing, an
    ''' update is in progress or the entry is flagged invalid.
    ''' </summary>
    Private Sub SweepUpDown_Change() Handles SweepUpDown.Change

        ' Check that we have an instance pointer.
        If (CurrSynth.SynthObj Is Nothing Or InUpdate = True) Then
            Exit Sub
        End If

        ' Check for error.
        If (Me.SweepUpDown.TextField_1.BackColor = Me.SweepUpDown.ErrorBackColor) Then
            Exit Sub
        End If

        ' Change value.
        Dim PRet1 As TALDAVEX_ERROR_CODES
        ' CULng converts to an unsigned Long, so a negative value raises an OverflowException
        ' instead of reaching SetSweepCount.
        PRet1 = CurrSynth.SynthObj.SetSweepCount(CULng(SweepUpDown.Value))

        ' Process error.
        If (PRet1 <> TALDAVEX_ERROR_CODES.TALDAVEX_OK) Then
            ' Do nothing.
        End If

        ' Refresh all controls.
        Me.RefreshAllAttributes()

    End Sub
    ''' <summary>
    ''' Same pattern as SweepUpDown_Change, for the dwell time.
    ''' </summary>
    Private Sub DwellTimeUpDown_Change() Handles DwellTimeUpDown.Change

        ' Check that we have an instance pointer.
        If (CurrSynth.SynthObj Is Nothing Or InUpdate = True) Then
            Exit Sub
        End If

        ' Check for error.
        If (Me.DwellTimeUpDown.TextField_1.BackColor = Me.DwellTimeUpDown.ErrorBackColor) Then
            Exit Sub
        End If

        ' Change value.
        Dim PRet1 As TALDAVEX_ERROR_CODES
        ' The value goes to SetDwellTime unconverted, with no range check here beyond the
        ' error-colour test above.
        PRet1 = CurrSynth.SynthObj.SetDwellTime(DwellTimeUpDown.Value)

        ' Process error.
        If (PRet1 <> TALDAVEX_ERROR_CODES.TALDAVEX_OK) Then
            ' Do nothing.
        End If

        ' Refresh all controls.
        Me.RefreshAllAttributes()

    End Sub

    ''' <summary>
    ''' Applies the sweep direction chosen in ComboBox_Direction and colours the box by the result,
    ''' following the same guard and flag order as Process_SweepMode.
    ''' </summary>
    Private Sub Process_SweepDirection()

        ' Check that we have an instance pointer.
        If (CurrSynth.SynthObj Is Nothing Or InUpdate = True) Then
            Exit Sub
        End If
        If (ComboBox_Direction.Enabled = False) Then
            Exit Sub
        End If

        ' Set in update.
        ComboxDirectionInUpdate = True

        ' Create local variables.
        Dim PRet1 As TALDAVEX_ERROR_CODES = TALDAVEX_ERROR_CODES.TALDAVEX_FAILED_TO_WRITE_DEVICE

        ' Process direction.
        If (ComboBox_Direction.Text = "UP") Then
            ' Only the exact texts UP and DOWN send a command; any other text leaves PRet1 at its
            ' write-failure default and turns the box red.
            PRet1 = CurrSynth.SynthObj.SetDirection("UP")
        ElseIf (ComboBox_Direction.Text = "DOWN") Then
            PRet1 = CurrSynth.SynthObj.SetDirection("DOWN")
        End If

        ' Process error.
        If (PRet1 <> TALDAVEX_ERROR_CODES.TALDAVEX_OK) Then
            Me.ComboBox_Direction.BackColor = m_ErrorBackColor
        Else
            If (Me.ComboBox_Direction.BackColor <> m_NormalBackColor) Then
                Me.ComboBox_Direction.BackColor = m_NormalBackColor
            End If
        End If

        ' Set in update.
        ComboxDirectionInUpdate = False

        ' Refresh all controls.
        Me.RefreshAllAttributes()

    End Sub
    Private Sub ComboBox_Direction_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Direction.SelectedIndexChanged
        Me.Process_SweepDirection()
    End Sub
    Private Sub ComboBox_Direction_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Direction.DropDown
        ComboxDirectionInUpdate = True
    End Sub
    Private Sub ComboBox_Direction_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Direction.DropDownClosed
        ComboxDirectionInUpdate = False
    End Sub

    ''' <summary>
    ''' Applies the trigger slope chosen in ComboBox_TrigSlope, with the same guards, flag handling
    ''' and error colouring as the direction handler.
    ''' </summary>
    Private Sub Process_TrigSlope()

        ' Check that we have an instance pointer.
        If (CurrSynth.SynthObj Is Nothing Or InUpdate = True) Then
            Exit Sub
        End If
        If (ComboBox_TrigSlope.Enabled = False) Then
            Exit Sub
        End If

        ' Set in update.
        ComboxTrigSlopeInUpdate = True

        ' Create local variables.
        Dim PRet1 As TALDAVEX_ERROR_CODES = TALDAVEX_ERROR_CODES.TALDAVEX_FAILED_TO_WRITE_DEVICE

        ' Process slope.
        If (ComboBox_TrigSlope.Text = "POSitive") Then
            ' The display text is passed unchanged as the slope argument; text matching none of
            ' the three items leaves PRet1 at the failure default.
            PRet1 = CurrSynth.SynthObj.SetTrigSlope("POSitive")
        ElseIf (ComboBox_TrigSlope.Text = "NEGative") Then
            PRet1 = CurrSynth.SynthObj.SetTrigSlope("NEGative")
        ElseIf (ComboBox_TrigSlope.Text = "EITHer") Then
            PRet1 = CurrSynth.SynthObj.SetTrigSlope("EITHer")
        End If

        ' Process error.
        If (PRet1 <> TALDAVEX_ERROR_CODES.TALDAVEX_OK) Then
            Me.ComboBox_TrigSlope.BackColor = m_ErrorBackColor
        Else
            If (Me.ComboBox_TrigSlope.BackColor <> m_NormalBackColor) Then
                Me.ComboBox_TrigSlope.BackColor = m_NormalBackColor
            End If
        End If

        ' Set in update.
        ComboxTrigSlopeInUpdate = False

        ' Refresh all controls.
        Me.RefreshAllAttributes()

    End Sub
    Private Sub ComboBox_TrigSlope_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_TrigSlope.SelectedIndexChanged
        Me.Process_TrigSlope()
    End Sub
    Private Sub ComboBox_TrigSlope_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_TrigSlope.DropDown
        ComboxTrigSlopeInUpdate = True
    End Sub
    Private Sub ComboBox_TrigSlope_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_TrigSlope.DropDownClosed
        ComboxTrigSlopeInUpdate = False
    End Sub

    ''' <summary>
    ''' Applies the trigger source chosen in ComboBox_TrigSource, following the same guard, flag and
    ''' colour pattern as the other combo handlers.
    ''' </summary>
    Private Sub Process_TrigSource()

        ' Check that we have an instance pointer.
        If (CurrSynth.SynthObj Is Nothing Or InUpdate = True) Then
            Exit Sub
        End If
        If (ComboBox_TrigSource.Enabled = False) Then
            Exit Sub
        End If

        ' Set in update.
        ComboxTrigSourceInUpdate = True

        ' Create local variables.
        Dim PRet1 As TALDAVEX_ERROR_CODES = TALDAVEX_ERROR_CODES.TALDAVEX_FAILED_TO_WRITE_DEVICE

        ' Process Source.
        If (ComboBox_TrigSource.Text = "IMMediate") Then
            ' The display names are shortened to IMM, EXT or BUS before sending, and
            ' Button_Start_Click compares GetTrigSource's result against the same short forms.
            PRet1 = CurrSynth.SynthObj.SetTrigSource("IMM")
        ElseIf (ComboBox_TrigSource.Text = "EXTernal") Then
            PRet1 = CurrSynth.SynthObj.SetTrigSource("EXT")
        ElseIf (ComboBox_TrigSource.Text = "BUS") Then
            PRet1 = CurrSynth.SynthObj.SetTrigSource("BUS")
        End If

        ' Process error.
        If (PRet1 <> TALDAVEX_ERROR_CODES.TALDAVEX_OK) Then
            Me.ComboBox_TrigSource.BackColor = m_ErrorBackColor
        Else
            If (Me.ComboBox_TrigSource.BackColor <> m_NormalBackColor) Then
                Me.ComboBox_TrigSource.BackColor = m_NormalBackColor
            End If
        End If

        ' Set in update.
        ComboxTrigSourceInUpdate = False

        ' Refresh all controls.
        Me.RefreshAllAttributes()

    End Sub

    ''' <summary>
    ''' Puts the user interface into its sweeping state after the device has accepted StartSweep; it
    ''' sends nothing to the device itself.
    ''' </summary>
    Private Sub StartSweep()

        ' Check that we have an instance pointer.
        If (CurrSynth.SynthObj Is Nothing Or InUpdate = True) Then
            Exit Sub
        End If

        ' Perform set up
        If ((ComboBox_Sweep.Text = "Frequency Sweep") Or (ComboBox_Sweep.Text = "Frequency List")) Then
            Me.FrequencyUpDown.Enabled = False 'disable frequency 
        ElseIf ((ComboBox_Sweep.Text = "Power Sweep") Or (ComboBox_Sweep.Text = "Power List")) Then
            Me.PowerUpDown.Enabled = False 'disable power 
        ElseIf (ComboBox_Sweep.Text = "Frequency+Power List") Then
            Me.FrequencyUpDown.Enabled = False 'disable frequency
            Me.PowerUpDown.Enabled = False 'disable power
        End If
        Me.Button_Start.Enabled = False
        Me.Button_Stop.Enabled = True
        ' Starting TimerSweep hands control to ProcessSweep, which alone undoes these settings
        ' when the condition register shows the sweep has ended.
        Me.TimerSweep.Enabled = True
        CurrSynth.SynthObj.Sweeping = True

        If (Not (FreqListObj Is Nothing)) Then
            ' List controls are locked only in the three list modes; FreqListObj may be Nothing,
            ' and then this step is skipped.
            If ((ComboBox_Sweep.Text = "Frequency List") Or _
                (ComboBox_Sweep.Text = "Power List") Or _
                (ComboBox_Sweep.Text = "Frequency+Power List")) Then

                Dim s As Object
                ' Each entry is late-bound through Object, so any control with an Enabled property
                ' can sit in the collection; one without it fails at run time.
                For Each s In FreqListObj.BaseListSweepControlCollection
                    s.Enabled = False
                Next
                ' The warning stays visible until ProcessSweep hides it at the end of the sweep.
                FreqListObj.Label_Warning.Visible = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs on each TimerSweep tick and once after a successful stop. It refreshes the display,
    ''' reads the condition register, and restores the idle interface only when the sweep bits are
    ''' clear.
    ''' </summary>
    Private Sub ProcessSweep()

        ' Check that we have an instance pointer.
        If (CurrSynth.SynthObj Is Nothing Or InUpdate = True) Then
            Exit Sub
        End If

        ' Refresh all controls.
        Me.RefreshAllAttributes()

        ' check for done sweeping
        Dim Conditionreg As Integer
        Dim ret As TALDAVEX_ERROR_CODES
        Dim s As Object
        ' OperCondition fills Conditionreg by reference. If the read fails, nothing changes and
        ' the next tick tries again.
        ret = CurrSynth.SynthObj.OperCondition(Conditionreg)
        ' The mask is 8 Or 32 = 40. A register value of 8 gives 8 And 40 = 8, so the sweep is
        ' still running; a value of 4 gives 4 And 40 = 0, so the sweep counts as finished.
        If ((ret = TALDAVEX_ERROR_CODES.TALDAVEX_OK) AndAlso ((Conditionreg And ((1 << 3) Or (1 << 5))) = 0)) Then
            Me.TimerSweep.Enabled = False
            Me.Button_Start.Enabled = True
            Me.Button_Stop.Enabled = False
            CurrSynth.SynthObj.Sweeping = False
            ' The trigger button is disabled again, because Button_Start_Click enables it only for
            ' the sweep being started.
            Me.Button_Trig.Enabled = False

            ' refresh the GUI
            Me.RefreshAllAttributes()

            ' Undoes the locking done in StartSweep and reloads the list display; this runs in
            ' every mode, not only the list modes.
            If Not (FreqListObj Is Nothing) Then
                For Each s In FreqListObj.BaseListSweepControlCollection
                    s.Enabled = True
                Next
                FreqListObj.Label_Warning.Visible = False
                FreqListObj.LoadGUIList(False)
            End If

        End If

    End Sub
    ''' <summary>
    ''' TimerSweep's interval sets how often the device is polled and the display refreshed while
    ''' sweeping.
    ''' </summary>
    Private Sub TimerSweep_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerSweep.Tick
        Me.ProcessSweep()
    End Sub
    ''' <summary>
    ''' Starts the sweep on the device first and changes the interface only when that succeeds, so a
    ''' failed start leaves the controls as they were.
    ''' </summary>
    Private Sub Button_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Start.Click

        ' Check that we have an instance pointer.
        If (CurrSynth.SynthObj Is Nothing Or InUpdate = True) Then
            Exit Sub
        End If

        ' Perform sweep start
        Dim PRet1 As TALDAVEX_ERROR_CODES
        Dim trigsource As String = ""
        PRet1 = CurrSynth.SynthObj.StartSweep
        If (PRet1 = TALDAVEX_ERROR_CODES.TALDAVEX_OK) Then

            ' Trig is enabled only when GetTrigSource returns 0 and reports EXT or BUS; with IMM,
            ' or when the query fails, the button stays disabled.
            If ((CurrSynth.SynthObj.GetTrigSource(trigsource) = 0) _
                             AndAlso ((trigsource = "EXT") Or (trigsource = "BUS"))) Then
                Button_Trig.Enabled = True ' need trigger
            End If

            ' Calls the private StartSweep, not the device method of the same name, to lock the
            ' inputs and start polling.
            StartSweep()
        End If

    End Sub
    ''' <summary>
    ''' Stops the sweep on the device and, on success, checks its state at once through
    ''' ProcessSweep.
    ''' </summary>
    Private Sub Button_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Stop.Click

        ' Check that we have an instance pointer.
        If (CurrSynth.SynthObj Is Nothing Or InUpdate = True) Then
            Exit Sub
        End If

        ' Perform sweep stop
        Dim PRet1 As TALDAVEX_ERROR_CODES
        PRet1 = CurrSynth.SynthObj.StopSweep()
        If (PRet1 = TALDAVEX_ERROR_CODES.TALDAVEX_OK) Then
            ' If bits 3 and 5 are already clear, the controls reset now; otherwise TimerSweep
            ' stays enabled and keeps polling until they are.
            ProcessSweep()
        End If

    End Sub
    Private Sub ComboBox_TrigSource_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_TrigSource.SelectedIndexChanged
        Me.Process_TrigSource()
    End Sub
    Private Sub ComboBox_TrigSource_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_TrigSource.DropDown
        ComboxTrigSourceInUpdate = True
    End Sub
    Private Sub ComboBox_TrigSource_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_TrigSource.DropDownClosed
        ComboxTrigSourceInUpdate = False
    End Sub

#End Region ' Sweep

    ''' <summary>
    ''' Opens the device on CurrSynth.COMID and enables the interface only when the open, the
    ''' firmware-revision check and ReadAllAttributes all succeed.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click

        ' Create the synth object if needed.
        If (CurrSynth.SynthObj Is Nothing) Then
            ' A SynthClass is built only when none exists, so a retry after a failed open starts
            ' from a new object.
            Dim NewSynth As New SynthClass
            NewSynth.Init(CurrSynth.Type)
            CurrSynth.SynthObj = NewSynth
        End If

        ' Open the device.
        If (CurrSynth.SynthObj.Open(CurrSynth.COMID) = 0) Then
            ' A firmware revision of TALDAVEX_VALUE_OUT_OF_RANGE, or a failed attribute read, closes
            ' the device and drops the object. The next Open then builds a new SynthClass.
            If (CurrSynth.SynthObj.GetFirmwareRev() = TALDAVEX_ERROR_CODES.TALDAVEX_VALUE_OUT_OF_RANGE) Then
                CurrSynth.SynthObj.Close()
                CurrSynth.SynthObj = Nothing
            ElseIf (ReadAllAttributes() = False) Then
                CurrSynth.SynthObj.Close()
                CurrSynth.SynthObj = Nothing
            Else
                ' Menu item 1 (Open) is the one item disabled once a device is open, and it is
                ' re-enabled by Close and by the poll timer.
                EnableAllControls(True)
                Me.Button_ReMap.Text = "REFRESH"
                ContextMenuStrip1.Items(0).Enabled = True
                ContextMenuStrip1.Items(1).Enabled = False
                ContextMenuStrip1.Items(2).Enabled = True
                ContextMenuStrip1.Items(3).Enabled = True
                ContextMenuStrip1.Items(4).Enabled = True
                ContextMenuStrip1.Items(5).Enabled = True
                ContextMenuStrip1.Items(6).Enabled = True
                ContextMenuStrip1.Items(7).Enabled = True
                ContextMenuStrip1.Items(8).Enabled = True
                ' Setting State marks the device as open for Timer_PollDevice_Tick, which only
                ' tears down entries whose State is True.
                CurrSynth.State = True

                ' update the matching entry in the list
                Dim i As Integer
                ' CurrSynth is written into the first SynthList entry with the same COMID; if none
                ' matches, the list is left unchanged.
                For i = 0 To NumSynthList - 1
                    If (SynthList(i).COMID = CurrSynth.COMID) Then
                        SynthList(i) = CurrSynth
                        Exit For
                    End If
                Next
            End If
        Else
            ' A failed open drops the object without calling Close.
            CurrSynth.SynthObj = Nothing
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Re-reads the device state into the controls on request.
    ''' </summary>
    Private Sub RefreshToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshToolStripMenuItem.Click
        Me.RefreshAllAttributes()
    End Sub

    ''' <summary>
    ''' Closes the open device, releases the object and returns the interface and menus to the
    ''' not-connected state set up by OpenToolStripMenuItem_Click.
    ''' </summary>
    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click

        ' Check that we have an instance pointer.
        If (CurrSynth.SynthObj Is Nothing Or InUpdate = True) Then
            Exit Sub
        End If

        ' Close the device and disable the controls.
        EnableAllControls(False)
        CurrSynth.SynthObj.Close()
        CurrSynth.SynthObj = Nothing
        Me.Button_ReMap.Text = "OPEN"
        ' The menu states are the reverse of a successful open: Remap Hardware and Open on, items
        ' 2 to 8 off.
        ContextMenuStrip1.Items(0).Enabled = True
        ContextMenuStrip1.Items(1).Enabled = True
        ContextMenuStrip1.Items(2).Enabled = False
        ContextMenuStrip1.Items(3).Enabled = False
        ContextMenuStrip1.Items(4).Enabled = False
        ContextMenuStrip1.Items(5).Enabled = False
        ContextMenuStrip1.Items(6).Enabled = False
        ContextMenuStrip1.Items(7).Enabled = False
        ContextMenuStrip1.Items(8).Enabled = False
        ' Trig and Stop are disabled here as well, since a sweep left running has no device object
        ' to poll any more.
        Me.Button_Trig.Enabled = False
        Me.Button_Stop.Enabled = False

    End Sub

#End Region ' private functions

#Region " GUI Processing "

    ''' <summary>
    ''' Cursor.Position is in screen coordinates, which is what ContextMenuStrip.Show(x, y) expects.
    ''' </summary>
    Private Sub PrivaTo_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        If (e.Button = Windows.Forms.MouseButtons.Right) Then
            ContextMenuStrip1.Show(Cursor.Position.X, Cursor.Position.Y)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the hardware map and then lets SetContextMenuItemList set the menu items for the
    ''' ReMap Hardware state.
    ''' </summary>
    Private Sub RemapHardwareToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemapHardwareToolStripMenuItem.Click

        ' Call ReMap Hardware
        Me.MapHardware()
        Me.SetContextMenuItemList("ReMap Hardware")

    End Sub

    ''' <summary>
    ''' The menu item's check state after the click decides whether the sweep parameter area is
    ''' shown or hidden.
    ''' </summary>
    Private Sub ShowSweepParametersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowSweepParametersToolStripMenuItem.Click

        ' Process the state click
        If (ShowSweepParametersToolStripMenuItem.CheckState = CheckState.Checked) Then
            ShowSweepChangeHeight(True)
        Else
            ShowSweepChangeHeight(False)
        End If

    End Sub

    ''' <summary>
    ''' Each click opens a new, non-modal About window.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim AboutForm As New frmAbout
        AboutForm.Show()
        AboutForm.BringToFront()
    End Sub

    ''' <summary>
    ''' Sends the compatibility setting and ignores the result. The RemapNeeded flag is used by
    ''' Timer_PollDevice_Tick, which remaps the hardware when the current device's port later
    ''' disappears.
    ''' </summary>
    Private Sub T2100_Compatible_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T2100_Compatible.Click
        If (CurrSynth.SynthObj Is Nothing Or InUpdate = True) Then
            Exit Sub
        End If
        If (Me.T2100_Compatible.CheckState = CheckState.Checked) Then
            CurrSynth.SynthObj.SetT2100CompatMode("T2100")
        Else
            CurrSynth.SynthObj.SetT2100CompatMode("OFF")
        End If
        RemapNeeded = True
    End Sub

    ''' <summary>
    ''' Sends a trigger and, on success, moves focus to the Stop button.
    ''' </summary>
    Private Sub Button_Trig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Trig.Click

        ' Check that we have an instance pointer.
        If (CurrSynth.SynthObj Is Nothing Or InUpdate = True) Then
            Exit Sub
        End If

        ' Call Trig.
        Dim PRet1 As TALDAVEX_ERROR_CODES
        PRet1 = CurrSynth.SynthObj.Trig
        If PRet1 = TALDAVEX_ERROR_CODES.TALDAVEX_OK Then
            Me.Button_Stop.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when a WMI Win32_SerialPort entry is a USB device with a product ID in the
    ''' accepted set, has DeviceID equal to portStr, and reports Status "OK". The method runs a full
    ''' WMI enumeration on every call.
    ''' </summary>
    Private Function IsUSBPortUp(ByVal portStr As String) As Boolean

        Dim USBClass As New System.Management.ManagementClass("Win32_SerialPort")
        Dim USBCollection As System.Management.ManagementObjectCollection = USBClass.GetInstances()
        Dim ProdID As String = ""
        Dim FoundSynth As Boolean = False
        Dim FoundSynthStatus As String = ""
        Dim USBMEMBER As System.Management.ManagementObject
        Dim DeviceID As String

        For Each USBMEMBER In USBCollection

            DeviceID = USBMEMBER("PNPDeviceID").ToString()

            Dim mSplitArray() As String
            ' A USB PNPDeviceID has three backslash-separated parts, such as USB, the VID/PID/REV
            ' block and an instance part; any other count is skipped.
            mSplitArray = DeviceID.Split("\")
            If (mSplitArray.Length = 3) Then

                ' split the first piece of data
                If (mSplitArray(0) = "USB") Then
                    If (mSplitArray(1).Contains("1EBA")) Then
                        ProdID = ""
                        ' In "VID_1EBA&PID_2240&REV_XXXX" the prefix "VID_1EBA&PID_" is 13
                        ' characters long, so Substring(13, 4) yields "2240". Shorter strings
                        ' leave ProdID empty, and that never matches.
                        If (mSplitArray(1).Length >= 17) Then ' VID_1EBA&PID_XXXX&REV_XXXX
                            ProdID = mSplitArray(1).Substring(13, 4)
                        End If
                        If ((ProdID = "2100") Or (ProdID = "2240") Or (ProdID = "2220") Or (ProdID = "2270")) Then
                            ' DeviceID holds the COM port name, which is compared exactly with
                            ' portStr.
                            If (USBMEMBER("DeviceID").ToString() = portStr) Then 'COM4
                                FoundSynthStatus = USBMEMBER("Status").ToString()
                                ' A matching port whose status is not "OK" does not end the loop,
                                ' so a later entry for the same port can still match.
                                If (FoundSynthStatus = "OK") Then
                                    FoundSynth = True
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                End If

            End If

        Next

        If (FoundSynth = True) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Each tick checks every SynthList entry's port. For a vanished port whose entry is open, it
    ''' closes the object and clears the entry; if that entry is the current device, the interface
    ''' is also reset.
    ''' </summary>
    Private Sub Timer_PollDevice_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_PollDevice.Tick

        ' Check that we have an instance pointer.
        If (CurrSynth.SynthObj Is Nothing Or InUpdate = True) Then
            Exit Sub
        End If

        ' check to see if USB device and CurrSynth device is still connected
        Dim i As Integer
        For i = 0 To NumSynthList - 1

            ' check to see if we are still connected
            If (IsUSBPortUp(SynthList(i).COMID) = False) Then
                If (SynthList(i).State = True) Then
                    ' SynthObj is used here without a Nothing check, so an entry with State True
                    ' is expected to hold an object.
                    If (SynthList(i).SynthObj.IsOpen = True) Then
                        SynthList(i).SynthObj.Close()
                    End If

                    ' check to see if device is CurrSynth
                    If (CurrSynth.COMID = SynthList(i).COMID) Then
                        CurrSynth.SynthObj = Nothing
                        CurrSynth.State = False

                        ' set the remap text and disable all context menu
                        ContextMenuStrip1.Items(0).Enabled = True ' Remap Hardware
                        ContextMenuStrip1.Items(1).Enabled = True ' Open
                        ContextMenuStrip1.Items(2).Enabled = False ' Close all others
                        ContextMenuStrip1.Items(3).Enabled = False
                        ContextMenuStrip1.Items(4).Enabled = False
                        ContextMenuStrip1.Items(5).Enabled = False
                        ContextMenuStrip1.Items(6).Enabled = False
                        ContextMenuStrip1.Items(7).Enabled = False
                        ContextMenuStrip1.Items(8).Enabled = False

                        EnableAllControls(False)
                        ' When the compatibility mode has changed, the hardware is remapped
                        ' instead of offering OPEN. Exit Sub then skips clearing this entry and
                        ' checking the remaining entries until the next tick.
                        If (RemapNeeded = True) Then
                            Me.MapHardware()
                            Me.Button_ReMap.Text = "ReMap Hardware"
                            RemapNeeded = False
                            Exit Sub
                        Else
                            Me.Button_ReMap.Text = "OPEN"
                        End If
                    End If

                    ' clear the device entry
                    SynthList(i).SynthObj = Nothing
                    SynthList(i).State = False
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Sets DwellTimeUpDown's step from the menu text box when Enter is pressed. Accepted values
    ''' hide the menu; rejected ones turn the box red and leave the increment unchanged.
    ''' </summary>
    Private Sub ToolStripTextBox_DwellStep_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox_DwellStep.KeyUp

        ' Check what key was pressed.
        If (e.KeyCode = Keys.Enter) Then

            ' Get the value from the text box.
            Dim value As Double
            ' Text that does not parse as a number goes to the Else branch and turns the box red.
            If (Get_Double_From_String(ToolStripTextBox_DwellStep.Text, value, 0, 0) = True) Then

                ' The step must lie between Resolution and Maximum minus Minimum. For example,
                ' with a range of 0 to 10 and a resolution of 0.001, 0.0005 and 12 are rejected
                ' and 0.5 is accepted.
                If (value < DwellTimeUpDown.Resolution) Then
                    Me.ToolStripTextBox_DwellStep.BackColor = Me.m_ErrorBackColor
                ElseIf (value > (DwellTimeUpDown.Maximum - DwellTimeUpDown.Minimum)) Then
                    Me.ToolStripTextBox_DwellStep.BackColor = Me.m_ErrorBackColor
                Else
                    ' Only the step size of the up/down changes here; nothing is sent to the
                    ' device.
                    DwellTimeUpDown.Increment = value
                    Me.ToolStripTextBox_DwellStep.BackColor = Me.m_NormalBackColor
                    ContextMenuStrip1.Hide()
                End If

                ' Error parsing real number.
            Else
                Me.ToolStripTextBox_DwellStep.BackColor = Me.m_ErrorBackColor
            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills the text box with the current increment in the up/down's own display format, so the
    ''' user edits what is in effect.
    ''' </summary>
    Private Sub SetDwellStepToolStripMenuItem_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetDwellStepToolStripMenuItem.DropDownOpening
        ToolStripTextBox_DwellStep.Text = Format(DwellTimeUpDown.Increment, DwellTimeUpDown.DisplayFormat)
    End Sub

    Private Sub OutputBlankingToolStripMenuItem_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutputBlankingToolStripMenuItem.DropDownOpening

        ' Check that we have an instance pointer.
        If (CurrSynth.SynthObj Is Nothing Or InUpdate = True) Then
            Exit Sub
        End If

        Dim outblanking As Boolean
        ' The menu is marked only when IsOutpBlanking returns 0; after a failed query the
        ' selection is left as it was.
        If (CurrSynth.SynthObj.IsOutpBlanking(outblanking) = 0) Then
            If (outblanking = True) Then
                ' Item 1 is selected when blanking is on and item 0 when it is off, so the order
                ' of the drop-down items must match this mapping.
                OutputBlankingToolStripMenuItem.DropDown.Items.Item(1).Select()
            Else
                OutputBlankingToolStripMenuItem.DropDown.Items.Item(0).Select()
            End If
        End If

    End Sub

#End Region 'Gui Processing

End Class
