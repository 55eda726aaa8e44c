' Runs one synthesizer stand-in (see Synthesizer.vb) until Ctrl+C or the process is killed.
' Options: --port COM5 --model 2240 --serial 100001 --firmware "2.50 r4.8" --cal 0 (register 0x7B,
' hex). Lines typed on standard input are run as if they came from the port, and replies printed.
Imports System.Threading

Module Program

    Sub Main(ByVal args() As String)
        Dim opt As New Dictionary(Of String, String) From {
            {"--port", "COM5"}, {"--model", "2240"}, {"--serial", "100001"}, {"--firmware", "2.50 r4.8"}, {"--cal", "0"}}
        For i As Integer = 0 To args.Length - 2 Step 2
            opt(args(i)) = args(i + 1)
        Next
        Dim dev As New Synthesizer(opt("--port"), opt("--model"), opt("--serial"), opt("--firmware"), Convert.ToInt32(opt("--cal"), 16))
        dev.Start()
        Console.WriteLine("TALDAVEX-T" & dev.Model & "#" & dev.Serial & " on " & dev.Port & " in " & System.Management.ManagementClass.PortFolder)
        AddHandler Console.CancelKeyPress, Sub() dev.Stop()
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing
            Console.WriteLine(dev.Handle(line))
            line = Console.ReadLine()
        End While
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Module
