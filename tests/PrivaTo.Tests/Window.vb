Imports System.IO
Imports System.Reflection
Imports System.Threading

''' <summary>
''' The program's main window as the start builds it: a form holding one PrivaTo control. Each
''' test gets a fresh window, a port folder of its own and the program's module state reset.
''' </summary>
Public Class Window
    Implements IDisposable

    Public ReadOnly PortFolder As String = Path.Combine(Path.GetTempPath(), "privato-test-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Form As New Form
    Public Synth As PrivaTo
    Public ReadOnly Devices As New List(Of SynthStandIn.Synthesizer)

    Public Sub New()
        Directory.CreateDirectory(PortFolder)
        Environment.SetEnvironmentVariable("PRIVATO_PORTS", PortFolder)
    End Sub

    ''' <summary>
    ''' Plugs in a synthesizer stand-in on port.
    ''' </summary>
    Public Function Plug(ByVal port As String, ByVal model As String, ByVal serial As String, Optional ByVal firmware As String = "2.50 r4.8", Optional ByVal cal As Integer = 0) As SynthStandIn.Synthesizer
        Dim dev As New SynthStandIn.Synthesizer(port, model, serial, firmware, cal)
        dev.Start()
        Devices.Add(dev)
        Return dev
    End Function

    ''' <summary>
    ''' Starts the window: PrivaTo_Load runs and maps the hardware found in the port folder.
    ''' </summary>
    Public Function Start() As PrivaTo
        CurrSynth = Nothing
        NumSynthList = 0
        FreqListObj = Nothing
        Synth = New PrivaTo
        Form.AutoSize = True
        Form.Controls.Add(Synth)
        Form.Show()
        Pump(50)
        Return Synth
    End Function

    ''' <summary>
    ''' Plugs in one synthesizer stand-in on COM5, starts the window and opens it with the OPEN button.
    ''' </summary>
    Public Function Open(Optional ByVal model As String = "2240", Optional ByVal firmware As String = "2.50 r4.8", Optional ByVal cal As Integer = 0) As SynthStandIn.Synthesizer
        Dim dev As SynthStandIn.Synthesizer = Plug("COM5", model, "100001", firmware, cal)
        Start().Button_ReMap.PerformClick()
        Assert.Equal("REFRESH", Synth.Button_ReMap.Text)
        Return dev
    End Function

    ''' <summary>
    ''' Raises one of a control's protected On... event methods, as a user's key, click or focus does.
    ''' </summary>
    Public Shared Sub Raise(ByVal target As Object, ByVal method As String, ByVal e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    ''' <summary>
    ''' Types text into a field and presses Enter.
    ''' </summary>
    Public Shared Sub Type(ByVal field As Control, ByVal text As String)
        field.Text = text
        Raise(field, "OnKeyUp", New KeyEventArgs(Keys.D0))
        Raise(field, "OnKeyUp", New KeyEventArgs(Keys.Enter))
    End Sub

    ''' <summary>
    ''' Runs the message loop for ms milliseconds, so timers tick.
    ''' </summary>
    Public Shared Sub Pump(ByVal ms As Integer)
        Dim until As DateTime = DateTime.Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Thread.Sleep(10)
        Loop While DateTime.Now < until
    End Sub

    ''' <summary>
    ''' Runs the message loop until cond holds or seconds have passed; returns cond.
    ''' </summary>
    Public Shared Function WaitFor(ByVal cond As Func(Of Boolean), ByVal seconds As Double) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        While Not cond() And DateTime.Now < until
            Pump(50)
        End While
        Return cond()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
        If CurrSynth.SynthObj IsNot Nothing Then CurrSynth.SynthObj.Close()
        Form.Dispose()
        For Each dev As SynthStandIn.Synthesizer In Devices
            dev.Stop()
        Next
        Directory.Delete(PortFolder, True)
    End Sub
End Class
