''' <summary>
''' Checks the window started with no synthesizer plugged: the remap button and empty port list, the
''' default sweep settings, disabled device controls and a loaded picture; and that the About item
''' opens its form.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Start_WithNoSynthesizer_OpensWithDefaultsAndOffersReMap()
        Using w As New Window
            Dim p As PrivaTo = w.Start()
            Assert.Equal("ReMap Hardware", p.Button_ReMap.Text)
            Assert.Equal(0, p.ComboBox_ReMap.Items.Count)
            Assert.Equal("No Sweep", p.ComboBox_Sweep.Text)
            Assert.Equal("10.000000", p.TextBox_FreqStart.Text)
            Assert.Equal("40000.000000", p.TextBox_FreqStop.Text)
            Assert.False(p.CheckBox_Remote.Enabled)
            Assert.False(p.Button_Start.Enabled)
            Assert.NotNull(p.PictureBox1.Image)
        End Using
    End Sub

    <Fact>
    Public Sub About_Opens()
        Using w As New Window
            w.Start().AboutToolStripMenuItem.PerformClick()
            ' Single fails unless exactly one About form is open.
            Assert.True(Application.OpenForms.OfType(Of frmAbout).Single().Visible)
        End Using
    End Sub

End Class
