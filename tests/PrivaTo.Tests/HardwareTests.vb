''' <summary>
''' Remap, open, refresh, close and unplug against synthesizer stand-ins.
''' </summary>
Public Class HardwareTests

    <Fact>
    Public Sub Remap_ListsEverySynthesizer_AndResetsWhenNoneIsLeft()
        Using w As New Window
            Dim a = w.Plug("COM5", "2240", "100001")
            Dim b = w.Plug("COM7", "2100", "200002")
            Dim p As PrivaTo = w.Start()
            ' The items are sorted descending so the check does not rest on the order the ports
            ' are listed in; T2240 comes first because its fourth character, 2, sorts above the 1
            ' of T2100.
            Assert.Equal({"TALDAVEX-T2240#100001", "TALDAVEX-T2100#200002"}, p.ComboBox_ReMap.Items.Cast(Of String).OrderByDescending(Function(s) s))

            a.Stop()
            b.Stop()
            p.RemapHardwareToolStripMenuItem.PerformClick()
            Assert.Equal(0, p.ComboBox_ReMap.Items.Count)
            Assert.Equal("ReMap Hardware", p.Button_ReMap.Text)
            Assert.Null(CurrSynth.SynthObj)
        End Using
    End Sub

    <Fact>
    Public Sub Open_ReadsFirmwareLimitsAndState_AndEnablesTheControls()
        Using w As New Window
            w.Plug("COM5", "2240", "100001")
            Dim p As PrivaTo = w.Start()
            ' Start lists the port without opening it, so the button offers OPEN until clicked and
            ' reads REFRESH once the open succeeds.
            Assert.Equal("OPEN", p.Button_ReMap.Text)
            p.Button_ReMap.PerformClick()
            Assert.Equal("REFRESH", p.Button_ReMap.Text)
            ' Firmware revision, frequency ceiling, current frequency and start power all come
            ' from the device when it is opened, and only then are the controls enabled.
            Assert.Equal(2.5, CurrSynth.SynthObj.SwRev)
            Assert.Equal(40000000000.0, p.FrequencyUpDown.Maximum)
            Assert.Equal(1000000000.0, p.FrequencyUpDown.Value)
            Assert.Equal("-10.0", p.TextBox_PowerStart.Text)
            Assert.True(p.CheckBox_Remote.Enabled)
            Assert.True(p.FrequencyUpDown.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Open_OfAPortThatIsGone_LeavesItClosed()
        Using w As New Window
            w.Plug("COM5", "2240", "100001")
            Dim p As PrivaTo = w.Start()
            ' The device stops after the list was built, so its entry is still there but opening
            ' it fails and nothing becomes current.
            w.Devices(0).Stop()
            p.Button_ReMap.PerformClick()
            Assert.Equal("OPEN", p.Button_ReMap.Text)
            Assert.Null(CurrSynth.SynthObj)
            Assert.False(p.CheckBox_Remote.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Open_OfAPortHeldByAnotherProgram_LeavesItClosed()
        Using w As New Window
            w.Plug("COM5", "2240", "100001")
            Dim p As PrivaTo = w.Start()
            Dim other As IntPtr
            ' The port is opened here first, so the program's own open meets a busy port; Finally
            ' closes it even when an assert fails, leaving it free for the tests that follow.
            Assert.Equal(TALDAVEX_ERROR_CODES.TALDAVEX_OK, SynthSerial.OpenComPort("COM5", other))
            Try
                p.Button_ReMap.PerformClick()
                Assert.Equal("OPEN", p.Button_ReMap.Text)
                Assert.Null(CurrSynth.SynthObj)
            Finally
                SynthSerial.CloseComPort(other)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Open_OfFirmware18_ReadsTheVersion1FullState()
        Using w As New Window
            Dim dev = w.Plug("COM5", "2240", "100001", "1.80 r3.2")
            ' Power and frequency are set before Start so the asserts can tell values read from
            ' the 1.80 firmware, which gives state version 1, from defaults.
            dev.Pow = -12.5
            dev.Freq = 2345678000.0
            Dim p As PrivaTo = w.Start()
            p.Button_ReMap.PerformClick()
            Assert.Equal(1, CurrSynth.SynthObj.GFSVer)
            Assert.Equal(2345678000.0, p.FrequencyUpDown.Value)
            Assert.Equal(-12.5, p.PowerUpDown.Value)
            Assert.Equal("100.000000", p.FreqStepUpDown.TextField_1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Refresh_ShowsAChangeMadeOnTheDevice()
        Using w As New Window
            Dim dev = w.Open()
            Dim p As PrivaTo = w.Synth
            ' The change is made on the device only; the button, which reads REFRESH while the
            ' synthesizer is open, must bring it into the controls.
            dev.Pow = 7.5
            dev.Outp = True
            p.Button_ReMap.PerformClick()
            Assert.Equal(7.5, p.PowerUpDown.Value)
            Assert.True(p.CheckBox_RFOutputOn.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub Close_DisablesTheControls_AndFreesThePort()
        Using w As New Window
            w.Open()
            Dim p As PrivaTo = w.Synth
            p.CloseToolStripMenuItem.PerformClick()
            Assert.Equal("OPEN", p.Button_ReMap.Text)
            Assert.Null(CurrSynth.SynthObj)
            Assert.False(p.CheckBox_Remote.Enabled)
            ' Opening again right after Close succeeds, which shows the port was let go.
            p.Button_ReMap.PerformClick()
            Assert.Equal("REFRESH", p.Button_ReMap.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Unplug_OfTheOpenSynthesizer_ClosesItAndDisablesTheControls()
        Using w As New Window
            w.Open().Stop()
            Dim p As PrivaTo = w.Synth
            ' No click follows the unplug, so the program must notice it on its own; the test
            ' polls until the controls are disabled or the limit runs out.
            Assert.True(Window.WaitFor(Function() Not p.CheckBox_Remote.Enabled, 7))
            Assert.Equal("OPEN", p.Button_ReMap.Text)
            Assert.Null(CurrSynth.SynthObj)
        End Using
    End Sub

End Class
