''' <summary>
''' The list mode window against the synthesizer stand-in, and the rules it rests on.
''' </summary>
Public Class ListTests

    Private Function OpenList(ByVal w As Window) As SynthStandIn.Synthesizer
        Dim dev = w.Open()
        Assert.True(w.Synth.FrequencyListToolStripMenuItem.Available)
        w.Synth.FrequencyListToolStripMenuItem.PerformClick()
        Assert.True(FreqListObj.Visible)
        Return dev
    End Function

    ''' <summary>
    ''' Reads one grid column as strings; an empty cell comes back as Nothing.
    ''' </summary>
    Private Function Column(ByVal c As Integer) As String()
        Return FreqListObj.DataGridView_List.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(c).Value)).ToArray()
    End Function

    <Fact>
    Public Sub ListWindow_ShowsTheList_SendsItsSettings_AndFollowsCloseAndOpen()
        Using w As New Window
            Dim dev = OpenList(w)
            ' Frequencies show in MHz with six decimals: the device's 1e9 entry reads 1000.000000,
            ' and the later 5e9 reads 5000.000000.
            Assert.Equal({"1000.000000", "2000.000000", "3000.000000"}, Column(1))
            Assert.Equal({"0", "1", "2"}, Column(2))
            Assert.Equal("1,2,3", FreqListObj.TextBox_Seq.Text)
            Assert.Equal({"UP", "SEQ", "1"}, {FreqListObj.ComboBox_ListDir.Text, FreqListObj.ComboBox_ListGen.Text, FreqListObj.TextBox_ListCount.Text})

            FreqListObj.ComboBox_ListDir.SelectedItem = "DOWN"
            FreqListObj.ComboBox_ListGen.SelectedItem = "DSEQ"
            Window.Type(FreqListObj.TextBox_ListCount, "4")
            ' The test polls until all three settings have reached the device.
            Assert.True(Window.WaitFor(Function() dev.ListDir = "DOWN" And dev.ListGen = "DSEQ" And dev.ListCount = 4UL, 2))

            w.Synth.CloseToolStripMenuItem.PerformClick()
            ' Close only disables the list window; the one-entry list set meanwhile appears after
            ' reopening, with the remaining rows left empty.
            Assert.False(FreqListObj.Enabled)
            dev.Handle("list:freq 5e9")
            w.Synth.Button_ReMap.PerformClick()
            Assert.True(FreqListObj.Enabled)
            Assert.Equal({"5000.000000", Nothing, Nothing}, Column(1))

            ' Closing the window clears FreqListObj, and the menu item then builds a new one that
            ' still reads the device's list.
            FreqListObj.Close()
            Assert.Null(FreqListObj)
            w.Synth.FrequencyListToolStripMenuItem.PerformClick()
            Assert.Equal("5000.000000", Column(1)(0))
        End Using
    End Sub

    <Fact>
    Public Sub Refresh_ReloadsTheListOnlyWhenTheDevicesCounterChanged()
        Using w As New Window
            Dim dev = OpenList(w)
            ' Writing ListFreq directly leaves the device's counter alone, so refresh keeps 1000;
            ' the list:pow command changes it, and refresh then reloads both columns, the earlier
            ' 4000 included.
            dev.ListFreq(0) = 4000000000.0
            w.Synth.Button_ReMap.PerformClick()
            Assert.Equal("1000.000000", Column(1)(0))
            dev.Handle("list:pow 7,8,9")
            w.Synth.Button_ReMap.PerformClick()
            Assert.Equal("4000.000000", Column(1)(0))
            Assert.Equal({"7", "8", "9"}, Column(2))
        End Using
    End Sub

    <Fact>
    Public Sub ListSweep_LocksTheListWindowUntilItEnds_AndRefreshDoesNotReload()
        Using w As New Window
            Dim dev = OpenList(w)
            ' Dwell is set to 1 so the sweep ends within the wait below.
            dev.Dwell = 1
            w.Synth.ComboBox_Sweep.SelectedItem = "Frequency List"
            Assert.Equal("LIST", dev.FreqMode)
            w.Synth.Button_Start.PerformClick()
            Assert.False(FreqListObj.ComboBox_ListDir.Enabled)
            Assert.False(FreqListObj.TextBox_ListCount.Enabled)
            Assert.True(FreqListObj.Label_Warning.Visible)
            dev.Handle("list:pow 7,8,9")
            w.Synth.Button_ReMap.PerformClick()
            ' While the sweep runs the list is not reloaded although the device's list changed;
            ' the reload comes once the Start button is enabled again.
            Assert.Equal("0", Column(2)(0))

            Assert.True(Window.WaitFor(Function() w.Synth.Button_Start.Enabled, 8))
            Assert.True(FreqListObj.ComboBox_ListDir.Enabled)
            Assert.False(FreqListObj.Label_Warning.Visible)
            Assert.Equal("7", Column(2)(0))
        End Using
    End Sub

End Class
