Imports System.Globalization

Friend Module TALDAVEXSynthCommon

    Public Enum SynthType As Integer

        TALDAVEX_Synth_INVALID = 0

        TALDAVEX_SynthT2240 = 1

        TALDAVEX_SynthT2220 = 2

        TALDAVEX_SynthT2100 = 3

        TALDAVEX_SynthT2270 = 4

    End Enum

    Public Structure SYNTH
        Public COMID As String
        Public Model As String
        Public Serial As String
        Public Type As SynthType
        Public State As Boolean
        Public SynthObj As SynthClass
    End Structure

    ''' <summary>
    ''' VB array bounds are inclusive, so this holds 129 slots, indices 0 to 128.
    ''' </summary>
    Public SynthList(128) As SYNTH

    Public NumSynthList As Integer

    ''' <summary>
    ''' SYNTH is a structure, so assigning a list entry here copies its fields. Later edits to
    ''' CurrSynth.State do not reach SynthList, though SynthObj still refers to the same object.
    ''' </summary>
    Public CurrSynth As SYNTH

    Public FreqListObj As FreqList

    Public Enum TALDAVEX_Sweep_Mode_Enum As Integer
        TALDAVEX_Sweep_Mode_Unspecified = 0
        TALDAVEX_Sweep_Mode_FIX = 1
        ''' <summary>
        ''' FIX and CW share the value 1, so they are interchangeable when compared or passed.
        ''' </summary>
        TALDAVEX_Sweep_Mode_CW = 1
        TALDAVEX_Sweep_Mode_SWEEP = 2
        TALDAVEX_Sweep_Mode_FreqList = 3
        TALDAVEX_Sweep_Mode_PowList = 4
    End Enum

    ''' <summary>
    ''' The modes SetPowerSweepMode and SetFreqSweepMode take, with their values: 1 CW, 2 sweep,
    ''' 4 power list and 3 frequency list.
    ''' </summary>
    Public Enum PowSweepMode As Integer
        CW = TALDAVEX_Sweep_Mode_Enum.TALDAVEX_Sweep_Mode_CW
        Sweep = TALDAVEX_Sweep_Mode_Enum.TALDAVEX_Sweep_Mode_SWEEP
        List = TALDAVEX_Sweep_Mode_Enum.TALDAVEX_Sweep_Mode_PowList
    End Enum

    ''' <summary>
    ''' Matches PowSweepMode for CW (1) and Sweep (2), but List maps to the frequency-list value 3
    ''' instead of 4.
    ''' </summary>
    Public Enum FreqSweepMode As Integer
        CW = TALDAVEX_Sweep_Mode_Enum.TALDAVEX_Sweep_Mode_CW
        Sweep = TALDAVEX_Sweep_Mode_Enum.TALDAVEX_Sweep_Mode_SWEEP
        List = TALDAVEX_Sweep_Mode_Enum.TALDAVEX_Sweep_Mode_FreqList
    End Enum

    ''' <summary>
    ''' Zero means success; failures use both negative and positive codes, so a caller must test for
    ''' a nonzero value, not for a negative one.
    ''' </summary>
    Public Enum TALDAVEX_ERROR_CODES As Integer
        TALDAVEX_GOT_ERR_MSG = -34
        TALDAVEX_VALUE_OUT_OF_RANGE = -33
        TALDAVEX_BAD_CASE = -32
        TALDAVEX_NO_MORE_ITEMS = -31
        TALDAVEX_WINDOWS_SEMAPHORE_ERR = -30
        TALDAVEX_ERR_DEVICE_NAME_NOT_SET = -29
        TALDAVEX_ERR_BAD_FORMAT = -28
        TALDAVEX_SRQ_DETECTED = -27
        TALDAVEX_ERR_IDN_TOO_LONG = -26
        TALDAVEX_REV_NUM_TOO_LONG = -25
        TALDAVEX_ERR_IDN_STR_BAD_FMT = -24
        TALDAVEX_ERR_INPUT_TOO_LONG = -23
        TALDAVEX_ERR_SHARING = -22
        TALDAVEX_ERR_BUSY = -21
        TALDAVEX_ERR_PERMISSIONS = -20
        TALDAVEX_COMMAND_STRING_TOO_LONG = -19
        TALDAVEX_NAK = -18
        TALDAVEX_SET_REMOTE_BEFORE_ACCESSING = -17
        TALDAVEX_READ_ALIGNMENT_ERROR = -16
        TALDAVEX_UNRECOGNIZED_SYNTH_TYPE = -15
        TALDAVEX_DESCRIPTION_TOO_LONG = -14
        TALDAVEX_SERIAL_NUMBER_TOO_LONG = -13
        TALDAVEX_BAD_RFOUT_CONN = -12
        TALDAVEX_READ_TIMEOUT = -11
        TALDAVEX_FREQUENCY_ROUNDOFF = -10
        TALDAVEX_BAD_POINTER = -9
        TALDAVEX_BAD_UNIT_NUMBER = -8
        TALDAVEX_INTERNAL_SETUP_ERROR = -7
        TALDAVEX_ALREADY_OPEN = -6
        TALDAVEX_NO_LONGER_VALID = -5
        TALDAVEX_OUT_OF_MEMORY = -4
        TALDAVEX_POWER_OUT_OF_RANGE = -3
        TALDAVEX_FREQUENCY_OUT_OF_RANGE = -2
        TALDAVEX_UNMAPPED_ERROR_CODE = -1
        TALDAVEX_OK = 0
        TALDAVEX_INVALID_HANDLE = 1
        TALDAVEX_DEVICE_NOT_FOUND = 2
        TALDAVEX_DEVICE_NOT_OPENED = 3
        TALDAVEX_IO_ERROR = 4
        TALDAVEX_INSUFFICIENT_RESOURCES = 5
        TALDAVEX_INVALID_PARAMETER = 6
        TALDAVEX_INVALID_BAUD_RATE = 7
        TALDAVEX_DEVICE_NOT_OPENED_FOR_ERASE = 8
        TALDAVEX_DEVICE_NOT_OPENED_FOR_WRITE = 9
        TALDAVEX_FAILED_TO_WRITE_DEVICE = 10
        TALDAVEX_EEPROM_READ_FAILED = 11
        TALDAVEX_EEPROM_WRITE_FAILED = 12
        TALDAVEX_EEPROM_ERASE_FAILED = 13
        TALDAVEX_EEPROM_NOT_PRESENT = 14
        TALDAVEX_EEPROM_NOT_PROGRAMMED = 15
        TALDAVEX_INVALID_ARGS = 16
        TALDAVEX_NOT_SUPPORTED = 17
        TALDAVEX_OTHER_ERROR = 18
        TALDAVEX_OPEN_DEVICE_FAILED = 19
        TALDAVEX_GET_DEVICE_SETTING_FAILED = 20
        TALDAVEX_SET_DEVICE_SETTING_FAILED = 21
        TALDAVEX_FAILED_TO_READ_DEVICE = 22
        TALDAVEX_CLOSE_DEVICE_FAILED = 23
        TALDAVEX_NO_FREQ_LIST_CONFIGURED = 24
        TALDAVEX_INVALID_LIST_CONFIGURED = 25
    End Enum

    ''' <summary>
    ''' Parses with a fresh NumberFormatInfo whose decimal separator is ".", so "1.5" gives 1.5
    ''' under any culture. On any exception it returns False, and valDbl keeps its earlier value
    ''' because the assignment never runs.
    ''' </summary>
    Public Function toDouble(ByVal valStr As String, ByRef valDbl As Double) As Boolean
        Dim providerD As New System.Globalization.NumberFormatInfo()
        providerD.NumberDecimalSeparator = "."

        Try
            valDbl = Double.Parse(valStr, providerD)
        Catch ex As FormatException
            Return False
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Function dblToUnit(ByVal val As Double) As String

        Dim strVal As String = val.ToString
        Dim retStr As String = ""

        Dim dlg_provider As NumberFormatInfo = System.Globalization.CultureInfo.CurrentCulture.NumberFormat

        If strVal <> "" Then
            retStr = strVal.Replace(dlg_provider.NumberDecimalSeparator, ".")
        End If

        Return retStr
    End Function

    Public Function Get_Double_From_String(ByRef atom_string As String, _
                   ByRef DblVal As Double, _
                   Optional ByVal MinValue As Double = 0, _
                   Optional ByVal MaxValue As Double = 0) As Boolean

        Dim val As Double
        Dim AtomOK As Boolean = True

        ' Range checking is on only when a bound is nonzero. Leaving both at 0 accepts any value,
        ' so a 0..0 range cannot be requested.
        Dim MinMaxChk As Boolean = (MinValue <> 0) Or (MaxValue <> 0)

        Try
            val = CDbl(atom_string)
        Catch
            AtomOK = False
        End Try

        ' With MinValue 0 and MaxValue 10, "12" fails here and DblVal is left unchanged.
        AtomOK = AtomOK And ((Not MinMaxChk) Or (val >= MinValue And _
                              val <= MaxValue))

        If AtomOK Then
            DblVal = val
        End If

        Get_Double_From_String = AtomOK

    End Function

    Public Function Get_UInt_From_String(ByRef atom_string As String, _
           ByRef val As UInt32, _
           Optional ByVal MinValue As UInt32 = 0, _
           Optional ByVal MaxValue As UInt32 = 0) As Boolean

        Dim uval As UInt32
        Dim AtomOK As Boolean = True

        Dim MinMaxChk As Boolean = (MinValue <> 0) Or (MaxValue <> 0)

        Try
            ' CUInt on a string rounds fractions to the nearest even value, so "2.5" gives 2. "-1"
            ' throws an overflow, which is caught and turns into False.
            uval = CUInt(atom_string)
        Catch
            AtomOK = False
        End Try

        ' The same rule applies as in Get_Double_From_String: with both bounds 0, any UInt32 value
        ' passes.
        AtomOK = AtomOK And ((Not MinMaxChk) Or (uval >= MinValue And _
                              uval <= MaxValue))

        If AtomOK Then
            val = uval
        End If

        Get_UInt_From_String = AtomOK

    End Function

End Module
