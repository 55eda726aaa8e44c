Public Class SynthClass

    '----------------------------------------------------------------------------------------------------------------------------
    ' Constants
    '----------------------------------------------------------------------------------------------------------------------------
    Private Const MaxFreqHzT2240 As Double = 40000000000
    Private Const MaxFreqHzT2220 As Double = 20000000000
    Private Const MaxFreqHzT2100 As Double = 20000000000   ' homebrew
    Private Const MaxFreqHzT2270 As Double = 70000000000
    Private Const MinFreqHz As Double = 10000000            ' this is the same in all models.
    Private Const MaxDwellT As Double = 4294.967044
    Private Const MinDwellT As Double = 0.0003
    Private Const DwellRes As Double = 0.000001
    Private Const FreqResolutionT2200 As Double = 1.0       ' Hz  
    Private Const FreqResolutionT2100 As Double = 10000     ' Hz
    ''' <summary>
    ''' This is the multiplier between displayed MHz and device Hz: 2400 MHz × 1,000,000 =
    ''' 2,400,000,000 Hz.
    ''' </summary>
    Private Const m_DisplayScaleFreq As Integer = 1000000   ' MHz values are scaled by 1e-6.

    '----------------------------------------------------------------------------------------------------------------------------
    ' Public variable is used to keep track of power resolution for T2100 control section...
    '----------------------------------------------------------------------------------------------------------------------------
    Public PowerResolution As Double = 0.1
    Public DwellResolution As Double = DwellRes
    Public DwellDisplayScale As Double = 1   ' scale values are taken care of in Handler section
    Public DwellDisplayFormat As String = "###0.000000"
    '----------------------------------------------------------------------------------------------------------------------------
    ' Declarations
    '----------------------------------------------------------------------------------------------------------------------------

    Private MaxFreqHz As Double
    Private m_FreqDisplayFormat As String = "###0.000000"
    Private m_FrequencyResolution As Double = 1.0
    Private MaxPower_dBm As Double = 30
    Private MaxPowerT2100_dBm As Double = 27 'Used to prevent alc overshoot by 3dB
    Private MinPower_dBm As Double = -60        ' value as determined by absolute max. spld value supported.
    Private MinPowerT2100_dBm As Double = -36
    Private m_PowerDisplayFormat As String = "###0.0"
    Private m_PowerDisplayScale As Double = 1

    Private m_Sweeping As Boolean
    Private m_Handle As IntPtr
    Private m_Open As Boolean
    Private m_SwRev As Double           ' software revision number
    Private m_FpgaRev As Double         ' fpga revision number
    Private m_T2100CompMode As String   ' t2100 compat mode
    Private m_GFSVer As Int16           ' Get Full State Version.

    '----------------------------------------------------------------------------------------------------------------------------
    ' Class properties
    '----------------------------------------------------------------------------------------------------------------------------
    Public Property PortHandle() As IntPtr
        Get
            Return m_Handle
        End Get
        Set(ByVal value As IntPtr)
            m_Handle = value
        End Set
    End Property
    ' max. and min. values valid for each synth. These values reflect if a software on/off switch is needed.
    Public ReadOnly Property MaxFrequency() As Double
        Get

            Dim resp As String = "", cmd As String = "freq? max"
            Dim maxVal As Double
            ' Each access is a serial round trip. If the read or the parse fails, the
            ' Init-selected constant is returned, and that constant is 0 before Init.
            If (SynthSerial.ReadComPort(m_Handle, cmd, resp) = TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_OK) AndAlso TALDAVEXSynthCommon.toDouble(resp, maxVal) Then
                Return maxVal
            Else
                Return MaxFreqHz
            End If
        End Get
    End Property
    Public ReadOnly Property MinFrequency() As Double
        Get

            Dim resp As String = "", cmd As String = "freq? min"
            Dim minVal As Double
            ' Falls back to MinFreqHz, which is the same for every type.
            If (SynthSerial.ReadComPort(m_Handle, cmd, resp) = TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_OK) AndAlso TALDAVEXSynthCommon.toDouble(resp, minVal) Then
                Return minVal
            Else
                Return MinFreqHz
            End If
        End Get
    End Property
    Public Property FrequencyResolution() As Double
        Get
            Return m_FrequencyResolution
        End Get

        Set(ByVal value As Double)
            m_FrequencyResolution = value
        End Set
    End Property
    Public ReadOnly Property FrequencyDisplayScale() As Integer
        Get
            Return m_DisplayScaleFreq
        End Get
    End Property
    Public ReadOnly Property FreqDisplayFormat() As String
        Get
            Return m_FreqDisplayFormat
        End Get
    End Property
    ' Max and min pow. (dBm)
    Public ReadOnly Property MaxPowerdBm() As Double
        Get
            Return MaxPower_dBm
        End Get
    End Property

    Public ReadOnly Property MinPowerdBm() As Double
        Get
            Return MinPower_dBm
        End Get
    End Property
    Public ReadOnly Property MaxPowerResolutiondBm() As Double
        Get
            ' This is the span between the limits, not a step size: 30 - (-60) = 90 dB by default,
            ' and 27 - (-36) = 63 dB for a T2100.
            Return MaxPower_dBm - MinPower_dBm
        End Get
    End Property
    Public ReadOnly Property PowerDisplayFormat() As String
        Get
            Return m_PowerDisplayFormat
        End Get
    End Property

    Public ReadOnly Property PowerDisplayScale() As Double
        Get
            Return m_PowerDisplayScale
        End Get

    End Property
    Public ReadOnly Property IsOpen() As Boolean
        Get
            Return m_Open
        End Get
    End Property
    Public Property Sweeping() As Boolean
        Get
            Return m_Sweeping
        End Get
        Set(ByVal value As Boolean)
            m_Sweeping = value
        End Set
    End Property
    Public ReadOnly Property MinDwellTime() As Double
        Get
            Dim resp As String = "", cmd As String = "swe:dwel? min"
            Dim minVal As Double
            ' The dwell limits fall back to MinDwellT and MaxDwellT when the device does not
            ' answer with a number.
            If (SynthSerial.ReadComPort(m_Handle, cmd, resp) = TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_OK) AndAlso TALDAVEXSynthCommon.toDouble(resp, minVal) Then
                Return minVal
            Else
                Return MinDwellT
            End If
        End Get
    End Property
    Public ReadOnly Property MaxDwellTime() As Double
        Get
            Dim resp As String = "", cmd As String = "swe:dwel? max"
            Dim maxVal As Double
            If (SynthSerial.ReadComPort(m_Handle, cmd, resp) = TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_OK) AndAlso TALDAVEXSynthCommon.toDouble(resp, maxVal) Then
                Return maxVal
            Else
                Return MaxDwellT
            End If
        End Get
    End Property
    Public Property SwRev() As Double
        Get
            Return m_SwRev
        End Get
        Set(ByVal value As Double)
            m_SwRev = value
        End Set
    End Property
    Public Property FpgaRev() As Double
        Get
            Return m_FpgaRev
        End Get
        Set(ByVal value As Double)
            m_FpgaRev = value
        End Set
    End Property
    Public Property GFSVer() As Int16
        Get
            Return m_GFSVer
        End Get
        Set(ByVal value As Int16)
            m_GFSVer = value
        End Set
    End Property
    Public Property T2100CompMode() As String
        Get
            Return m_T2100CompMode
        End Get
        Set(ByVal value As String)
            m_T2100CompMode = value
        End Set
    End Property
    Public ReadOnly Property FreqPoints() As Int16
        Get
            Dim resp As String = "", cmd As String = "sour:list:freq:points?"
            Dim val As Int16 = 0
            If SynthSerial.ReadComPort(m_Handle, cmd, resp) = TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_OK Then
                ' Returns 0 when the read fails or the reply is not numeric.
                If IsNumeric(resp) Then val = resp
            End If
            Return val
        End Get
    End Property
    '----------------------------------------------------------------------------------------------------------------------------
    ' Class Access Functions
    '----------------------------------------------------------------------------------------------------------------------------
    Public Function Init(ByVal type As Int32) As Int32
        ' Init must run before SetFrequencyStart and SetFrequencyStop. Until then MaxFreqHz is 0
        ' and every frequency fails CheckValue. A type outside 1 to 4 changes nothing. The
        ' function always returns 0.
        If type = TALDAVEXSynthCommon.SynthType.TALDAVEX_SynthT2240 Then
            MaxFreqHz = MaxFreqHzT2240
            m_FrequencyResolution = FreqResolutionT2200   ' Hz
        ElseIf type = TALDAVEXSynthCommon.SynthType.TALDAVEX_SynthT2220 Then
            MaxFreqHz = MaxFreqHzT2220
            m_FrequencyResolution = FreqResolutionT2200    ' Hz
        ElseIf type = TALDAVEXSynthCommon.SynthType.TALDAVEX_SynthT2100 Then
            MaxFreqHz = MaxFreqHzT2100
            m_FrequencyResolution = FreqResolutionT2100     ' Hz (10kHz for T2100)
            ' Only the T2100 changes the power limits, and no other branch restores the defaults
            ' of 30 and -60 dBm.
            MaxPower_dBm = MaxPowerT2100_dBm
            MinPower_dBm = MinPowerT2100_dBm
        ElseIf type = TALDAVEXSynthCommon.SynthType.TALDAVEX_SynthT2270 Then
            MaxFreqHz = MaxFreqHzT2270
            m_FrequencyResolution = FreqResolutionT2200
        End If
        Return 0
    End Function
    '' make sure that the input value is within its min/max range and that it is a multiple
    '' of it's resolution. Return false if it is out of range and unchangeable.
    '' if it is "close" to the minumum or maximum value, change the value to the min/max 
    ''  and return true
    Public Function CheckValue(ByRef value As Double, ByVal min As Double, ByVal max As Double, ByVal resolution As Double, ByVal scale As Double) As Boolean
        '' note that the CInt function has strange rounding properties.
        '' in vb .net, CInt(2.5) = 2 as well as CInt(3.5)=4 and CInt(-1.5)=-2 !!
        Dim step_f As Double = (value * scale + (resolution / 2)) / resolution
        Dim stepi As Long
        If (step_f >= 0) Then
            ' Int floors toward negative infinity. The 1e-10 nudge stops a step_f that lands a
            ' hair under a whole number from losing a full step.
            stepi = Int(step_f + 0.0000000001)
        Else
            stepi = Int(step_f - 0.0000000001)
        End If
        Dim retval As Double = stepi * resolution
        ' min and max are compared after scaling, so for frequencies they are in Hz while value is
        ' in MHz. Half a step of slack on either side lets a value that rounds onto a limit pass.
        If retval > (max + resolution / 2) Then
            ' Out of range returns False and leaves value untouched.
            Return False
        End If
        If retval < (min - resolution / 2) Then
            Return False
        End If
        ' value is ByRef, so on success the caller's variable is replaced by the rounded value in
        ' its own units.
        value = retval / scale
        Return True
    End Function

    '----------------------------------------------------------------------------------------------------------------------------
    ' Basic Synth Fucntions
    '----------------------------------------------------------------------------------------------------------------------------

    Public Function SetFrequency(ByRef freq As Double) As Int32

        ' Unlike the start and stop setters, this applies no range check or rounding and sends
        ' freq unscaled.
        Dim cmd As String = "freq " & freq
        Return SynthSerial.WriteComPort(m_Handle, cmd)

    End Function
    Public Function GetFrequency(ByRef freqHz As Double) As Int32

        Dim cmd As String = "freq?"
        Return SynthSerial.ReadComPort(m_Handle, cmd, freqHz)

    End Function
    Public Function SetFrequencyStart(ByRef freqStartMHz As Double) As Int32

        ' The caller passes MHz, but the value is checked and sent in Hz, so 1500.5 MHz goes out
        ' as "freq:star 1500500000". freqStartMHz is ByRef, so the caller sees the rounded value.
        ' Out of range returns TALDAVEX_FREQUENCY_OUT_OF_RANGE without writing to the port.
        If CheckValue(freqStartMHz, MinFreqHz, MaxFreqHz, m_FrequencyResolution, m_DisplayScaleFreq) Then
            Dim cmd As String = "freq:star " & freqStartMHz * m_DisplayScaleFreq
            Return SynthSerial.WriteComPort(m_Handle, cmd)
        Else
            ' set a predefined value
            Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_FREQUENCY_OUT_OF_RANGE
        End If
    End Function
    Public Function GetFrequencyStart(ByRef freqStartMHz As Double) As Int32
        Dim freqHz As Double
        Dim e As TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES = SynthSerial.ReadComPort(m_Handle, "freq:star?", freqHz)
        ' Divides by 1e6 to return MHz. The output is written even when the read fails.
        freqStartMHz = freqHz / m_DisplayScaleFreq
        Return e

    End Function
    ''' <summary>
    ''' Uses the same conversion and rounding as SetFrequencyStart and also returns
    ''' TALDAVEX_FREQUENCY_OUT_OF_RANGE when out of range.
    ''' </summary>
    Public Function SetFrequencyStop(ByRef freqStopMHz As Double) As Int32
        ' check that the frequency is in range
        If CheckValue(freqStopMHz, MinFreqHz, MaxFreqHz, m_FrequencyResolution, m_DisplayScaleFreq) Then
            Dim cmd As String = "freq:stop " & freqStopMHz * m_DisplayScaleFreq
            Return SynthSerial.WriteComPort(m_Handle, cmd)
        Else
            ' set a predefined value
            Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_FREQUENCY_OUT_OF_RANGE
        End If
    End Function
    Public Function GetFrequencyStop(ByRef freqStopMHz As Double) As Int32
        Dim freqHz As Double
        Dim e As TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES = SynthSerial.ReadComPort(m_Handle, "freq:stop?", freqHz)
        freqStopMHz = freqHz / m_DisplayScaleFreq
        Return e

    End Function
    Public Function SetFrequencyStep(ByVal freqStepHz As Double) As Int32

        Dim cmd As String = "freq:step " & freqStepHz
        Return SynthSerial.WriteComPort(m_Handle, cmd)
    End Function
    Public Function GetFrequencyStep(ByRef freqStepMHz As Double) As Int32
        Dim freqHz As Double
        Dim e As TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES = SynthSerial.ReadComPort(m_Handle, "freq:step?", freqHz)
        ' No scaling is applied here. The step is returned as read, in the same units
        ' SetFrequencyStep sends, and is not divided by the display scale.
        freqStepMHz = freqHz
        Return e
    End Function
    Public Function SetPower(ByVal pow As Double) As Int32
        ' check that the power value is in range
        ' if the power is comming from a direct user value, then the resolution is 0.1. Note
        ' that this resolution is independent of the resolution of the actual synth.
        If CheckValue(pow, MinPower_dBm, MaxPower_dBm, PowerResolution, 1) Then
            Dim cmd As String = "pow " & TALDAVEXSynthCommon.dblToUnit(pow)
            Return SynthSerial.WriteComPort(m_Handle, cmd)
        Else
            ' set a predefined value
            Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_POWER_OUT_OF_RANGE
        End If
    End Function
    Public Function GetPower(ByRef pow As Double) As Int32

        Dim cmd As String = "pow?"
        Dim resp As String = ""
        If SynthSerial.ReadComPort(m_Handle, cmd, resp) = TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_OK Then
            If TALDAVEXSynthCommon.toDouble(resp, pow) Then
                Return 0
            End If
        End If
        Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_POWER_OUT_OF_RANGE

    End Function

    Public Function SetPowerStart(ByRef powStart As Double) As Int32
        ' check that the power value is in range
        If CheckValue(powStart, MinPower_dBm, MaxPower_dBm, PowerResolution, 1) Then
            Dim cmd As String = "pow:star " & TALDAVEXSynthCommon.dblToUnit(powStart)
            Return SynthSerial.WriteComPort(m_Handle, cmd)
        Else
            ' set a predefined value
            Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_POWER_OUT_OF_RANGE
        End If
    End Function
    Public Function GetPowerStart(ByRef powStart As Double) As Int32
        Dim cmd As String = "pow:star?"
        Dim resp As String = ""
        If SynthSerial.ReadComPort(m_Handle, cmd, resp) = TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_OK Then
            If TALDAVEXSynthCommon.toDouble(resp, powStart) Then
                Return 0
            End If
        End If
        Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_VALUE_OUT_OF_RANGE
    End Function
    Public Function SetPowerStop(ByRef powStop As Double) As Int32
        ' check that the power value is in range.
        If CheckValue(powStop, MinPower_dBm, MaxPower_dBm, PowerResolution, 1) Then
            Dim cmd As String = "pow:stop " & TALDAVEXSynthCommon.dblToUnit(powStop)
            Return SynthSerial.WriteComPort(m_Handle, cmd)
        Else
            ' set a predefined value
            Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_VALUE_OUT_OF_RANGE
        End If
    End Function
    Public Function GetPowerStop(ByRef powStop As Double) As Int32
        Dim cmd As String = "pow:stop?"
        Dim resp As String = ""
        If SynthSerial.ReadComPort(m_Handle, cmd, resp) = TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_OK Then
            If TALDAVEXSynthCommon.toDouble(resp, powStop) Then
                Return 0
            End If
        End If
        Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_VALUE_OUT_OF_RANGE
    End Function
    Public Function SetPowerStep(ByVal powStep As Double) As Int32
        Dim cmd As String = "pow:step " & TALDAVEXSynthCommon.dblToUnit(powStep)
        Return SynthSerial.WriteComPort(m_Handle, cmd)
    End Function
    Public Function GetPowerStep(ByRef powStep As Double) As Int32
        Dim cmd As String = "pow:step?"
        Dim resp As String = ""
        If SynthSerial.ReadComPort(m_Handle, cmd, resp) = TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_OK Then
            If TALDAVEXSynthCommon.toDouble(resp, powStep) Then
                Return 0
            End If
        End If
        Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_VALUE_OUT_OF_RANGE
    End Function

    '----------------------------------------------------------------------------------------------------------------------------
    ' extended Synth Fucntions
    '----------------------------------------------------------------------------------------------------------------------------
    Public Function IsRemote(ByRef enable As Boolean) As Int32
        Dim isLocal As Boolean
        Dim e As Int32 = SynthSerial.ReadComPort(m_Handle, "SYST:COMM:LOC?", isLocal)
        If e = 0 Then
            ' The device reports the local state, and remote is its inverse. enable is left
            ' unchanged when the read fails.
            If isLocal = 0 Then
                enable = True
            Else
                enable = False
            End If
        End If
        IsRemote = e
    End Function
    Public Function GoToRemote() As Int32

        Return SynthSerial.WriteComPort(m_Handle, "SYST:COMM:GTR")

    End Function
    Public Function GoToLocal() As Int32

        Return SynthSerial.WriteComPort(m_Handle, "SYST:COMM:GTL")

    End Function
    Public Function IsLocalLockout(ByRef enable As Boolean) As Int32
        Return SynthSerial.ReadComPort(m_Handle, "SYST:KLOC?", enable)
    End Function
    Public Function LocalLockout(ByVal enable As Boolean) As Int32
        If enable = True Then
            Return SynthSerial.WriteComPort(m_Handle, "SYST:KLOC ON")
        Else
            Return SynthSerial.WriteComPort(m_Handle, "SYST:KLOC OFF")
        End If
    End Function
    Public Function IsRFOut(ByRef enable As Boolean) As Int32
        Return SynthSerial.ReadComPort(m_Handle, "outp?", enable)
    End Function
    Public Function RFOut(ByVal enable As Boolean) As Int32
        If enable = True Then
            Return SynthSerial.WriteComPort(m_Handle, "OUTP ON")
        Else
            Return SynthSerial.WriteComPort(m_Handle, "OUTP OFF")
        End If
    End Function
    Public Function IsOutpBlanking(ByRef enable As Boolean) As Int32
        Return SynthSerial.ReadComPort(m_Handle, "OUTP:BLAN?", enable)
    End Function
    Public Function OutpBlanking(ByVal enable As Boolean) As Int32
        If enable = True Then
            Return SynthSerial.WriteComPort(m_Handle, "OUTP:BLAN ON")
        Else
            Return SynthSerial.WriteComPort(m_Handle, "OUTP:BLAN OFF")
        End If
    End Function
    Public Function IsTempComp(ByRef enable As Boolean) As Int32
        Return SynthSerial.ReadComPort(m_Handle, "POW:TCOM?", enable)
    End Function
    Public Function TempComp(ByVal enable As Boolean) As Int32
        If enable = True Then
            Return SynthSerial.WriteComPort(m_Handle, "POW:TCOM ON")
        Else
            Return SynthSerial.WriteComPort(m_Handle, "POW:TCOM OFF")
        End If

    End Function
    Public Function IsInitiateContinuous(ByRef enable As Boolean) As Int32
        Return SynthSerial.ReadComPort(m_Handle, "INIT:CONT?", enable)
    End Function
    Public Function InitiateContinuous(ByVal enable As Boolean) As Int32

        If enable = True Then
            Return SynthSerial.WriteComPort(m_Handle, "INIT:CONT ON")
        Else
            Return SynthSerial.WriteComPort(m_Handle, "INIT:CONT OFF")
        End If

    End Function
    Public Function GetPowerSweepMode(ByRef mode As Int32) As Int32
        Dim resp As String = ""
        ' Both "CW" and "FIX" map to CW. A failed read returns its error code; any other reply
        ' leaves mode unchanged and returns TALDAVEX_ERR_BAD_FORMAT.
        Dim errcode As Int32 = SynthSerial.ReadComPort(m_Handle, "POW:MODE?", resp)
        If errcode = TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_OK Then
            If resp = "CW" Then
                mode = PowSweepMode.CW
            ElseIf resp = "SWE" Then
                mode = PowSweepMode.Sweep
            ElseIf resp = "FIX" Then
                mode = PowSweepMode.CW
            ElseIf resp = "LIST" Then
                mode = PowSweepMode.List
            Else
                errcode = TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_ERR_BAD_FORMAT
            End If
        End If
        Return errcode
    End Function
    Public Function SetPowerSweepMode(ByVal mode As Int32) As Int32
        If mode = PowSweepMode.CW Then
            ' Power CW is written as "FIX", while SetFreqSweepMode writes "CW". An unknown mode
            ' sends nothing and returns 0.
            Return SynthSerial.WriteComPort(m_Handle, "POW:MODE FIX")
        ElseIf mode = PowSweepMode.Sweep Then
            Return SynthSerial.WriteComPort(m_Handle, "POW:MODE SWE")
        ElseIf mode = PowSweepMode.List Then
            Return SynthSerial.WriteComPort(m_Handle, "POW:MODE LIST")
        End If
    End Function
    Public Function GetFreqSweepMode(ByRef mode As Int32) As Int32
        Dim resp As String = ""
        ' Uses the same mapping and return codes as GetPowerSweepMode.
        Dim errcode As Int32 = SynthSerial.ReadComPort(m_Handle, "FREQ:MODE?", resp)
        If errcode = TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_OK Then
            If resp = "CW" Then
                mode = FreqSweepMode.CW
            ElseIf resp = "SWE" Then
                mode = FreqSweepMode.Sweep
            ElseIf resp = "FIX" Then
                mode = FreqSweepMode.CW
            ElseIf resp = "LIST" Then
                mode = FreqSweepMode.List
            Else
                errcode = TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_ERR_BAD_FORMAT
            End If
        End If
        Return errcode
    End Function
    Public Function SetFreqSweepMode(ByVal mode As Int32) As Int32
        If mode = FreqSweepMode.CW Then
            Return SynthSerial.WriteComPort(m_Handle, "FREQ:MODE CW")
        ElseIf mode = FreqSweepMode.Sweep Then
            Return SynthSerial.WriteComPort(m_Handle, "FREQ:MODE SWE")
        ElseIf mode = FreqSweepMode.List Then
            Return SynthSerial.WriteComPort(m_Handle, "FREQ:MODE LIST")
        End If
    End Function
    Public Function GetSweepCount(ByRef count As ULong) As Int32

        Return SynthSerial.ReadComPort(m_Handle, "SWE:COUN?", count)

    End Function
    Public Function SetSweepCount(ByVal count As ULong) As Int32
        Dim cmd As String = "SWE:COUN " & count.ToString()
        Return SynthSerial.WriteComPort(m_Handle, cmd)
    End Function
    Public Function SetDwellTime(ByVal dwell As Double) As Int32

        Dim cmd As String = "SWE:DWELL " & TALDAVEXSynthCommon.dblToUnit(dwell)
        Return SynthSerial.WriteComPort(m_Handle, cmd)
    End Function
    Public Function GetDwellTime(ByRef dwell As Double) As Int32

        Dim cmd As String = "SWE:DWELL?"
        Dim resp As String = ""
        If SynthSerial.ReadComPort(m_Handle, cmd, resp) = TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_OK Then
            If TALDAVEXSynthCommon.toDouble(resp, dwell) Then
                Return 0
            End If
        End If
        Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_VALUE_OUT_OF_RANGE

    End Function
    Public Function GetDirection(ByRef dir As String) As Int32

        Return SynthSerial.ReadComPort(m_Handle, "SWE:DIR?", dir)

    End Function
    Public Function SetDirection(ByVal dir As String) As Int32
        Dim cmd As String = "SWE:DIR " & dir
        Return SynthSerial.WriteComPort(m_Handle, cmd)
    End Function
    Public Function GetTrigSource(ByRef trig As String) As Int32

        Return SynthSerial.ReadComPort(m_Handle, "TRIG:SOUR?", trig)

    End Function
    Public Function SetTrigSource(ByVal trig As String) As Int32
        Dim cmd As String = "TRIG:SOUR " & trig
        Return SynthSerial.WriteComPort(m_Handle, cmd)

    End Function
    Public Function GetTrigSlope(ByRef trig As String) As Int32
        Return SynthSerial.ReadComPort(m_Handle, "TRIG:SLOP?", trig)
    End Function
    Public Function SetTrigSlope(ByVal trig As String) As Int32
        Dim cmd As String = "TRIG:SLOP " & trig
        Return SynthSerial.WriteComPort(m_Handle, cmd)
    End Function
    Public Function StartSweep() As Int32
        ' The flag is set before the write, so it reads True even if "INIT" fails. StopSweep
        ' likewise clears its flag before sending "ABOR".
        m_Sweeping = True
        Return SynthSerial.WriteComPort(m_Handle, "INIT")
    End Function
    Public Function StopSweep() As Int32
        m_Sweeping = False
        Return SynthSerial.WriteComPort(m_Handle, "ABOR")
    End Function
    Public Function Trig() As Int32     ' this does not really toggle the trigger, but a pulse.
        Return SynthSerial.WriteComPort(m_Handle, "TRIG")
    End Function

    Public Function OperCondition(ByRef val As UInt16) As Int32
        Dim resp As String = ""
        Dim errcode As Int32

        errcode = SynthSerial.ReadComPort(m_Handle, "stat:oper:cond?", resp)
        ' A reply starting with "#H" is read as hex, the four characters after the prefix, so
        ' "#H0120" gives 288. Any other non-empty reply is parsed as decimal. An empty
        ' reply leaves val unchanged. errcode from the read is returned whatever the parse does.
        If Mid(resp, 1, 2) = "#H" Then
            ' first case: value is an 4 digit HEX readback; return a ushort
            ' from the third character of the string and convert to an int
            val = Convert.ToUInt16(Mid(resp, 3, 4), 16)
        ElseIf resp <> "" Then
            val = CShort(resp)
        End If
        Return errcode
    End Function
    '----------------------------------------------------------------------------------------------------------------------------

    Public Function Open(ByVal port As String) As Int32
        Dim ComPortHandle As IntPtr
        Dim errcode As Int32 = 0
        ' An existing handle short-circuits with 0, even if port names a different port. Close
        ' must run first to switch ports.
        If PortHandle <> 0 Then
            Return 0
        End If
        ' check if the open went well or if we had problems. It might be
        ' that there's no device connected at that port.
        If SynthSerial.OpenComPort(port, ComPortHandle) <> TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_OK Then
            errcode = TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_OPEN_DEVICE_FAILED    ' routine did not execute
        Else
            ' Both 0 and -1 count as invalid handles and give TALDAVEX_OPEN_DEVICE_FAILED. m_Open is
            ' set only when a handle is kept.
            If ComPortHandle = 0 Or ComPortHandle.ToInt32() = -1 Then
                ' something did wrong in opening the com port.
                errcode = TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_OPEN_DEVICE_FAILED    ' routine did not execute
            Else
                PortHandle = ComPortHandle
                m_Open = True
                Return 0
            End If
        End If
        Return errcode
    End Function
    Public Function Close() As Int32
        ' Closing a port that was never opened returns 0 and touches nothing.
        If PortHandle = 0 Then
            Return 0
        End If
        m_Open = False
        Dim err As Int32 = SynthSerial.CloseComPort(PortHandle)

        ' The handle is cleared even if CloseComPort fails, so the next Open starts fresh. The
        ' close error is still returned.
        PortHandle = 0
        ' The shared frequency list object is disconnected on every close of an open port.
        If TALDAVEXSynthCommon.FreqListObj IsNot Nothing Then TALDAVEXSynthCommon.FreqListObj.DisconnFreqList()
        Return err
    End Function
    Public Function GetFullState(ByRef gfsStr As String) As Int32
        Dim errcode As Int32
        errcode = SynthSerial.ReadComPort(m_Handle, "diag:gfs?", gfsStr)
        Return errcode
    End Function

    Public Function GetT2100CompatMode() As Int32
        ' The reply is stored directly in m_T2100CompMode, the field behind the T2100CompMode
        ' property.
        Return SynthSerial.ReadComPort(m_Handle, "DIAG:COMP?", m_T2100CompMode)
    End Function
    Public Function SetT2100CompatMode(ByVal mode As String) As Int32
        ' ";:" chains a second command on the same line. The leading colon returns to the command
        ' root, so "diag:sreb" is not read relative to the DIAG subsystem. m_T2100CompMode is not
        ' updated here; only GetT2100CompatMode refreshes it.
        Dim cmd As String = "diag:comp " & mode & ";:diag:sreb"
        ' m_T2100compatmode is only read back after it is being set. If it is set in "LIST" mode,
        ' the synth manual says that DIAG:SREB is also sent.
        ' this should not change the GFS object; we'll just readit back and re-set the GFS object
        ' when the T2100 mode status is read back when LS or COMP is read.
        Return SynthSerial.WriteComPort(m_Handle, cmd)
    End Function

    ''' <summary>
    ''' Parses the *IDN? reply. SwRev comes from the field after the third comma, up to the first
    ''' space or lowercase "r". FpgaRev comes from the first dot after that. For "A,B,C,2.10 r1.4"
    ''' this gives SwRev 2.1 and FpgaRev 1.4. The function returns the *IDN? read's error code, and
    ''' TALDAVEX_VALUE_OUT_OF_RANGE when a field does not parse.
    ''' </summary>
    Public Function GetFirmwareRev() As Int32
        Dim resp As String = ""
        Dim cntr As Int32
        Dim errcode As TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES

        errcode = SynthSerial.ReadComPort(m_Handle, "*IDN?", resp)
        Dim commaChar As Int32 = 44
        Dim foundchar As Int32 = 0
        Dim tmpstr As String
        Dim dotChar As Int32
        Dim spaceChar As Int32
        Dim rstart_field2 As Int32
        '' we'll scan the whole string to find the third instance of that character
        '' the rev. number is in the third field
        Dim chartest As Int32       ' integer value of the test char
        Dim maxlen As Int32 = Len(resp)
        ' Leaving this loop by GoTo keeps cntr on the third comma, and ThirdCommaFound depends on
        ' that position.
        For cntr = 1 To maxlen
            chartest = Asc(Mid(resp, cntr, 1))
            If chartest = commaChar Then
                foundchar = foundchar + 1
                If foundchar = 3 Then
                    '' 3rd char was found; this is where the Version definition starts
                    GoTo ThirdCommaFound
                End If
            End If
        Next
        ' if we got here then the number is not found, or some other problem occurred.
        SwRev = 0.0#
        GoTo Done
