''' <summary>
''' The synthesizer's full state, read in one query ("diag:gfs?"). The reply is one line of
''' comma-separated decimal fields, in this order:
'''   Ver, Freq, FreqRes, FreqStart, FreqStop, FreqStep, Pow, PowStart, PowStop, PowStep,
'''   Remote, KLOC, Outp, InitCont, FreqMode, PowMode, SweepCount, SweepDwell, SweepDir,
'''   TrigSrc, TrigSlope, OPER_SWE, OPER_TRIG_WAIT
''' Ver          1 from firmware 1.8, 2 from later firmware. Version 1 sends 0 for PowStart, PowStop
'''              and TrigSrc: firmware 1.8 answers those only to pow:star?, pow:stop? and trig:sour?.
''' Freq..Step   kHz in version 1, Hz in version 2.
''' Pow..PowStop tenths of a dBm in version 1, hundredths of a dBm in version 2.
''' PowStep      tenths of a dB on the T2100, hundredths of a dB on the other models.
''' Remote, KLOC, Outp, InitCont   1 on, 0 off.
''' FreqMode, PowMode              0 fixed (CW), 1 sweep, 2 list.
''' SweepCount   sweeps per start.  SweepDwell   microseconds.
''' SweepDir     0 up, 1 down.  TrigSrc   0 IMM, 1 EXT, 2 BUS.  TrigSlope   0 POS, 1 NEG, 2 EITH.
''' OPER_SWE     16 while a sweep runs, else 0.  OPER_TRIG_WAIT   16 while waiting for a trigger.
''' </summary>
Module FullState

    Public Structure FullState_t
        Public Ver As Int16
        Public Freq As Double
        Public FreqRes As Double
        Public FreqStart As Double
        Public FreqStop As Double
        Public FreqStep As Double
        Public Pow As Double
        Public PowStart As Double
        Public PowStop As Double
        Public PowStep As Double
        Public Remote As Integer
        Public KLOC As Integer
        Public Outp As Integer
        Public InitCont As Integer
        Public FreqMode As Integer
        Public PowMode As Integer
        Public SweepCount As UInteger
        Public SweepDwell As Double
        Public SweepDir As Integer
        Public TrigSrc As Integer
        Public TrigSlope As Integer
        Public OPER_SWE As Integer
        Public OPER_TRIG_WAIT As Integer
    End Structure

    ''' <summary>
    ''' Reads the full state of CurrSynth into FS and hands its version on to SynthClass.GFSVer.
    ''' Returns True when nothing could be read: a failed read, or a reply that is not 23 numbers.
    ''' </summary>
    Public Function FillAttributes(ByRef FS As FullState_t) As Boolean
        Dim gfsStr As String = ""
        Dim f(22) As Double

        If CurrSynth.SynthObj.GetFullState(gfsStr) <> TALDAVEX_ERROR_CODES.TALDAVEX_OK Then Return True
        Dim fields() As String = gfsStr.Split(","c)
        If fields.Length <> f.Length Then Return True
        For i As Integer = 0 To f.Length - 1
            If Not toDouble(fields(i), f(i)) Then Return True
        Next

        FS.Ver = f(0) : FS.Freq = f(1) : FS.FreqRes = f(2) : FS.FreqStart = f(3) : FS.FreqStop = f(4)
        FS.FreqStep = f(5) : FS.Pow = f(6) : FS.PowStart = f(7) : FS.PowStop = f(8) : FS.PowStep = f(9)
        FS.Remote = f(10) : FS.KLOC = f(11) : FS.Outp = f(12) : FS.InitCont = f(13)
        FS.FreqMode = f(14) : FS.PowMode = f(15) : FS.SweepCount = f(16) : FS.SweepDwell = f(17)
        FS.SweepDir = f(18) : FS.TrigSrc = f(19) : FS.TrigSlope = f(20)
        FS.OPER_SWE = f(21) : FS.OPER_TRIG_WAIT = f(22)
        CurrSynth.SynthObj.GFSVer = FS.Ver
        Return False
    End Function

    Public Sub GetFreqHZ(ByVal ver As Int16, ByVal raw As Double, ByRef freqHz As Double)
        If ver = 1 Then
            freqHz = raw * 1000
        Else
            freqHz = raw
        End If
    End Sub

    Public Sub GetPowerDBM(ByVal ver As Int16, ByVal raw As Double, ByRef powDBm As Double)
        If ver = 1 Then
            powDBm = raw / 10
        Else
            powDBm = raw / 100
        End If
    End Sub

    Public Sub GetPowerStepDBM(ByVal model As String, ByVal raw As Double, ByRef stepDB As Double)
        If model = "2100" Then
            stepDB = raw / 10
        Else
            stepDB = raw / 100
        End If
    End Sub

End Module
