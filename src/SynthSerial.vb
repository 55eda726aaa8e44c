Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports PrivaTo.TALDAVEXSynthCommon

Module SynthSerial
    ''' <summary>
    ''' When True, oWrite must already be open; the logging lines write to it without checking
    ''' for Nothing.
    ''' </summary>
    Public USELOGFILE As Boolean = False
    Public oWrite As StreamWriter
    Public PortStr As String
    Public CurrComPort As IntPtr
    Public PORTNUM As Byte = 1
    Public LogDebug As Boolean = False

    ''' <summary>
    ''' Code page 1252 maps each character to exactly one byte, so byte counts and string
    ''' indexes line up in the read and write routines.
    ''' </summary>
    Private oEnc As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)

    Public Const LIST_MAX_LENGTH As Integer = 24600
    Public Const SEQ_MAX_LENGTH As Integer = 61440

    <StructLayout(LayoutKind.Sequential)>
    Structure COMMTIMEOUTS
        Dim ReadIntervalTimeout As Integer
        Dim ReadTotalTimeoutMultiplier As Integer
        Dim ReadTotalTimeoutConstant As Integer
        Dim WriteTotalTimeoutMultiplier As Integer
        Dim WriteTotalTimeoutConstant As Integer
    End Structure

    Public Const GENERIC_READ As Integer = &H80000000
    Public Const GENERIC_WRITE As Integer = &H40000000
    Public Const OPEN_EXISTING As Integer = 3
    Public Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
    Public Const FILE_FLAG_NO_BUFFERING As Integer = &H20000000
    Public Const NOPARITY As Integer = 0
    Public Const ONESTOPBIT As Integer = 0


    ' ******************************** Global Declaration ******************************************

    'Call to create a new file or open a file
    Declare Auto Function CreateFile Lib "kernel32.dll" (ByVal lpFileName As String, ByVal dwDesiredAccess As Int32, ByVal dwShareMode As Int32, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Int32, ByVal dwFlagsAndAttributes As Int32, ByVal hTemplateFile As IntPtr) As IntPtr

    'Call to write a file to the serial port
    Declare Auto Function WriteFile Lib "kernel32.dll" (ByVal hFile As IntPtr, ByVal lpBuffer() As Byte, ByVal nNumberOfBytesToWrite As Int32, ByRef lpNumberOfBytesWritten As Int32, ByVal lpOverlapped As IntPtr) As Boolean

    'Call to read a file to the serial port
    Declare Auto Function ReadFile Lib "kernel32.dll" (ByVal hFile As IntPtr, ByVal lpBuffer() As Byte, ByVal nNumberOfBytesToRead As Int32, ByRef lpNumberOfBytesRead As Int32, ByVal lpOverlapped As IntPtr) As Boolean

    'Call to get the timeout field to check the timeout condition
    Declare Auto Function GetCommTimeouts Lib "kernel32.dll" (ByVal hFile As IntPtr, ByRef lpCommTimeouts As COMMTIMEOUTS) As Boolean

    'Call to set the timeout field for the serial port
    Declare Auto Function SetCommTimeouts Lib "kernel32.dll" (ByVal hFile As IntPtr, ByRef lpCommTimeouts As COMMTIMEOUTS) As Boolean

    'Call CloseHandle to close the serial port to release to system resource
    Declare Auto Function CloseHandle Lib "kernel32.dll" (ByVal hObject As IntPtr) As Boolean


    ' ******************************** Function Definition ******************************************

    '##############################################################################################
    'Name : OpenComPort
    'Purpose : OpenComPort function will create and open the serial port and set the
    '   timeout setting of the port.
    'Parameter: handle ( out handle of the created port )
    '               2 - return value
    '##############################################################################################
    Function OpenComPort(ByVal PortStr As String, ByRef handle As IntPtr) As TALDAVEX_ERROR_CODES

        Dim err As Integer
        Dim Timeout As COMMTIMEOUTS
        Dim success As Boolean
        'Check if the port number is passed

        If PortStr Is Nothing Then
            If USELOGFILE Then oWrite.WriteLine("Null com port# passed")
            Return TALDAVEX_ERROR_CODES.TALDAVEX_BAD_CASE
        End If

        'Create a port and open it

        Console.WriteLine("Accessing the port" & PortStr)
        ' The \\.\ device prefix lets CreateFile open ports above COM9, which the plain name
        ' does not reach.
        PortStr = "\\.\" + PortStr

        ' Share mode 0 opens the port exclusively, so a second open fails while this handle is
        ' held.
        handle = CreateFile(PortStr, GENERIC_READ Or GENERIC_WRITE, 0, Nothing, OPEN_EXISTING, (FILE_ATTRIBUTE_NORMAL Or FILE_FLAG_NO_BUFFERING), Nothing)
        ' CreateFile reports failure as INVALID_HANDLE_VALUE (-1), so both that value and zero
        ' are rejected.
        If (handle = 0 Or handle.ToInt32() = -1) Then
            err = Marshal.GetLastWin32Error()
            If USELOGFILE Then oWrite.WriteLine("CreateFile failed, err=" & CStr(err))
            Return TALDAVEX_ERROR_CODES.TALDAVEX_OPEN_DEVICE_FAILED
        End If

        'Set the time-out setting for the port

        Dim success1 As Boolean = GetCommTimeouts(handle, Timeout)
        If Not (success1) Then
            CloseHandle(handle)
            Return TALDAVEX_ERROR_CODES.TALDAVEX_GET_DEVICE_SETTING_FAILED
        End If

        'Timeout parameters control timeout on writes and reads. These values set the timeouts
        '   in mill-seconds to be such that if the total number of characters is not recv'd by
        '   then, the time-out condition is satisfied. We may need to play around with these
        '   values in order to get the behavior desired by your application.
        Timeout.ReadIntervalTimeout = 20       ' in milliseconds
        ' Read total timeout = multiplier × bytes requested + constant. For a 256-byte read
        ' that is 200 × 256 + 60 = 51260 ms with no reply. For a LIST:SEQ? read it is 200 ×
        ' 61440 + 60 ms.
        Timeout.ReadTotalTimeoutConstant = 60
        ' Once the first byte arrives, a 20 ms gap between bytes ends the read. A finished
        ' reply therefore returns well before the total timeout.
        Timeout.ReadTotalTimeoutMultiplier = 200
        ' Zero for both write values means writes have no total timeout.
        Timeout.WriteTotalTimeoutConstant = 0
        Timeout.WriteTotalTimeoutMultiplier = 0
        success = SetCommTimeouts(handle, Timeout)
        If Not (success) Then
            CloseHandle(handle)
            Return TALDAVEX_ERROR_CODES.TALDAVEX_SET_DEVICE_SETTING_FAILED
        End If
        OpenComPort = TALDAVEX_ERROR_CODES.TALDAVEX_OK
    End Function

    '##############################################################################################
    'Name : WriteComPort
    'Purpose : Write a string of characters to the port. The text in WriteStr is sent
    '   between two line breaks and the number of bytes written is checked.
    'Parameter:
    '   1 - handle
    '   2 - text to send
    '##############################################################################################
    Function WriteComPort(ByRef handle As IntPtr, ByVal WriteStr As String) As TALDAVEX_ERROR_CODES
        Dim WriteBuf() As Byte
        Dim BytesWritten As Integer
        Dim winsuccess As Integer = -1
        Dim str As String = "" ' Build up a string to send to the port and accomodate any ending sequence

        str = Environment.NewLine + WriteStr + Environment.NewLine

        If (USELOGFILE) Then oWrite.WriteLine("WriteComPort, " + str)
        WriteBuf = oEnc.GetBytes(str)
        ' CInt of a Boolean gives -1 for True and 0 for False, so only 0 means WriteFile
        ' failed.
        winsuccess = CInt(
            WriteFile(handle, WriteBuf, WriteBuf.Length, BytesWritten, Nothing)
            )
        ' A short write counts as a failure even when WriteFile succeeded.
        If (winsuccess = 0 Or BytesWritten <> WriteBuf.Length) Then
            If (USELOGFILE) Then oWrite.WriteLine("WriteComPort failed, " + str)
            Return TALDAVEX_ERROR_CODES.TALDAVEX_FAILED_TO_WRITE_DEVICE
        End If
        Return TALDAVEX_ERROR_CODES.TALDAVEX_OK
    End Function

    '##############################################################################################
    'Name : ReadComPort
    'Purpose : Send the query in ReadStr and place the answer in RdData. This
    '   function will block and return when the read buffer is filled or the
    '   time out condition is met.
    'Parameter:
    '   1 - handle
    '   2 - query to send
    '   3 - answer read back
    '##############################################################################################
    Function ReadComPort(ByRef handle As IntPtr, ByVal ReadStr As String, ByRef RdData As String) As TALDAVEX_ERROR_CODES

        Dim WriteBuf() As Byte
        Dim BytesWritten, BytesRead As Integer
        Dim winsuccess As Integer = -1
        Dim str As String = "" ' Build up a string to send to the port and accomodate any ending sequence
        Dim idx As Integer
        Dim rdbuff() As Byte
        Dim maxLen As Integer = 256

        ' The match is a case-insensitive substring test, and LIST:SEQ? is checked first. Any
        ' other query gets 256 bytes, and reply bytes beyond the buffer stay unread by this
        ' call.
        If (ReadStr.ToUpper().Contains("LIST:SEQ?")) Then
            maxLen = SEQ_MAX_LENGTH
        ElseIf (ReadStr.ToUpper.Contains("LIST:FREQ?") Or ReadStr.ToUpper.Contains("LIST:POWER?") Or ReadStr.ToUpper.Contains("LIST:OUTP?") Or ReadStr.ToUpper.Contains("LIST:DWEL?")) Then
            maxLen = LIST_MAX_LENGTH
        End If

        ReDim rdbuff(maxLen - 1)

        ' The query is framed by CR LF on both sides, the same as in WriteComPort.
        str = Environment.NewLine + ReadStr + Environment.NewLine

        If (USELOGFILE) Then oWrite.WriteLine("ReadComPort, " + str)
        WriteBuf = oEnc.GetBytes(str)
        winsuccess = CInt(
            WriteFile(handle, WriteBuf, WriteBuf.Length, BytesWritten, Nothing)
            )
        If (winsuccess = 0 Or BytesWritten <> WriteBuf.Length) Then
            Console.WriteLine("ReadComPort write failed, " & str & ",Success=" & CStr(winsuccess) & "buff length=" & CStr(WriteBuf.Length) & "BytesWritten=" & CStr(BytesWritten))
            Return TALDAVEX_ERROR_CODES.TALDAVEX_FAILED_TO_WRITE_DEVICE
        End If
        Array.Clear(rdbuff, 0, rdbuff.Length)
        winsuccess = CInt(
            ReadFile(handle, rdbuff, rdbuff.Length, BytesRead, Nothing)
            )
        ' Zero bytes read means the timeout ran out with no reply, and this is reported as a
        ' read failure.
        If (winsuccess = 0 Or BytesRead = 0) Then
            If (USELOGFILE) Then oWrite.WriteLine("ReadComPort read failed, " & str & ",Success=" & CStr(winsuccess) & "buff length=" & CStr(rdbuff.Length) & "BytesRead=" & CStr(BytesRead))
            Return TALDAVEX_ERROR_CODES.TALDAVEX_FAILED_TO_READ_DEVICE
        End If
        ' The whole buffer is decoded, zero padding included. The loop below stops at
        ' BytesRead, so that padding never reaches RdData.
        RdData = oEnc.GetString(rdbuff)

        ' Keep only the first answer, some instruments send two answers back '\r\n;'
        idx = 0
        ' With no CR or LF the result holds all BytesRead characters. A reply that starts with
        ' CR or LF gives an empty string.
        While idx < BytesRead
            If RdData.Chars(idx) = ControlChars.Cr Or RdData.Chars(idx) = ControlChars.Lf Then Exit While ' Kill after the first CR or LINEFEED
            idx += 1
        End While
        RdData = RdData.Substring(0, idx)
        If (USELOGFILE) Then oWrite.WriteLine("ReadComPort back, RdData=" + RdData)
        Return TALDAVEX_ERROR_CODES.TALDAVEX_OK
    End Function

    '##############################################################################################
    'Name : CloseComPort
    'Purpose : Close the port.
    'Parameter : 1 - handle
    '##############################################################################################
    Function CloseComPort(ByVal handle As IntPtr) As TALDAVEX_ERROR_CODES
        ' handle is passed by value, so the caller's copy still holds the closed value and
        ' must not be used again.
        Dim success As Boolean
        success = CloseHandle(handle)
        If (success) Then
            CloseComPort = TALDAVEX_ERROR_CODES.TALDAVEX_OK
        Else
            CloseComPort = TALDAVEX_ERROR_CODES.TALDAVEX_CLOSE_DEVICE_FAILED
        End If
    End Function
End Module