ThirdCommaFound:
        '' now we'll start looking for the revision number; this is identified by the Vspaces
        '' or a number or certain letters following the dot. 
        '' this could be followed by anything except for the #, but we'll assume it's
        '' a space, The number could be a double digit SW ver. in which case it's fine: 2.10 == 2.1
        '' the first non space character is the start of the field
        cntr = cntr + 1
        rstart_field2 = cntr
        spaceChar = 32       ' ascii char for space
        Dim rChar = 114    'ascii char for "r"
        ' The last character of the reply is never tested, so a revision field that runs to the
        ' end of the string is treated as not found.
        While cntr < maxlen
            chartest = Asc(Mid(resp, cntr, 1))
            If chartest = spaceChar Or chartest = rChar Then
                GoTo RevisionEndFound
            End If
            cntr = cntr + 1
        End While
        ' if we get here then there's something wrong.
        SwRev = 0.0#
        GoTo Done

RevisionEndFound:
        ' next we keep on looking for the number until we reach a dotChar '.' or the end
        '' of the string. if we reach the end of the string,
        ' return an error
        ' the first non space character is the start of the field
        dotChar = 46      ' '.' ascii char
        ' The length is cntr - rstart_field2, so the space or "r" itself is excluded. "2.10" then
        ' parses to 2.1.
        tmpstr = Mid(resp, rstart_field2, (cntr - rstart_field2))
        If Not TALDAVEXSynthCommon.toDouble(tmpstr, SwRev) Then
            Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_VALUE_OUT_OF_RANGE
        End If

