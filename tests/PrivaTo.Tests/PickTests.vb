''' <summary>
''' Picking another synthesizer from the list.
''' </summary>
Public Class PickTests

    <Fact>
    Public Sub Pick_MakesTheChosenSynthesizerCurrent_AndBringsAnOpenOneBack()
        Using w As New Window
            ' Different models and frequencies let the shown values tell which synthesizer's state
            ' is on screen.
            w.Plug("COM5", "2240", "100001").Freq = 3000000000.0
            w.Plug("COM7", "2220", "200002").Freq = 4000000000.0
            Dim p As PrivaTo = w.Start()
            Assert.Equal("OPEN", p.Button_ReMap.Text)
            p.Button_ReMap.PerformClick()
            Assert.Equal("REFRESH", p.Button_ReMap.Text)

            ' Picking an unopened synthesizer makes it current but leaves it closed, so the button
            ' offers OPEN again.
            p.ComboBox_ReMap.SelectedItem = "TALDAVEX-T2220#200002"
            Assert.Equal("200002", CurrSynth.Serial)
            Assert.Equal("OPEN", p.Button_ReMap.Text)
            p.Button_ReMap.PerformClick()
            Assert.Equal("REFRESH", p.Button_ReMap.Text)
            Assert.Equal(20000000000.0, p.FrequencyUpDown.Maximum)
            Assert.Equal(4000000000.0, p.FrequencyUpDown.Value)

            ' Going back to the first one, still open, shows REFRESH and its own limits and
            ' frequency without another click.
            p.ComboBox_ReMap.SelectedItem = "TALDAVEX-T2240#100001"
            Assert.Equal("REFRESH", p.Button_ReMap.Text)
            Assert.Equal(40000000000.0, p.FrequencyUpDown.Maximum)
            Assert.Equal(3000000000.0, p.FrequencyUpDown.Value)
        End Using
    End Sub

End Class
