' Stand-in for a TALDAVEX synthesizer on its USB serial port. It serves one port over a Linux pty
' and publishes that port in the port folder the System.Management stand-in lists
' ($PRIVATO_PORTS, or privato-ports in the temp folder): COMx, a link to the pty, and COMx.pnp,
' its PNPDeviceID. Stop removes both, which is an unplug. It keeps every setting PrivaTo can write,
' answers PrivaTo's queries from that state, runs sweeps in time, and ignores a line it does not
' know. A test can run it inside its own process.
Imports System.Globalization
Imports System.IO
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading

Public Class Synthesizer

    Public ReadOnly Port As String
    Public ReadOnly Model As String
    Public ReadOnly Serial As String
    Public ReadOnly Firmware As String
    ''' <summary>
    ''' Register 0x7B: bit 0x80 a bad calibration table, bit 0x40 a calibration warning.
    ''' </summary>
    Public Cal As Integer

    ' Settings in device units: Hz, dBm, seconds.
    Public Freq As Double = 1000000000.0
    Public FreqStart As Double = 1000000000.0
    Public FreqStop As Double = 2000000000.0
    Public FreqStep As Double = 100000000.0
    Public Pow As Double = 0
    Public PowStart As Double = -10
    Public PowStop As Double = 10
    Public PowStep As Double = 1
    Public Remote, KLOC, Outp, Blanking, TempComp, InitCont As Boolean
    Public FreqMode As String = "CW"
    Public PowMode As String = "FIX"
    Public SweepCount As ULong = 1
    Public Dwell As Double = 0.01
    Public SweepDir As String = "UP"
    Public TrigSrc As String = "IMM"
    Public TrigSlope As String = "POS"
    Public CompMode As String = "OFF"

    ' The list, and its counter that changes whenever the list changes.
    Public ListFreq As New List(Of Double) From {1000000000.0, 2000000000.0, 3000000000.0}
    Public ListPow As New List(Of Double) From {0, 1, 2}
    Public ListOutp As New List(Of Double) From {1, 1, 1}
    Public ListDwell As New List(Of Double) From {0.01, 0.01, 0.01}
    Public ListSeq As New List(Of Double) From {1, 2, 3}
    Public ListDir As String = "UP"
    Public ListGen As String = "SEQ"
    Public ListCount As ULong = 1
    Public ListRev As UInt32 = 1

    ' The sweep: initiated, waiting for a trigger, and when the running sweep ends.
    Private Running, WaitingTrig As Boolean
    Private SweepEnds As DateTime
    Private RestartPending As Boolean

    ''' <summary>
    ''' How long the port is gone when the device restarts (DIAG:SREB).
    ''' </summary>
    Public RestartMilliseconds As Integer = 3000

    Private Master As Integer = -1
    Private Slave As Integer = -1
    Private Serving As Thread
    Private Stopping As Boolean

    ''' <param name="firmware">As *IDN? reports it, e.g. "2.50 r4.8".</param>
    Public Sub New(ByVal port As String, ByVal model As String, ByVal serial As String, ByVal firmware As String, ByVal cal As Integer)
        Me.Port = port
        Me.Model = model
        Me.Serial = serial
        Me.Firmware = firmware
        Me.Cal = cal
    End Sub

    Public Sub Start()
        Stopping = False
        OpenPort()
        Serving = New Thread(AddressOf Serve) With {.IsBackground = True}
        Serving.Start()
    End Sub

    ''' <summary>
    ''' Unplugs the device: its port leaves the port folder and the pty closes.
    ''' </summary>
    Public Sub [Stop]()
        Stopping = True
        Serving.Join()
        ClosePort()
    End Sub

