' Handles the settings side of a synthesizer control panel. The load handler sets GUI defaults and
' maps hardware. The ReMap button and combo box select, open and refresh one synthesizer from
' SynthList, and the other handlers turn user edits into calls on CurrSynth.SynthObj. Every device
' handler returns early when no SynthObj exists or InUpdate is set, and most end with
' RefreshAllAttributes so the controls show what the device reports. Sweep start/stop text boxes
' commit on Enter or on losing focus through per-field pending flags, and the Cont check box locks
' the swept controls while the Sweeping flag is set.
Partial Public Class PrivaTo
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Sets default control values, builds the sweep control group and tooltips, and calls
    ''' MapHardware last. The change handlers below return while CurrSynth has no SynthObj, so in
    ''' that case these defaults change only the GUI.
    ''' </summary>
    Private Sub PrivaTo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The log is written only when USELOGFILE is set, and each load replaces the previous
        ' file. It goes to the user's temp folder, which needs no administrator rights.
        If (USELOGFILE) Then
            Dim LogFile As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "TALDAVEXSynth.log")
            If (System.IO.File.Exists(LogFile)) Then
                System.IO.File.Delete(LogFile)
            End If
            oWrite = System.IO.File.CreateText(LogFile)
            If (oWrite Is Nothing) Then
                Console.WriteLine("Error to open file TALDAVEXSynth.log for writing")
            End If
        End If

        ' make sure these control are disabled
        CheckBox_Remote.Enabled = False
        CheckBox_Lockout.Enabled = False
        CheckBox_RFOutputOn.Enabled = False
        CheckBox_Cont.Enabled = False

        ' The start/stop boxes hold plain text that the Process_ routines parse only once a device
        ' is open, so these strings are just the initial display.
        FrequencyUpDown.Value = 10005
        FreqStepUpDown.Value = 0.000001
        TextBox_FreqStart.Text = "10.000000"
        TextBox_FreqStop.Text = "40000.000000"
        PowerUpDown.TextField_1.Text = "-60.0"
        PowerStepUpDown.TextField_1.Text = "0.1"
        TextBox_PowerStart.Text = "-60.0"
        TextBox_PowerStop.Text = "30.0"
        PowOutLabel.Visible = False

        ' Sweep mode texts must match the strings CheckBox_Cont compares against; "No Sweep"
        ' matches none of them, so continuous mode started in this state locks no controls.
        ComboBox_Sweep.Text = "No Sweep"

        SweepUpDown.Value = 1
        DwellTimeUpDown.Value = 0.003
        SweepUpDown.TextField_1.Text = "1"
        ComboBox_Direction.Text = "UP"

        ComboBox_TrigSource.Text = "IMMediate"
        ComboBox_TrigSlope.Text = "POSitive"

        ' make sure these control are disabled
        Button_Start.Enabled = False
        Button_Stop.Enabled = False
        Button_Trig.Enabled = False

        ' Clears any error color on the value fields, because the Change handlers refuse to send a
        ' value while its field shows the error color.
        FrequencyUpDown.TextField_1.BackColor = m_NormalBackColor
        FreqStepUpDown.TextField_1.BackColor = m_NormalBackColor
        PowerUpDown.TextField_1.BackColor = m_NormalBackColor
        PowerStepUpDown.TextField_1.BackColor = m_NormalBackColor
        TextBox_FreqStart.BackColor = m_NormalBackColor
        TextBox_FreqStop.BackColor = m_NormalBackColor
        TextBox_PowerStart.BackColor = m_NormalBackColor
        TextBox_PowerStop.BackColor = m_NormalBackColor

        ' Only items 0, 1, 9 and 10 are enabled until a synth is opened; the open and select paths
        ' below toggle items 0 to 8 and never touch 9 or 10.
        ContextMenuStrip1.Items(0).Enabled = True
        ContextMenuStrip1.Items(1).Enabled = True
        ContextMenuStrip1.Items(2).Enabled = False
        ContextMenuStrip1.Items(3).Enabled = False
        ContextMenuStrip1.Items(4).Enabled = False
        ContextMenuStrip1.Items(5).Enabled = False
        ContextMenuStrip1.Items(6).Enabled = False
        ContextMenuStrip1.Items(7).Enabled = False
        ContextMenuStrip1.Items(8).Enabled = False
        ContextMenuStrip1.Items(9).Enabled = True
        ContextMenuStrip1.Items(10).Enabled = True

        ' Groups the sweep setup controls into one Collection so they can be handled as a set; it
        ' is rebuilt each time Load runs.
        BaseSweepControlCollection = New Collection
        BaseSweepControlCollection.Add(Button_Start)
        BaseSweepControlCollection.Add(Button_Stop)
        BaseSweepControlCollection.Add(FreqStartLabel)
        BaseSweepControlCollection.Add(FreqStopLabel)
        BaseSweepControlCollection.Add(PowerStartLabel)
        BaseSweepControlCollection.Add(PowerStopLabel)
        BaseSweepControlCollection.Add(TextBox_FreqStart)
        BaseSweepControlCollection.Add(TextBox_FreqStop)
        BaseSweepControlCollection.Add(TextBox_PowerStart)
        BaseSweepControlCollection.Add(TextBox_PowerStop)
        BaseSweepControlCollection.Add(CheckBox_Cont)
        BaseSweepControlCollection.Add(ComboBox_Sweep)
        BaseSweepControlCollection.Add(CountLabel)
        BaseSweepControlCollection.Add(SweepUpDown)
        BaseSweepControlCollection.Add(DwellTimeLabel)
        BaseSweepControlCollection.Add(DwellTimeUpDown)
        BaseSweepControlCollection.Add(DirectionLabel)
        BaseSweepControlCollection.Add(ComboBox_Direction)
        BaseSweepControlCollection.Add(TrigSourceLabel)
        BaseSweepControlCollection.Add(ComboBox_TrigSource)
        BaseSweepControlCollection.Add(Button_Trig)
        BaseSweepControlCollection.Add(ComboBox_TrigSlope)

        ' Times are in milliseconds: the tip appears after half a second and stays five seconds,
        ' and ShowAlways lets it appear even when the form is not active.
        ToolTip_SCPI.AutoPopDelay = 5000
        ToolTip_SCPI.InitialDelay = 500
        ToolTip_SCPI.ReshowDelay = 500
        ToolTip_SCPI.ShowAlways = True

        ' Set up the ToolTip text for the Button and Checkbox.
        ToolTip_SCPI.SetToolTip(Me.Button_Start, "INITiate")
        ' Tooltip texts are SCPI commands in the standard mixed-case form, where the capital
        ' letters give the short form of each mnemonic.
        ToolTip_SCPI.SetToolTip(Me.Button_Stop, "ABORt")
        ToolTip_SCPI.SetToolTip(Me.Button_Trig, "TRIGger")
        ToolTip_SCPI.SetToolTip(Me.CheckBox_Cont, "INITiate:CONTinuous")

        ' Runs after all defaults are set, so whatever it changes on the controls is not
        ' overwritten by them.
        MapHardware()

    End Sub

    ''' <summary>
    ''' The button caption acts as the state: "ReMap Hardware" maps hardware, "OPEN" opens the
    ''' selected synth, and "REFRESH" re-reads an open one. The comparisons need these exact strings
    ''' as this file sets them.
    ''' </summary>
    Private Sub Button_ReMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ReMap.Click
        Dim Retval As Int32
        Dim i As Int32

        ' HANDLE THE MAP BUTTON
        If (Button_ReMap.Text = "ReMap Hardware") Then
            MapHardware()
            Exit Sub
        End If

        ' HANDLE THE OPEN BUTTON
        If (Button_ReMap.Text = "OPEN") Then
            ' An empty selection means no synth was picked, so nothing is opened.
            If (ComboBox_ReMap.Text = "") Then
                Exit Sub
            End If

            ' Creates the device object only on first open; a SynthObj kept from an earlier open
            ' is reused.
            If (CurrSynth.SynthObj Is Nothing) Then
                Retval = 0
                Dim NewSynth As New SynthClass
                NewSynth.Init(CurrSynth.Type)
                CurrSynth.SynthObj = NewSynth
            End If

            ' A nonzero return from Open is failure; clearing SynthObj makes the next OPEN create
            ' a fresh object.
            Retval = CurrSynth.SynthObj.Open(CurrSynth.COMID)
            If (Retval <> 0) Then
                ' IF THE SYNTH OPEN FAILS, THEN SET SYNTH OBJECT NOTHING WAS
                ' CREATED BY THIS OPEN CALL.
                CurrSynth.SynthObj = Nothing
                Exit Sub
            End If

            Dim FirmwareRet As Int32
            ' Open succeeding is then checked by querying the device; only the out-of-range code
            ' is treated as failure here.
            FirmwareRet = CurrSynth.SynthObj.GetFirmwareRev()
            If (FirmwareRet = TALDAVEX_ERROR_CODES.TALDAVEX_VALUE_OUT_OF_RANGE) Then
                ' IF WE CAN'T GET THE SYNTH FIRMWARE REVISION
                ' THEN OPEN WAS NOT SUCCESS. THIS HAPPEN IF WE
                ' OPEN ALTHOUGH THE CLOSE HAS NOT FINISHED YET.
                CurrSynth.SynthObj.Close()
                CurrSynth.SynthObj = Nothing
                Exit Sub
            End If

            ' IF WE CAN'T READ AN ATTRIBUTE, THEN WE REALLY ARE NOT TALKING
            ' TO AN TALDAVEX-T2220 SYNTH. CLOSE IT AND RETURN.
            If (ReadAllAttributes() = False) Then
                ' IF THIS OBJECT WAS CREATE AS PART OF THIS OPEN WE
                ' ASSUME THAT THIS IS THE WRONG DEVICE AND DESTROY IT.

                CurrSynth.SynthObj.Close()
                CurrSynth.SynthObj = Nothing
                Exit Sub
            End If

            ' Success path: controls become usable, the caption becomes REFRESH, and the menu
            ' swaps item 1 for items 2 to 8.
            EnableAllControls(True)

            Button_ReMap.Text = "REFRESH"
            ContextMenuStrip1.Items(0).Enabled = True
            ContextMenuStrip1.Items(1).Enabled = False
            ContextMenuStrip1.Items(2).Enabled = True
            ContextMenuStrip1.Items(3).Enabled = True
            ContextMenuStrip1.Items(4).Enabled = True
            ContextMenuStrip1.Items(5).Enabled = True
            ContextMenuStrip1.Items(6).Enabled = True
            ContextMenuStrip1.Items(7).Enabled = True
            ContextMenuStrip1.Items(8).Enabled = True
            CurrSynth.State = True

            ' UPDATE THE SYNTH PROPERTIES INTO THE SYNTHLIST
            For i = 0 To (NumSynthList - 1)
                If (SynthList(i).COMID = CurrSynth.COMID) Then
                    SynthList(i) = CurrSynth
                    Exit For
                End If
            Next

            Exit Sub
        End If

        ' Handle the REFRESH BUTTON
        If (Button_ReMap.Text = "REFRESH") Then
            ' READ AND UPDATE ALL SYNTH ATTRIBUTES
            ' THIS ALSO HANDLES ATTRIBUTE ERROR DISPLAY
            Call RefreshAllAttributes()

            ' The list table is reloaded only when the device counter differs from the GUI's
            ' ListCounter and no sweep runs. For example, a counter of 5 against a table of 3
            ' reloads, while 3 against 3 leaves it alone. A nonzero GetCounter return skips the
            ' check.
            If ((Not (CurrSynth.SynthObj Is Nothing)) And (Not (FreqListObj Is Nothing))) Then
                ' REFRESH ANY FREQUENCY LIST TABLE VALUES IF THERE ARE ANY ENTRIES
                Dim n As UInt32
                n = 0
                If (CurrSynth.SynthObj.GetCounter(n) = 0) Then
                    If ((Not (FreqListObj.ListCounter = n)) And (Not CurrSynth.SynthObj.Sweeping)) Then
                        FreqListObj.LoadGUIList(False)
                    End If
                End If
            End If
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Picks the SynthList entry whose model and serial match the combo text. It then sets the
    ''' caption, menu and control enable state to match whether that synth's object exists and is
    ''' open.
    ''' </summary>
    Private Sub ComboBox_ReMap_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_ReMap.SelectedIndexChanged
        ' THIS HANDLES SELECTING A DIFFERENT SYNTH MODULE

        Dim EntryText As String
        Dim EntryModel As String
        Dim EntrySerial As String
        Dim i As Int32
        Dim Foundit As Boolean = False

        EntryText = ComboBox_ReMap.Text

        ' Entry text is "TALDAVEX-T<model>#<serial>", as MapHardware writes it: the 4-character
        ' model starts at index 10 and the serial follows the "#" at index 14. Shorter text makes
        ' Substring throw.
        EntryModel = EntryText.Substring(10, 4)
        EntrySerial = EntryText.Substring(15)

        ' IF THIS IS THE CURRENT SYNTH THEN RETURN NO CHANGE
        If ((CurrSynth.Model = EntryModel) And (CurrSynth.Serial = EntrySerial)) Then
            Exit Sub
        End If

        ' LETS FIND THIS NEW DEVICE IN THE SynthList()
        For i = 0 To (NumSynthList - 1)
            If ((SynthList(i).Model = EntryModel) And (SynthList(i).Serial = EntrySerial)) Then
                CurrSynth = SynthList(i)
                Foundit = True
                ' No object yet: the synth was never opened or its open failed, so the user is
                ' offered OPEN.
                If (CurrSynth.SynthObj Is Nothing) Then
                    Me.Button_ReMap.Text = "OPEN"
                    ContextMenuStrip1.Items(0).Enabled = True
                    ContextMenuStrip1.Items(1).Enabled = True
                    ContextMenuStrip1.Items(2).Enabled = False
                    ContextMenuStrip1.Items(3).Enabled = False
                    ContextMenuStrip1.Items(4).Enabled = False
                    ContextMenuStrip1.Items(5).Enabled = False
                    ContextMenuStrip1.Items(6).Enabled = False
                    ContextMenuStrip1.Items(7).Enabled = False
                    ContextMenuStrip1.Items(8).Enabled = False
                    Call EnableAllControls(False)
                ElseIf (CurrSynth.SynthObj.IsOpen) Then
                    Call ReadAllAttributes()
                    Call EnableAllControls(True)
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
                Else
                    ' The object exists but is not open, so it must be opened again.
                    Me.Button_ReMap.Text = "OPEN"
                    ContextMenuStrip1.Items(0).Enabled = True
                    ContextMenuStrip1.Items(1).Enabled = True
                    ContextMenuStrip1.Items(2).Enabled = False
                    ContextMenuStrip1.Items(3).Enabled = False
                    ContextMenuStrip1.Items(4).Enabled = False
                    ContextMenuStrip1.Items(5).Enabled = False
                    ContextMenuStrip1.Items(6).Enabled = False
                    ContextMenuStrip1.Items(7).Enabled = False
                    ContextMenuStrip1.Items(8).Enabled = False
                    Call EnableAllControls(False)
                End If
                Exit For
            End If
        Next

        If (Not Foundit) Then
            ' RESET THIS COMBOBOX TEXT TO THE CURRENT SYNTH
            If (CurrSynth.SynthObj Is Nothing) Then
                EnableAllControls(False)
                Button_ReMap.Text = "ReMap Hardware"
            Else
                ComboBox_ReMap.Text = "TALDAVEX-T" + CurrSynth.Model + "#" + CurrSynth.Serial
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sends remote or local mode to match the box, then re-reads attributes so the box reflects
    ''' what the device accepted.
    ''' </summary>
    Private Sub CheckBox_Remote_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Remote.CheckedChanged
        ' HANDLE ON CLICK EVENT
        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        If (CheckBox_Remote.CheckState = System.Windows.Forms.CheckState.Checked) Then
            CurrSynth.SynthObj.GoToRemote()
        Else
            CurrSynth.SynthObj.GoToLocal()
        End If

        Call RefreshAllAttributes()

    End Sub

    ''' <summary>
    ''' Sends LocalLockout with the box's checked state, then re-reads attributes.
    ''' </summary>
    Private Sub CheckBox_Lockout_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Lockout.CheckedChanged
        ' HANDLE ON CLICK EVENT
        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        If (CheckBox_Lockout.CheckState = System.Windows.Forms.CheckState.Checked) Then
            CurrSynth.SynthObj.LocalLockout(True)
        Else
            CurrSynth.SynthObj.LocalLockout(False)
        End If

        Call RefreshAllAttributes()

    End Sub

    ''' <summary>
    ''' Sends RFOut with the box's checked state, then re-reads attributes.
    ''' </summary>
    Private Sub CheckBox_RFOutputOn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_RFOutputOn.CheckedChanged
        ' HANDLE ON CLICK EVENT
        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        If (CheckBox_RFOutputOn.CheckState = System.Windows.Forms.CheckState.Checked) Then
            CurrSynth.SynthObj.RFOut(True)
        Else
            CurrSynth.SynthObj.RFOut(False)
        End If

        Call RefreshAllAttributes()

    End Sub

    Private Sub FrequencyUpDown_Change() Handles FrequencyUpDown.Change
        Dim Retval As Int32

        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        ' When frequency is swept, CheckBox_Cont disables this control; a Change raised then is
        ' ignored so the sweep is not overridden.
        If (CurrSynth.SynthObj.Sweeping) Then
            If (FrequencyUpDown.Enabled = False) Then
                Exit Sub
            End If
        End If

        ' A field showing ErrorBackColor marks an invalid entry, and that value is not sent.
        If (FrequencyUpDown.TextField_1.BackColor = FrequencyUpDown.ErrorBackColor) Then
            Exit Sub
        End If

        Retval = CurrSynth.SynthObj.SetFrequency((FrequencyUpDown.Value))
        If (Retval <> 0) Then
        End If

        ' Refresh runs even when the set fails, so the display is re-read from the device.
        Call RefreshAllAttributes()
    End Sub

    Private Sub FreqStepUpDown_Change() Handles FreqStepUpDown.Change
        Dim Retval As Int32

        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        If (FreqStepUpDown.TextField_1.BackColor = FreqStepUpDown.ErrorBackColor) Then
            Exit Sub
        End If

        Retval = CurrSynth.SynthObj.SetFrequencyStep(FreqStepUpDown.Value)
        If (Retval <> 0) Then
        End If

        ' The frequency spin box then steps by the new step size; with the load default of
        ' 0.000001, each click moves it by that amount.
        FrequencyUpDown.Increment = FreqStepUpDown.Value

        Call RefreshAllAttributes()
    End Sub

    ' WE HANDLE FREQ START WITH A SEPERATE SUBROUTINE

    Private Sub Process_FreqStart()
        ' Parses TextBox_FreqStart and sends it as the sweep start frequency. On success the box
        ' is rewritten from the parsed Double, so text parsed as 10.5 shows as "10.5", not
        ' "10.500000". A parse failure or a nonzero device return sets the error color. That color
        ' stays until a later success.
        Dim NewVal As Double
        Dim Retval As Int32
        Dim ValOK As Boolean

        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        ' VERIFY VALID INPUT AND CONVERTS STRING TO A NUMBER
        ValOK = Get_Double_From_String(TextBox_FreqStart.Text, NewVal, 0, 0)

        If (ValOK) Then
            Retval = CurrSynth.SynthObj.SetFrequencyStart(NewVal)
            If (Retval = 0) Then
                TextBox_FreqStart.Text = NewVal.ToString
                If (TextBox_FreqStart.BackColor <> m_NormalBackColor) Then
                    TextBox_FreqStart.BackColor = m_NormalBackColor
                End If
                Call RefreshAllAttributes()
                Exit Sub
            Else
                TextBox_FreqStart.BackColor = m_ErrorBackColor
            End If
        Else
            TextBox_FreqStart.BackColor = m_ErrorBackColor
        End If

    End Sub

    ''' <summary>
    ''' Enter commits at once and clears the pending flag, so the following Leave does not send it
    ''' again; any other key only marks the text pending for Leave. While sweeping, the flag is set
    ''' again after the commit, so leaving the box sends the value once more.
    ''' </summary>
    Private Sub TextBox_FreqStart_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox_FreqStart.KeyUp
        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        ' SET NEW VALUES
        If (e.KeyCode = System.Windows.Forms.Keys.Enter) Then
            FreqStartInUpdate = False
            Call Process_FreqStart()
            If (CurrSynth.SynthObj.Sweeping) Then
                FreqStartInUpdate = True
            End If
        Else
            FreqStartInUpdate = True
        End If
    End Sub

    ''' <summary>
    ''' Commits only a pending edit, so tabbing through the box without typing sends nothing.
    ''' </summary>
    Private Sub TextBox_FreqStart_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_FreqStart.Leave
        If (FreqStartInUpdate <> False) Then
            FreqStartInUpdate = False
            Call Process_FreqStart()
        End If
    End Sub

    ''' <summary>
    ''' During a sweep, just entering the box marks it pending, so leaving it re-sends the text even
    ''' if unchanged.
    ''' </summary>
    Private Sub TextBox_FreqStart_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_FreqStart.Enter
        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        If (CurrSynth.SynthObj.Sweeping) Then
            FreqStartInUpdate = True
            Exit Sub
        End If

    End Sub

    ' WE HANDLE FREQ STOP WITH A SEPERATE SUBROUTINE
    Private Sub Process_FreqStop()
        ' Same flow as Process_FreqStart, for the stop frequency.
        Dim NewVal As Double
        Dim Retval As Int32
        Dim ValOK As Boolean

        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        ' VERIFY VALID INPUT AND CONVERTS STRING TO A NUMBER
        ValOK = Get_Double_From_String(TextBox_FreqStop.Text, NewVal, 0, 0)

        If (ValOK) Then
            Retval = CurrSynth.SynthObj.SetFrequencyStop(NewVal)
            If (Retval = 0) Then
                TextBox_FreqStop.Text = NewVal.ToString
                If (TextBox_FreqStop.BackColor <> m_NormalBackColor) Then
                    TextBox_FreqStop.BackColor = m_NormalBackColor
                End If
                Call RefreshAllAttributes()
                Exit Sub
            Else
                TextBox_FreqStop.BackColor = m_ErrorBackColor
            End If
        Else
            TextBox_FreqStop.BackColor = m_ErrorBackColor
        End If

    End Sub

    ''' <summary>
    ''' Same Enter and pending-flag scheme as TextBox_FreqStart_KeyUp, using FreqStopInUpdate.
    ''' </summary>
    Private Sub TextBox_FreqStop_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox_FreqStop.KeyUp
        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        ' SET NEW VALUES
        If (e.KeyCode = System.Windows.Forms.Keys.Enter) Then
            FreqStopInUpdate = False

            Call Process_FreqStop()

            If (CurrSynth.SynthObj.Sweeping) Then
                FreqStopInUpdate = True
            End If
        Else
            FreqStopInUpdate = True
        End If
    End Sub

    Private Sub TextBox_FreqStop_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_FreqStop.Leave
        If (FreqStopInUpdate <> False) Then
            FreqStopInUpdate = False
            Call Process_FreqStop()
        End If
    End Sub

    Private Sub TextBox_FreqStop_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_FreqStop.Enter
        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        If (CurrSynth.SynthObj.Sweeping) Then
            FreqStopInUpdate = True
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Sends the spin box power with the same sweep and error-color guards as
    ''' FrequencyUpDown_Change; CheckBox_Cont disables PowerUpDown when power is swept.
    ''' </summary>
    Private Sub PowerUpDown_Change() Handles PowerUpDown.Change
        Dim Retval As Int32

        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        If (CurrSynth.SynthObj.Sweeping) Then
            If (PowerUpDown.Enabled = False) Then
                Exit Sub
            End If
        End If

        If (PowerUpDown.TextField_1.BackColor = PowerUpDown.ErrorBackColor) Then
            Exit Sub
        End If

        Retval = CurrSynth.SynthObj.SetPower(PowerUpDown.Value)
        If (Retval <> 0) Then
        End If

        Call RefreshAllAttributes()
    End Sub

    ''' <summary>
    ''' Sends the power step, then makes it the PowerUpDown increment; with the load default of 0.1,
    ''' each click moves power by 0.1.
    ''' </summary>
    Private Sub PowerStepUpDown_Change() Handles PowerStepUpDown.Change
        Dim Retval As Int32
        Dim NewSTEP As Double

        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        If (PowerStepUpDown.TextField_1.BackColor = PowerStepUpDown.ErrorBackColor) Then
            Exit Sub
        End If

        ' SET NEW VALUES
        NewSTEP = PowerStepUpDown.Value
        Retval = CurrSynth.SynthObj.SetPowerStep(NewSTEP)
        If (Retval <> 0) Then
        End If

        PowerUpDown.Increment = NewSTEP

        Call RefreshAllAttributes()
    End Sub

    Private Sub Process_PowerStart()
        ' Parses TextBox_PowerStart and sends it as the sweep start power, with the same success
        ' and error-color flow as Process_FreqStart. For example, "-60.0" parsed as -60 is
        ' rewritten as "-60".
        Dim NewVal As Double
        Dim Retval As Int32
        Dim ValOK As Boolean

        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        ' VERIFY VALID INPUT AND CONVERTS STRING TO A NUMBER
        ValOK = Get_Double_From_String(TextBox_PowerStart.Text, NewVal, 0, 0)

        If (ValOK) Then
            Retval = CurrSynth.SynthObj.SetPowerStart(NewVal)
            If (Retval = 0) Then
                TextBox_PowerStart.Text = NewVal.ToString
                If (TextBox_PowerStart.BackColor <> m_NormalBackColor) Then
                    TextBox_PowerStart.BackColor = m_NormalBackColor
                End If
                Call RefreshAllAttributes()
                Exit Sub
            Else
                TextBox_PowerStart.BackColor = m_ErrorBackColor
            End If
        Else
            TextBox_PowerStart.BackColor = m_ErrorBackColor
        End If
    End Sub

    ''' <summary>
    ''' Same pending-flag scheme as the frequency boxes, using PowerStartInUpdate.
    ''' </summary>
    Private Sub TextBox_PowerStart_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox_PowerStart.KeyUp
        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        ' SET NEW VALUES
        If (e.KeyCode = System.Windows.Forms.Keys.Enter) Then
            PowerStartInUpdate = False

            Call Process_PowerStart()

            If (CurrSynth.SynthObj.Sweeping) Then
                PowerStartInUpdate = True
            End If
        Else
            PowerStartInUpdate = True
        End If
    End Sub

    Private Sub TextBox_PowerStart_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_PowerStart.Leave
        If (PowerStartInUpdate <> False) Then
            PowerStartInUpdate = False
            Call Process_PowerStart()
        End If
    End Sub

    Private Sub TextBox_PowerStart_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_PowerStart.Enter
        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        If (CurrSynth.SynthObj.Sweeping) Then
            PowerStartInUpdate = True
            Exit Sub
        End If
    End Sub

    Private Sub Process_PowerStop()
        ' Power stop counterpart of Process_PowerStart.
        Dim NewVal As Double
        Dim Retval As Int32
        Dim ValOK As Boolean

        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        ' VERIFY VALID INPUT AND CONVERTS STRING TO A NUMBER
        ValOK = Get_Double_From_String(TextBox_PowerStop.Text, NewVal, 0, 0)

        If (ValOK) Then
            Retval = CurrSynth.SynthObj.SetPowerStop(NewVal)
            If (Retval = 0) Then
                TextBox_PowerStop.Text = NewVal.ToString
                If (TextBox_PowerStop.BackColor <> m_NormalBackColor) Then
                    TextBox_PowerStop.BackColor = m_NormalBackColor
                End If
                Call RefreshAllAttributes()
                Exit Sub
            Else
                TextBox_PowerStop.BackColor = m_ErrorBackColor
            End If
        Else
            TextBox_PowerStop.BackColor = m_ErrorBackColor
        End If
    End Sub

    ''' <summary>
    ''' Same pending-flag scheme, using PowerStopInUpdate.
    ''' </summary>
    Private Sub TextBox_PowerStop_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox_PowerStop.KeyUp
        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        ' SET NEW VALUES
        If (e.KeyCode = System.Windows.Forms.Keys.Enter) Then
            PowerStopInUpdate = False

            Call Process_PowerStop()

            If (CurrSynth.SynthObj.Sweeping) Then
                PowerStopInUpdate = True
            End If
        Else
            PowerStopInUpdate = True
        End If
    End Sub

    Private Sub TextBox_PowerStop_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_PowerStop.Leave
        If (PowerStopInUpdate <> False) Then
            PowerStopInUpdate = False
            Call Process_PowerStop()
        End If
    End Sub

    Private Sub TextBox_PowerStop_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_PowerStop.Enter
        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        If (CurrSynth.SynthObj.Sweeping) Then
            PowerStopInUpdate = True
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Starts or stops continuous initiation. A refused start only refreshes and leaves Sweeping
    ''' unchanged. On success the swept value's control is disabled, TimerSweep runs, Start is
    ''' disabled and Stop enabled.
    ''' </summary>
    Private Sub CheckBox_Cont_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Cont.CheckedChanged
        Dim Retval As Int32

        If (CurrSynth.SynthObj Is Nothing Or InUpdate) Then
            Exit Sub
        End If

        If (CheckBox_Cont.CheckState = System.Windows.Forms.CheckState.Checked) Then
            Retval = CurrSynth.SynthObj.InitiateContinuous(True)
            If (Retval <> TALDAVEX_ERROR_CODES.TALDAVEX_OK) Then
                Call RefreshAllAttributes()
                Exit Sub
            End If

            ' DISABLE THE SWEPT PARAMETERS
            If ((ComboBox_Sweep.Text = "Frequency Sweep") Or _
                (ComboBox_Sweep.Text = "Frequency List")) Then
                FrequencyUpDown.Enabled = False
                TimerSweep.Enabled = True
                Button_Start.Enabled = False
                Button_Stop.Enabled = True

            ElseIf ((ComboBox_Sweep.Text = "Power Sweep") Or _
                (ComboBox_Sweep.Text = "Power List")) Then
                PowerUpDown.Enabled = False
                TimerSweep.Enabled = True
                Button_Start.Enabled = False
                Button_Stop.Enabled = True

            ElseIf (ComboBox_Sweep.Text = "Frequency+Power List") Then
                FrequencyUpDown.Enabled = False
                PowerUpDown.Enabled = False
                Button_Start.Enabled = False
                Button_Stop.Enabled = True
                TimerSweep.Enabled = True
            End If

            ' For the three list modes, the list window's own sweep controls are also disabled and
            ' its warning is shown; this is skipped when no list window exists.
            If (Not FreqListObj Is Nothing) Then
                If ((ComboBox_Sweep.Text = "Frequency List") Or _
            (ComboBox_Sweep.Text = "Power List") Or _
            (ComboBox_Sweep.Text = "Frequency+Power List")) Then
                    For Each ctrl As Object In FreqListObj.BaseListSweepControlCollection
                        ctrl.Enabled = False
                    Next ctrl
                    FreqListObj.Label_Warning.Visible = True
                End If
            End If
            ' Set after the controls are locked; the Change and Enter handlers read this flag to
            ' ignore or defer edits.
            CurrSynth.SynthObj.Sweeping = True
        Else
            ' Stopping clears Sweeping whatever InitiateContinuous returns.
            Retval = CurrSynth.SynthObj.InitiateContinuous(False)

            CurrSynth.SynthObj.Sweeping = False
        End If

        ' Refresh runs on both start and stop so the box and fields show the device state.
        Call RefreshAllAttributes()
    End Sub

End Class
