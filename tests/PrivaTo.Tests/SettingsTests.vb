''' <summary>
''' Each setting reaches the synthesizer stand-in from its control, and the refreshed window shows
''' what the device reports. Then the rules they rest on.
''' </summary>
Public Class SettingsTests

    ''' <summary>
    ''' The colour every flagged field is expected to show; the tests compare BackColor against it.
    ''' </summary>
    Private ReadOnly Yellow As Color = Color.Yellow

    <Fact>
    Public Sub Remote_ReachesTheDevice()
        ' Each test opens its own window, and Using disposes it so forms close and the port folder
        ' is removed even when an assertion fails.
        Using w As New Window
            Dim dev = w.Open()
            ' Checking and then unchecking proves both directions are sent, not just the first
            ' change.
            w.Synth.CheckBox_Remote.Checked = True
            Assert.True(dev.Remote)
            w.Synth.CheckBox_Remote.Checked = False
            Assert.False(dev.Remote)
        End Using
    End Sub

    <Fact>
    Public Sub LocalLockout_ReachesTheDevice()
        Using w As New Window
            Dim dev = w.Open()
            ' Both the device and the control are checked, so the setting is sent and the box
            ' stays checked.
            w.Synth.CheckBox_Lockout.Checked = True
            Assert.True(dev.KLOC)
            Assert.True(w.Synth.CheckBox_Lockout.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub RFOutput_ReachesTheDevice()
        Using w As New Window
            Dim dev = w.Open()
            w.Synth.CheckBox_RFOutputOn.Checked = True
            Assert.True(dev.Outp)
            Assert.True(w.Synth.CheckBox_RFOutputOn.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub Frequency_TypedStepAndArrows_ReachTheDevice()
        Using w As New Window
            Dim dev = w.Open()
            Dim p As PrivaTo = w.Synth
            ' Typed values are scaled by a million on the way to the device: "50" becomes 50000000
            ' and "2500" becomes 2500000000.
            Window.Type(p.FreqStepUpDown.TextField_1, "50")
            Assert.Equal(50000000.0, dev.FreqStep)
            Window.Type(p.FrequencyUpDown.TextField_1, "2500")
            Assert.Equal(2500000000.0, dev.Freq)
            ' The up arrow adds the 50 step: 2500 + 50 = 2550, sent as 2550000000.
            p.FrequencyUpDown.UpButton.PerformClick()
            Assert.Equal(2550000000.0, dev.Freq)
            ' A Down key on the field undoes it, 2550 - 50 = 2500, and the field is rewritten with
            ' six decimals.
            Window.Raise(p.FrequencyUpDown.TextField_1, "OnKeyUp", New KeyEventArgs(Keys.Down))
            Assert.Equal(2500000000.0, dev.Freq)
            Assert.Equal("2500.000000", p.FrequencyUpDown.TextField_1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Power_TypedStepAndArrows_ReachTheDevice()
        Using w As New Window
            Dim dev = w.Open()
            Dim p As PrivaTo = w.Synth
            ' Power goes through unscaled: step 0.5, then 5.5 + 0.5 = 6.0 on the up arrow, shown
            ' with one decimal.
            Window.Type(p.PowerStepUpDown.TextField_1, "0.5")
            Assert.Equal(0.5, dev.PowStep)
            Window.Type(p.PowerUpDown.TextField_1, "5.5")
            Assert.Equal(5.5, dev.Pow)
            p.PowerUpDown.UpButton.PerformClick()
            Assert.Equal(6.0, dev.Pow)
            Assert.Equal("6.0", p.PowerUpDown.TextField_1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub UpDown_KeepsWhatItsHostSetBeforeItLoads()
        Using f As New Form
            ' All settings are made before the control joins a form and loads, so the test shows
            ' that loading does not overwrite them.
            Dim u As New TALDAVEXUpDown With {.Enable = True, .Maximum = 100, .Increment = 10, .DisplayFormat = "###0", .DisplayScale = 10, .ErrorBackColor = Color.Red}
            f.Controls.Add(u)
            f.Show()
            u.Value = 50
            ' 50 + Increment 10 = 60, divided by DisplayScale 10 gives 6, formatted by "###0" as
            ' "6".
            u.UpButton.PerformClick()
            Assert.Equal("6", u.TextField_1.Text)
            ' 1000 is above Maximum 100, so the field takes ErrorBackColor.
            u.Value = 1000
            Assert.Equal(Color.Red, u.TextField_1.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub SweepFrequencies_ReachTheDevice()
        Using w As New Window
            Dim dev = w.Open()
            ' Sweep bounds use the same million factor: 1500 becomes 1500000000, 2500.5 becomes
            ' 2500500000, and the stop text is rewritten with six decimals.
            Window.Type(w.Synth.TextBox_FreqStart, "1500")
            Window.Type(w.Synth.TextBox_FreqStop, "2500.5")
            Assert.Equal(1500000000.0, dev.FreqStart)
            Assert.Equal(2500500000.0, dev.FreqStop)
            Assert.Equal("2500.500000", w.Synth.TextBox_FreqStop.Text)
            ' White is the unflagged colour, so the start value passed its checks.
            Assert.Equal(Color.White, w.Synth.TextBox_FreqStart.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub SweepPowers_ReachTheDevice_LeavingTheFieldSendsToo()
        Using w As New Window
            Dim dev = w.Open()
            Window.Type(w.Synth.TextBox_PowerStart, "-20")
            Assert.Equal(-20.0, dev.PowStart)
            ' The text is set and a key other than Enter is raised, so nothing is sent yet; only
            ' the Leave event commits 15.
            w.Synth.TextBox_PowerStop.Text = "15"
            Window.Raise(w.Synth.TextBox_PowerStop, "OnKeyUp", New KeyEventArgs(Keys.D5))
            Window.Raise(w.Synth.TextBox_PowerStop, "OnLeave", EventArgs.Empty)
            Assert.Equal(15.0, dev.PowStop)
            Assert.Equal("15.0", w.Synth.TextBox_PowerStop.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SweepMode_ReachesTheDevice_AndLocksTheSweptControl()
        Using w As New Window
            Dim dev = w.Open()
            Dim p As PrivaTo = w.Synth
            ' Power Sweep keeps frequency fixed (CW) and sweeps power (SWE), so the power control
            ' is disabled and Start becomes available.
            p.ComboBox_Sweep.SelectedItem = "Power Sweep"
            Assert.Equal({"CW", "SWE"}, {dev.FreqMode, dev.PowMode})
            Assert.Equal("Power Sweep", p.ComboBox_Sweep.Text)
            Assert.False(p.PowerUpDown.Enabled)
            Assert.True(p.Button_Start.Enabled)
            ' The list mode sets both modes to LIST; it is offered for the default model 2240 with
            ' firmware 2.50 r4.8.
            p.ComboBox_Sweep.SelectedItem = "Frequency+Power List"
            Assert.Equal({"LIST", "LIST"}, {dev.FreqMode, dev.PowMode})
            Assert.Equal("Frequency+Power List", p.ComboBox_Sweep.Text)
            ' No Sweep returns to CW and FIX and disables Start, since there is nothing to sweep.
            p.ComboBox_Sweep.SelectedItem = "No Sweep"
            Assert.Equal({"CW", "FIX"}, {dev.FreqMode, dev.PowMode})
            Assert.False(p.Button_Start.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' Both rows differ from the default 2240 with 2.50 r4.8; in each, the list entry and the
    ''' frequency list menu are missing.
    ''' </summary>
    <Theory>
    <InlineData("2220", "2.30 r4.6")>
    <InlineData("2100", "2.50 r4.8")>
    Public Sub SweepMode_ListModes_AreOfferedOnlyWhereModelAndFirmwareAllow(ByVal model As String, ByVal firmware As String)
        Using w As New Window
            w.Open(model, firmware)
            Assert.Equal({"No Sweep", "Frequency Sweep", "Power Sweep"}, w.Synth.ComboBox_Sweep.Items.Cast(Of String))
            Assert.False(w.Synth.FrequencyListToolStripMenuItem.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub SweepCountAndDwell_ReachTheDevice()
        Using w As New Window
            Dim dev = w.Open()
            ' The count arrives as an unsigned integer, 5UL, and the dwell as 0.25, redisplayed
            ' with six decimals.
            Window.Type(w.Synth.SweepUpDown.TextField_1, "5")
            Window.Type(w.Synth.DwellTimeUpDown.TextField_1, "0.25")
            Assert.Equal(5UL, dev.SweepCount)
            Assert.Equal(0.25, dev.Dwell)
            Assert.Equal("0.250000", w.Synth.DwellTimeUpDown.TextField_1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Direction_ReachesTheDevice()
        Using w As New Window
            Dim dev = w.Open()
            w.Synth.ComboBox_Direction.SelectedItem = "DOWN"
            Assert.Equal("DOWN", dev.SweepDir)
            Assert.Equal("DOWN", w.Synth.ComboBox_Direction.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TriggerSourceAndSlope_ReachTheDevice()
        Using w As New Window
            Dim dev = w.Open()
            w.Synth.ComboBox_TrigSource.SelectedItem = "BUS"
            ' The combo shows the long form NEGative while the device receives its upper-case
            ' short form NEG.
            w.Synth.ComboBox_TrigSlope.SelectedItem = "NEGative"
            Assert.Equal({"BUS", "NEG"}, {dev.TrigSrc, dev.TrigSlope})
            Assert.Equal("BUS", w.Synth.ComboBox_TrigSource.Text)
            Assert.Equal("NEGative", w.Synth.ComboBox_TrigSlope.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DwellTimeStep_SetsTheArrowStep_AndFlagsBadValues()
        Using w As New Window
            Dim dev = w.Open()
            Dim box As ToolStripTextBox = w.Synth.ToolStripTextBox_DwellStep
            ' Non-numeric text, a value too small and a value too large each turn the box yellow
            ' after Enter.
            For Each bad As String In {"abc", "0.0000001", "5000"}
                box.Text = bad
                Window.Raise(box, "OnKeyUp", New KeyEventArgs(Keys.Enter))
                Assert.Equal(Yellow, box.BackColor)
            Next
            box.Text = "0.5"
            Window.Raise(box, "OnKeyUp", New KeyEventArgs(Keys.Enter))
            Assert.Equal(Color.White, box.BackColor)
            ' With a valid step the up arrow changes the dwell; 0.51 is compared to six decimal
            ' places so floating-point error in the sum doesn't fail it.
            w.Synth.DwellTimeUpDown.UpButton.PerformClick()
            Assert.Equal(0.51, dev.Dwell, 6)
        End Using
    End Sub

    <Fact>
    Public Sub OutputBlanking_ReachesTheDevice_AndTheMenuMarksIt()
        Using w As New Window
            Dim dev = w.Open()
            Assert.True(w.Synth.OutputBlankingToolStripMenuItem.Available)
            ' Clicking On sends blanking; raising the drop-down is what marks the current state on
            ' the menu items.
            w.Synth.OnToolStripMenuItem.PerformClick()
            Assert.True(dev.Blanking)
            Window.Raise(w.Synth.OutputBlankingToolStripMenuItem, "OnDropDownShow", EventArgs.Empty)
            Assert.True(w.Synth.OnToolStripMenuItem.Selected)
            w.Synth.OffToolStripMenuItem.PerformClick()
            Assert.False(dev.Blanking)
        End Using
    End Sub

    <Fact>
    Public Sub TempCompensation_ReachesTheDevice_AndTheMenuMarksIt()
        Using w As New Window
            Dim dev = w.Open()
            Assert.True(w.Synth.TempCompensationToolStripMenuItem.Available)
            ' The same pattern as blanking, on the second On/Off item pair.
            w.Synth.OnToolStripMenuItem1.PerformClick()
            Assert.True(dev.TempComp)
            Window.Raise(w.Synth.TempCompensationToolStripMenuItem, "OnDropDownShow", EventArgs.Empty)
            Assert.True(w.Synth.OnToolStripMenuItem1.Selected)
            w.Synth.OffToolStripMenuItem1.PerformClick()
            Assert.False(dev.TempComp)
        End Using
    End Sub

    <Fact>
    Public Sub SweepParameters_HideAndShowAgain()
        Using w As New Window
            w.Open()
            Dim p As PrivaTo = w.Synth
            ' The item toggles: the first click hides the sweep fields and shrinks the control
            ' below 394, the second restores exactly 394.
            p.ShowSweepParametersToolStripMenuItem.PerformClick()
            Assert.False(p.TextBox_FreqStart.Visible)
            Assert.True(p.Height < 394)
            p.ShowSweepParametersToolStripMenuItem.PerformClick()
            Assert.True(p.TextBox_FreqStart.Visible)
            Assert.Equal(394, p.Height)
        End Using
    End Sub

    <Theory>
    <InlineData(&H80, "C")>
    <InlineData(&HC0, "C")>
    <InlineData(&H40, "*")>
    <InlineData(0, Nothing)>
    Public Sub CalibrationMarker_ShowsRegister7B(ByVal cal As Integer, ByVal marker As String)
        Using w As New Window
            w.Open(cal:=cal)
            ' A Nothing marker means the label must stay hidden, so its text is checked only when
            ' a marker is expected.
            Assert.Equal(marker IsNot Nothing, w.Synth.PowOutLabel.Visible)
            If marker IsNot Nothing Then Assert.Equal(marker, w.Synth.PowOutLabel.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RightClick_OpensTheMenu()
        Using w As New Window
            ' Only Start is called, since no device is needed for the context menu.
            w.Start()
            ' A left click at the same spot leaves the menu closed, so the right button alone
            ' opens it.
            Window.Raise(w.Synth, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Assert.False(w.Synth.ContextMenuStrip1.Visible)
            Window.Raise(w.Synth, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
            Assert.True(w.Synth.ContextMenuStrip1.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub SweepRanges_FlagBadTextOutOfRangeAndStartAboveStop()
        Using w As New Window
            Dim dev = w.Open()
            Dim p As PrivaTo = w.Synth
            ' "abc" cannot be parsed and is flagged.
            Window.Type(p.TextBox_FreqStart, "abc")
            Assert.Equal(Yellow, p.TextBox_FreqStart.BackColor)
            ' 50000 is out of range: flagged, and the device keeps its stop of 2000000000, so a
            ' rejected value is not sent.
            Window.Type(p.TextBox_FreqStop, "50000")
            Assert.Equal(Yellow, p.TextBox_FreqStop.BackColor)
            Assert.Equal(2000000000.0, dev.FreqStop)
            ' 40 is out of range for the power start; the device keeps -10.
            Window.Type(p.TextBox_PowerStart, "40")
            Assert.Equal(Yellow, p.TextBox_PowerStart.BackColor)
            Assert.Equal(-10.0, dev.PowStart)

            ' 3000 is above the stop, so both fields are flagged; a start of 1000 then clears the
            ' stop's flag.
            Window.Type(p.TextBox_FreqStart, "3000")
            Assert.Equal(Yellow, p.TextBox_FreqStart.BackColor)
            Assert.Equal(Yellow, p.TextBox_FreqStop.BackColor)
            Window.Type(p.TextBox_FreqStart, "1000")
            Assert.Equal(Color.White, p.TextBox_FreqStop.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub Steps_WiderThanTheSpan_AreFlagged()
        Using w As New Window
            Dim dev = w.Open()
            Dim p As PrivaTo = w.Synth
            ' A step wider than the span is still sent, 1500 becoming 1500000000, but its field is
            ' flagged yellow.
            Window.Type(p.FreqStepUpDown.TextField_1, "1500")
            Assert.Equal(1500000000.0, dev.FreqStep)
            Assert.Equal(Yellow, p.FreqStepUpDown.TextField_1.BackColor)
            ' A power step of 25 is flagged and 2 clears it.
            Window.Type(p.PowerStepUpDown.TextField_1, "25")
            Assert.Equal(Yellow, p.PowerStepUpDown.TextField_1.BackColor)
            Window.Type(p.PowerStepUpDown.TextField_1, "2")
            Assert.Equal(Color.White, p.PowerStepUpDown.TextField_1.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub Firmware18_ReadsPowerRangeAndTriggerSourceFromTheDevice_AndHasNoSlope()
        Using w As New Window
            Dim dev = w.Plug("COM5", "2240", "100001", "1.80 r3.2")
            dev.PowStart = -20
            dev.PowStop = 15
            dev.TrigSrc = "EXT"
            w.Start().Button_ReMap.PerformClick()
            ' On this firmware the power bounds and trigger source come from the device; EXT shows
            ' as EXTernal.
            Assert.Equal("-20.0", w.Synth.TextBox_PowerStart.Text)
            Assert.Equal("15.0", w.Synth.TextBox_PowerStop.Text)
            Assert.Equal("EXTernal", w.Synth.ComboBox_TrigSource.Text)
            ' Slope, T2100 mode and blanking are not offered on this firmware.
            Assert.False(w.Synth.ComboBox_TrigSlope.Enabled)
            Assert.False(w.Synth.T2100_Compatible.Available)
            Assert.False(w.Synth.OutputBlankingToolStripMenuItem.Available)
        End Using
    End Sub

End Class