#Region " Port "

    Private Sub OpenPort()
        Dim termios(255) As Byte
        Master = posix_openpt(O_RDWR Or O_NOCTTY)
        If Master < 0 OrElse grantpt(Master) <> 0 OrElse unlockpt(Master) <> 0 Then Throw New IOException("no pty")
        Dim slavePath As String = Marshal.PtrToStringAnsi(ptsname(Master))
        ' The device keeps the tty open itself, so the pty stays up while PrivaTo has the port closed.
        Slave = open(slavePath, O_RDWR Or O_NOCTTY)
        tcgetattr(Slave, termios)
        cfmakeraw(termios)
        tcsetattr(Slave, 0, termios)

        Directory.CreateDirectory(ManagementClass.PortFolder)
        Dim link As String = Path.Combine(ManagementClass.PortFolder, Port)
        File.Delete(link)
        If symlink(slavePath, link) <> 0 Then Throw New IOException("cannot publish " & link)
        File.WriteAllText(link & ".pnp", "USB\VID_1EBA&PID_" & Model & "\" & Serial)
    End Sub

    Private Sub ClosePort()
        Dim link As String = Path.Combine(ManagementClass.PortFolder, Port)
        File.Delete(link & ".pnp")
        File.Delete(link)
        If Slave >= 0 Then close(Slave)
        If Master >= 0 Then close(Master)
        Slave = -1
        Master = -1
    End Sub

    Private Sub Serve()
        Dim buf(4095) As Byte
        Dim line As New StringBuilder
        While Not Stopping
            Dim fds() As PollFd = {New PollFd With {.fd = Master, .events = POLLIN}}
            If poll(fds, New IntPtr(1), 100) <= 0 Then Continue While
            Dim n As Integer = read(Master, buf, New IntPtr(buf.Length)).ToInt32()
            If n <= 0 Then
                Thread.Sleep(50)
                Continue While
            End If
            For i As Integer = 0 To n - 1
                Dim c As Char = ChrW(buf(i))
                If c <> vbCr And c <> vbLf Then
                    line.Append(c)
                ElseIf line.Length > 0 Then
                    Execute(line.ToString())
                    line.Clear()
                End If
            Next
        End While
    End Sub

    ''' <summary>
    ''' Runs one line from the port. ";" chains commands; each query's reply goes back on its own
    ''' line. DIAG:SREB restarts the device after the line: the port goes away and comes back.
    ''' </summary>
    Private Sub Execute(ByVal line As String)
        Console.WriteLine(Port & " < " & line)
        ' Each ";"-separated part is parsed from the root, because Handle trims any leading colon.
        ' SCPI instead keeps a part without a leading colon at the tree level of the part before
        ' it. So "FREQ:STAR 1;STOP 2" sets FREQ:STAR here, but "STOP" matches no case and is
        ' ignored.
        For Each command As String In line.Split(";"c)
            Dim reply As String = Handle(command)
            If reply IsNot Nothing Then
                ' Each reply is sent on its own CR LF line, so "FREQ?;POW?" gives two lines here.
                ' IEEE 488.2 instead joins the replies of one message with ";" and ends them with
                ' a single terminator.
                Dim bytes() As Byte = Encoding.ASCII.GetBytes(reply & vbCrLf)
                write(Master, bytes, New IntPtr(bytes.Length))
            End If
        Next
        If RestartPending Then
            RestartPending = False
            ClosePort()
            Thread.Sleep(RestartMilliseconds)
            If Not Stopping Then OpenPort()
        End If
    End Sub

#End Region

#Region " Commands "

    ''' <summary>
    ''' Runs one command and returns its reply, or Nothing when it has none.
    ''' </summary>
    Public Function Handle(ByVal command As String) As String
        SyncLock Me
            Advance()
            Dim text As String = command.Trim().TrimStart(":"c)
            Dim space As Integer = text.IndexOf(" "c)
            Dim header As String = If(space < 0, text, text.Substring(0, space)).ToUpperInvariant()
            Dim arg As String = If(space < 0, "", text.Substring(space + 1).Trim()).ToUpperInvariant()
            If header = "R" Then
                ' Register read: only the calibration register is served.
                If arg = "#H7B" Then Return "#H" & Cal.ToString("X4")
                Return Nothing
            End If
            Dim isQuery As Boolean = header.EndsWith("?")
            header = Normalize(header.TrimEnd("?"c))
            If isQuery Then Return Query(header, arg)
            Setting(header, arg)
            Advance()
            Return Nothing
        End SyncLock
    End Function

    ''' <summary>
    ''' Puts a header in one form: no SOURce root, short node names.
    ''' </summary>
    Private Shared Function Normalize(ByVal header As String) As String
        Dim nodes As New List(Of String)(header.Split(":"c))
        If nodes(0) = "SOUR" Or nodes(0) = "SOURCE" Then nodes.RemoveAt(0)
        ' Only these four long node names are shortened. SCPI accepts every node in its long form,
        ' so headers such as "FREQUENCY:START" or "TRIGGER:SOURCE" reach no case in Query or
        ' Setting: a setting is ignored and a query gets no reply.
        For i As Integer = 0 To nodes.Count - 1
            Select Case nodes(i)
                Case "POWER" : nodes(i) = "POW"
                Case "DWELL" : nodes(i) = "DWEL"
                Case "POINTS" : nodes(i) = "POIN"
                Case "FREQUENCY" : nodes(i) = "FREQ"
            End Select
        Next
        Return String.Join(":", nodes)
    End Function

    Private Function Query(ByVal header As String, ByVal arg As String) As String
        Select Case header
            Case "*IDN" : Return "TALDAVEX,T" & Model & "," & Serial & "," & Firmware
            Case "FREQ" : Return Num(If(arg = "MAX", MaxFrequency, If(arg = "MIN", 10000000.0, Freq)))
            Case "FREQ:STAR" : Return Num(FreqStart)
            Case "FREQ:STOP" : Return Num(FreqStop)
            Case "FREQ:STEP" : Return Num(FreqStep)
            Case "POW" : Return Num(Pow)
            Case "POW:STAR" : Return Num(PowStart)
            Case "POW:STOP" : Return Num(PowStop)
            Case "POW:STEP" : Return Num(PowStep)
            Case "SYST:COMM:LOC" : Return Bit(Not Remote)
            Case "SYST:KLOC" : Return Bit(KLOC)
            Case "OUTP" : Return Bit(Outp)
            Case "OUTP:BLAN" : Return Bit(Blanking)
            Case "POW:TCOM" : Return Bit(TempComp)
            Case "INIT:CONT" : Return Bit(InitCont)
            Case "FREQ:MODE" : Return FreqMode
            Case "POW:MODE" : Return PowMode
            Case "SWE:COUN" : Return SweepCount.ToString()
            Case "SWE:DWEL" : Return Num(If(arg = "MAX", 4294.967044, If(arg = "MIN", 0.0003, Dwell)))
            Case "SWE:DIR" : Return SweepDir
            Case "TRIG:SOUR" : Return TrigSrc
            Case "TRIG:SLOP" : Return TrigSlope
            Case "STAT:OPER:COND" : Return "#H" & ((If(Running And Not WaitingTrig, 8, 0)) Or If(Running And WaitingTrig, 32, 0)).ToString("X4")
            Case "DIAG:GFS" : Return FullState()
            Case "DIAG:COMP" : Return CompMode
            Case "DIAG:LISTREV" : Return ListRev.ToString()
            Case "LIST:FREQ" : Return NumList(ListFreq)
            Case "LIST:POW" : Return NumList(ListPow)
            Case "LIST:OUTP" : Return NumList(ListOutp)
            Case "LIST:DWEL" : Return NumList(ListDwell)
            Case "LIST:SEQ" : Return NumList(ListSeq)
            Case "LIST:FREQ:POIN" : Return ListFreq.Count.ToString()
            Case "LIST:POW:POIN" : Return ListPow.Count.ToString()
            Case "LIST:OUTP:POIN" : Return ListOutp.Count.ToString()
            Case "LIST:DWEL:POIN" : Return ListDwell.Count.ToString()
            Case "LIST:SEQ:POIN" : Return ListSeq.Count.ToString()
            Case "LIST:DIR" : Return ListDir
            Case "LIST:GEN" : Return ListGen
            Case "LIST:COUN" : Return ListCount.ToString()
        End Select
        Return Nothing
    End Function

    Private Sub Setting(ByVal header As String, ByVal arg As String)
        Select Case header
            Case "FREQ" : Freq = Num(arg, Freq)
            Case "FREQ:STAR" : FreqStart = Num(arg, FreqStart)
            Case "FREQ:STOP" : FreqStop = Num(arg, FreqStop)
            Case "FREQ:STEP" : FreqStep = Num(arg, FreqStep)
            Case "POW" : Pow = Num(arg, Pow)
            Case "POW:STAR" : PowStart = Num(arg, PowStart)
            Case "POW:STOP" : PowStop = Num(arg, PowStop)
            Case "POW:STEP" : PowStep = Num(arg, PowStep)
            Case "SYST:COMM:GTR" : Remote = True
            Case "SYST:COMM:GTL" : Remote = False
            Case "SYST:KLOC" : KLOC = OnOff(arg, KLOC)
            Case "OUTP" : Outp = OnOff(arg, Outp)
            Case "OUTP:BLAN" : Blanking = OnOff(arg, Blanking)
            Case "POW:TCOM" : TempComp = OnOff(arg, TempComp)
            Case "INIT:CONT" : InitCont = OnOff(arg, InitCont)
            Case "FREQ:MODE" : FreqMode = Pick(arg, FreqMode, "CW", "FIX", "SWE", "LIST")
            Case "POW:MODE" : PowMode = Pick(arg, PowMode, "FIX", "CW", "SWE", "LIST")
            Case "SWE:COUN" : ULong.TryParse(arg, SweepCount)
            Case "SWE:DWEL" : Dwell = Num(arg, Dwell)
            Case "SWE:DIR" : SweepDir = Pick(arg, SweepDir, "UP", "DOWN")
            Case "TRIG:SOUR" : TrigSrc = Pick(arg, TrigSrc, "IMM", "EXT", "BUS")
            Case "TRIG:SLOP" : TrigSlope = Pick(arg, TrigSlope, "POS", "NEG", "EITH")
            Case "INIT" : Initiate()
            Case "ABOR" : Running = False
            Case "TRIG"
                If Running And WaitingTrig Then
                    WaitingTrig = False
                    SweepEnds = DateTime.Now.AddSeconds(SweepSeconds())
                End If
            Case "DIAG:COMP" : CompMode = Pick(arg, CompMode, "T2100", "OFF")
            Case "DIAG:SREB"
                Running = False
                RestartPending = True
            Case "LIST:DIR" : ListDir = Pick(arg, ListDir, "UP", "DOWN") : ListRev += 1UI
            Case "LIST:GEN" : ListGen = Pick(arg, ListGen, "SEQ", "DSEQ") : ListRev += 1UI
            Case "LIST:COUN" : ULong.TryParse(arg, ListCount) : ListRev += 1UI
            Case "LIST:FREQ" : SetList(ListFreq, arg)
            Case "LIST:POW" : SetList(ListPow, arg)
            Case "LIST:OUTP" : SetList(ListOutp, arg)
            Case "LIST:DWEL" : SetList(ListDwell, arg)
            Case "LIST:SEQ" : SetList(ListSeq, arg)
        End Select
    End Sub

    Private Sub SetList(ByVal list As List(Of Double), ByVal arg As String)
        list.Clear()
        For Each item As String In arg.Split(","c)
            list.Add(Num(item, 0))
        Next
        ListRev += 1UI
    End Sub

#End Region

#Region " Sweep "

    Private Function IsList() As Boolean
        Return FreqMode = "LIST" Or PowMode = "LIST"
    End Function

    ''' <summary>
    ''' One sweep: points from start, stop and step (or the list length), times dwell, times count.
    ''' </summary>
    Private Function SweepSeconds() As Double
        Dim points As Double
        If IsList() Then
            points = Math.Max(ListFreq.Count, ListPow.Count)
            Return points * Dwell * ListCount
        ElseIf FreqMode = "SWE" Then
            points = If(FreqStep > 0, Math.Floor((FreqStop - FreqStart) / FreqStep) + 1, 1)
        Else
            points = If(PowStep > 0, Math.Floor((PowStop - PowStart) / PowStep) + 1, 1)
        End If
        Return Math.Max(1, points) * Dwell * SweepCount
    End Function

    Private Sub Initiate()
        If FreqMode = "CW" And PowMode = "FIX" Then Exit Sub
        Running = True
        WaitingTrig = TrigSrc <> "IMM"
        SweepEnds = DateTime.Now.AddSeconds(SweepSeconds())
    End Sub

    ''' <summary>
    ''' Brings the sweep up to now: a finished sweep ends, or starts again while INIT:CONT is on.
    ''' </summary>
    Private Sub Advance()
        If FreqMode = "CW" And PowMode = "FIX" Then Running = False
        If Running AndAlso Not WaitingTrig AndAlso DateTime.Now >= SweepEnds Then Running = False
        If InitCont And Not Running Then Initiate()
    End Sub

#End Region

#Region " Full state "

    ''' <summary>
    ''' The reply to "diag:gfs?", in the format written at the top of src/FullState.vb: version 1
    ''' from firmware 1.8 and older, version 2 from later firmware.
    ''' </summary>
    Private Function FullState() As String
        Dim rev As Double = Double.Parse(Firmware.Split(" "c)(0), CultureInfo.InvariantCulture)
        Dim ver As Integer = If(rev <= 1.8, 1, 2)
        Dim fScale As Double = If(ver = 1, 0.001, 1)
        Dim pScale As Double = If(ver = 1, 10, 100)
        Dim f() As Double = {
            ver, Freq * fScale, If(Model = "2100", 10000, 1) * fScale, FreqStart * fScale, FreqStop * fScale,
            FreqStep * fScale, Math.Round(Pow * pScale), If(ver = 1, 0, Math.Round(PowStart * pScale)), If(ver = 1, 0, Math.Round(PowStop * pScale)),
            Math.Round(PowStep * If(Model = "2100", 10, 100)),
            Bit(Remote), Bit(KLOC), Bit(Outp), Bit(InitCont),
            Array.IndexOf({"SWE", "LIST"}, FreqMode) + 1, Array.IndexOf({"SWE", "LIST"}, PowMode) + 1,
            SweepCount, Math.Round(Dwell * 1000000.0), If(SweepDir = "UP", 0, 1),
            If(ver = 1, 0, Array.IndexOf({"IMM", "EXT", "BUS"}, TrigSrc)), Array.IndexOf({"POS", "NEG", "EITH"}, TrigSlope),
            If(Running And Not WaitingTrig, 16, 0), If(Running And WaitingTrig, 16, 0)}
        Return NumList(New List(Of Double)(f))
    End Function

    Private ReadOnly Property MaxFrequency() As Double
        Get
            Select Case Model
                Case "2240" : Return 40000000000.0
                Case "2270" : Return 70000000000.0
                Case Else : Return 20000000000.0
            End Select
        End Get
    End Property

#End Region

#Region " Values "

    Private Shared Function Num(ByVal value As Double) As String
        Return value.ToString("R", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Text that does not parse as a plain number keeps the current value. That includes MAX, MIN
    ''' and a unit suffix such as "1GHZ", which SCPI numeric parameters may carry.
    ''' </summary>
    Private Shared Function Num(ByVal text As String, ByVal current As Double) As Double
        Dim value As Double
        If Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, value) Then Return value
        Return current
    End Function

    Private Shared Function NumList(ByVal values As List(Of Double)) As String
        Return String.Join(",", values.ConvertAll(Function(v) Num(v)))
    End Function

    Private Shared Function Bit(ByVal value As Boolean) As Integer
        Return If(value, 1, 0)
    End Function

    Private Shared Function OnOff(ByVal arg As String, ByVal current As Boolean) As Boolean
        If arg = "ON" Or arg = "1" Then Return True
        If arg = "OFF" Or arg = "0" Then Return False
        Return current
    End Function

    ''' <summary>
    ''' The choice whose short form the argument starts with, as SCPI takes "POSitive" for POS.
    ''' </summary>
    Private Shared Function Pick(ByVal arg As String, ByVal current As String, ByVal ParamArray choices() As String) As String
        For Each choice As String In choices
            If arg.StartsWith(choice) Then Return choice
        Next
        Return current
    End Function

#End Region

#Region " libc "

    Private Const O_RDWR As Integer = 2
    Private Const O_NOCTTY As Integer = &O400
    Private Const POLLIN As Short = 1

    <StructLayout(LayoutKind.Sequential)>
    Private Structure PollFd
        Public fd As Integer
        Public events As Short
        Public revents As Short
    End Structure

    <DllImport("libc")> Private Shared Function posix_openpt(ByVal flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function grantpt(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function unlockpt(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function ptsname(ByVal fd As Integer) As IntPtr
    End Function
    <DllImport("libc")> Private Shared Function open(ByVal path As String, ByVal flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function close(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function symlink(ByVal target As String, ByVal link As String) As Integer
    End Function
    <DllImport("libc")> Private Shared Function tcgetattr(ByVal fd As Integer, ByVal termios() As Byte) As Integer
    End Function
    <DllImport("libc")> Private Shared Sub cfmakeraw(ByVal termios() As Byte)
    End Sub
    <DllImport("libc")> Private Shared Function tcsetattr(ByVal fd As Integer, ByVal actions As Integer, ByVal termios() As Byte) As Integer
    End Function
    <DllImport("libc")> Private Shared Function poll(<[In], Out> ByVal fds() As PollFd, ByVal nfds As IntPtr, ByVal timeout As Integer) As Integer
    End Function
    <DllImport("libc")> Private Shared Function read(ByVal fd As Integer, <Out> ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
    End Function
    <DllImport("libc")> Private Shared Function write(ByVal fd As Integer, ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
    End Function

#End Region

End Class