FindFpgaDot:
        '' unless we made some mistake, we should hopefully be away of
        ''the common errors
        '' now the rest of the string will hopefully be composed
        ' of one string, followed by a space then our FPGA number.
        chartest = Asc(Mid(resp, cntr, 1))
        If (chartest = dotChar) Then
            ' we found the point; read the next three characters as the FpgaRev
            ' Note that in the future there could be different formats for the Fpga Rev.
            tmpstr = Mid(resp, (cntr - 1), 3)
            If Not TALDAVEXSynthCommon.toDouble(tmpstr, FpgaRev) Then
                Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_VALUE_OUT_OF_RANGE
            End If
            GoTo Done
        End If
        cntr = cntr + 1

        ' If no dot is found, FpgaRev is left unchanged and the function returns 0.
        If cntr < maxlen Then GoTo FindFpgaDot

Done:
        Return errcode
    End Function

    Public Function GetFreqList(ByRef freqlist As String) As Int32
        Dim cmd As String = "sour:list:freq?"
        ' Only this list getter clears its output before the read. The other list getters pass the
        ' caller's string in unchanged.
        freqlist = ""
        Return SynthSerial.ReadComPort(m_Handle, cmd, freqlist)
    End Function
    Public Function GetPowList(ByRef powlist As String) As Int32
        Dim cmd As String = "sour:list:power?"
        Return SynthSerial.ReadComPort(m_Handle, cmd, powlist)
    End Function
    Public Function GetOutpList(ByRef outplist As String) As Int32
        Dim cmd As String = "sour:list:outp?"
        Return SynthSerial.ReadComPort(m_Handle, cmd, outplist)
    End Function
    Public Function GetDwellList(ByRef dwelllist As String) As Int32
        ' added for T2020 homebrew set-up
        Dim cmd As String = "sour:list:dwel?"
        Return SynthSerial.ReadComPort(m_Handle, cmd, dwelllist)
    End Function
    Public Function GetFreqListPoints(ByRef points As Int32) As Int32
        Dim resp As String = ""
        Dim cmd As String = "sour:list:freq:points?"
        Dim errcode As Int32 = SynthSerial.ReadComPort(m_Handle, cmd, resp)
        If errcode = 0 Then
            ' Returns TALDAVEX_VALUE_OUT_OF_RANGE on a failed read or a non-integer reply. A failed
            ' TryParse sets points to 0.
            If Int32.TryParse(resp, points) Then Return 0
        End If
        Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_VALUE_OUT_OF_RANGE
    End Function
    Public Function GetPowListPoints(ByRef points As Int32) As Int32
        Dim resp As String = ""
        Dim cmd As String = "sour:list:pow:points?"
        Dim errcode As Int32 = SynthSerial.ReadComPort(m_Handle, cmd, resp)
        If errcode = 0 Then
            If Int32.TryParse(resp, points) Then Return 0
        End If
        Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_VALUE_OUT_OF_RANGE
    End Function
    Public Function GetOutpListPoints(ByRef points As Int32) As Int32
        Dim resp As String = ""
        Dim cmd As String = "sour:list:outp:points?"
        Dim errcode As Int32 = SynthSerial.ReadComPort(m_Handle, cmd, resp)
        If errcode = 0 Then
            If Int32.TryParse(resp, points) Then Return 0
        End If
        Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_VALUE_OUT_OF_RANGE
    End Function
    Public Function GetDwellListPoints(ByRef points As Int32) As Int32
        Dim resp As String = ""
        ' added for T220 v 2.0 upgrade
        Dim cmd As String = "sour:list:dwell:points?"
        Dim errcode As Int32 = SynthSerial.ReadComPort(m_Handle, cmd, resp)
        If errcode = 0 Then
            If Int32.TryParse(resp, points) Then Return 0
        End If
        Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_VALUE_OUT_OF_RANGE
    End Function
    Public Function GetSeqPoints(ByRef points As Int32) As Int32
        Dim resp As String = ""
        Dim cmd As String = "sour:list:seq:points?"
        Dim errcode As Int32 = SynthSerial.ReadComPort(m_Handle, cmd, resp)
        If errcode = 0 Then
            If Int32.TryParse(resp, points) Then Return 0
        End If
        Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_VALUE_OUT_OF_RANGE
    End Function
    Public Function GetSeqList(ByRef seqlist As String) As Int32
        Dim cmd As String = "sour:list:seq?"
        Return SynthSerial.ReadComPort(m_Handle, cmd, seqlist)
    End Function
    Public Function GetListDirection(ByRef dir As String) As Int32
        '' gets the list sweep direction
        Return SynthSerial.ReadComPort(m_Handle, "SOUR:LIST:DIR?", dir)
    End Function
    Public Function SetListDirection(ByVal dir As String) As Int32
        Dim cmd As String = "SOUR:LIST:DIR " & dir
        Return SynthSerial.WriteComPort(m_Handle, cmd)
    End Function
    Public Function GetListGeneration(ByRef gen As String) As Int32
        Return SynthSerial.ReadComPort(m_Handle, "SOUR:LIST:GEN?", gen)
    End Function
    Public Function SetListGeneration(ByVal gen As String) As Int32
        Dim cmd As String = "SOUR:LIST:GEN " & gen
        Return SynthSerial.WriteComPort(m_Handle, cmd)
    End Function

    Public Function GetListCount(ByRef count As ULong) As Int32

        Return SynthSerial.ReadComPort(m_Handle, "LIST:COUN?", count)

    End Function
    Public Function SetListCount(ByVal count As ULong) As Int32
        Dim cmd As String = "LIST:COUN " & count.ToString()
        Return SynthSerial.WriteComPort(m_Handle, cmd)
    End Function
    Public Function GetCounter(ByRef cnt As UInt32) As Int32
        Dim resp As String = ""
        Dim cmd As String = "DIAG:LISTREV?"
        Dim errcode As Int32 = SynthSerial.ReadComPort(m_Handle, cmd, resp)
        If errcode = 0 Then
            If UInt32.TryParse(resp, cnt) Then Return 0
        End If
        Return TALDAVEXSynthCommon.TALDAVEX_ERROR_CODES.TALDAVEX_VALUE_OUT_OF_RANGE
    End Function
End Class
