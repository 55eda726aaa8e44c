''' <summary>
''' Sweeps started, followed, stopped and triggered, continuous sweeps, and the
''' T2100 compatible mode with its device restart.
''' </summary>
Public Class SweepTests

    ''' <summary>
    ''' Opens a synthesizer set for a frequency sweep of 11 points of dwell seconds each.
    ''' </summary>
    Private Function FrequencySweep(ByVal w As Window, ByVal dwell As Double, Optional ByVal firmware As String = "2.50 r4.8") As SynthStandIn.Synthesizer
        Dim dev = w.Open(firmware:=firmware)
        dev.Dwell = dwell
        w.Synth.ComboBox_Sweep.SelectedItem = "Frequency Sweep"
        Return dev
    End Function

    Private Function Sweeping(ByVal dev As SynthStandIn.Synthesizer) As Integer
        Return Convert.ToInt32(dev.Handle("stat:oper:cond?").Substring(2), 16)
    End Function

    <Fact>
    Public Sub Start_SweepsAndTheWindowReturnsToIdleWhenItEnds()
        Using w As New Window
            Dim dev = FrequencySweep(w, 0.1)
            Dim p As PrivaTo = w.Synth
            p.Button_Start.PerformClick()
            Assert.Equal(8, Sweeping(dev))
            ' While running, Start and the frequency control are disabled and the sweep timer
            ' polls the device.
            Assert.False(p.Button_Start.Enabled)
            Assert.True(p.Button_Stop.Enabled)
            Assert.False(p.FrequencyUpDown.Enabled)
            Assert.True(p.TimerSweep.Enabled)
            ' With a 0.1 s dwell the sweep ends well within five seconds; the timer then stops and
            ' the Sweeping flag clears.
            Assert.True(Window.WaitFor(Function() p.Button_Start.Enabled, 5))
            Assert.False(p.Button_Stop.Enabled)
            Assert.False(p.TimerSweep.Enabled)
            Assert.False(CurrSynth.SynthObj.Sweeping)
        End Using
    End Sub

    <Fact>
    Public Sub Stop_EndsASweepEarly()
        Using w As New Window
            ' A 10 s dwell keeps the sweep running so Stop can end it; the condition reads 0 right
            ' after.
            Dim dev = FrequencySweep(w, 10)
            Dim p As PrivaTo = w.Synth
            p.Button_Start.PerformClick()
            p.Button_Stop.PerformClick()
            Assert.Equal(0, Sweeping(dev))
            Assert.True(p.Button_Start.Enabled)
            Assert.False(p.Button_Stop.Enabled)
            Assert.False(p.TimerSweep.Enabled)
        End Using
    End Sub

    <Theory>
    <InlineData("2.50 r4.8")>
    <InlineData("1.80 r3.2")>
    Public Sub Trigger_StartsASweepWaitingOnBus(ByVal firmware As String)
        Using w As New Window
            Dim dev = FrequencySweep(w, 0.2, firmware)
            Dim p As PrivaTo = w.Synth
            ' With BUS as the trigger source, Start arms the sweep and waits; Trig then starts it.
            p.ComboBox_TrigSource.SelectedItem = "BUS"
            p.Button_Start.PerformClick()
            ' Pumping 300 ms lets the timer see the waiting condition, 32, and enable Trig.
            Window.Pump(300)
            Assert.Equal(32, Sweeping(dev))
            Assert.True(p.Button_Trig.Enabled)
            Assert.False(p.Button_Start.Enabled)
            p.Button_Trig.PerformClick()
            Assert.True(Window.WaitFor(Function() Sweeping(dev) = 8, 2))
            Assert.True(Window.WaitFor(Function() Not p.Button_Trig.Enabled, 2))
            ' The longer wait lets the triggered sweep run its course before Start returns.
            Assert.True(Window.WaitFor(Function() p.Button_Start.Enabled, 8))
        End Using
    End Sub

    <Fact>
    Public Sub Continuous_KeepsSweepingUntilUnchecked()
        Using w As New Window
            Dim dev = FrequencySweep(w, 0.02)
            Dim p As PrivaTo = w.Synth
            ' Checking Continuous sets InitCont on the device and starts sweeping without Start;
            ' the short dwell keeps sweeps repeating during the one-second pump.
            p.CheckBox_Cont.Checked = True
            Assert.True(dev.InitCont)
            Assert.False(p.Button_Start.Enabled)
            Window.Pump(1000)
            Assert.Equal(8, Sweeping(dev))
            Assert.True(p.Button_Stop.Enabled)
            ' Unchecking clears InitCont; the sweep in progress ends and the window returns to
            ' idle.
            p.CheckBox_Cont.Checked = False
            Assert.False(dev.InitCont)
            Assert.True(Window.WaitFor(Function() p.Button_Start.Enabled, 5))
            Assert.Equal(0, Sweeping(dev))
        End Using
    End Sub

    <Fact>
    Public Sub T2100Compatible_RestartsTheDevice_AndTheProgramFindsItAgain()
        Using w As New Window
            Dim dev = w.Open()
            Dim p As PrivaTo = w.Synth
            For Each mode As String In {"T2100", "OFF"}
                ' Each click toggles compatibility mode and restarts the device; the loop runs
                ' T2100, then OFF.
                p.T2100_Compatible.PerformClick()
                Assert.True(Window.WaitFor(Function() dev.CompMode = mode, 2))
                ' During the restart the window drops the connection and goes back to ReMap
                ' Hardware.
                Assert.True(Window.WaitFor(Function() p.Button_ReMap.Text = "ReMap Hardware", 6))
                Assert.False(p.CheckBox_Remote.Enabled)
                Assert.True(Window.WaitFor(Function() IO.File.Exists(IO.Path.Combine(w.PortFolder, "COM5.pnp")), 6))
                ' The first click lists ports and shows OPEN, the second connects and shows
                ' REFRESH; the menu check then matches the mode.
                p.Button_ReMap.PerformClick()
                Assert.Equal("OPEN", p.Button_ReMap.Text)
                p.Button_ReMap.PerformClick()
                Assert.Equal("REFRESH", p.Button_ReMap.Text)
                Assert.Equal(mode = "T2100", p.T2100_Compatible.Checked)
            Next
        End Using
    End Sub

End Class
