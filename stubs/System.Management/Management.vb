' Stand-in for WMI's Win32_SerialPort (System.Management), which Mono does not serve. It lists the
' serial ports found in one folder: $PRIVATO_PORTS, or privato-ports in the temp folder. Each port
' is a tty, or a link to one, named like COM5, with its PNPDeviceID in COM5.pnp beside it. A port
' whose tty is gone (its stand-in was killed) is left out, as Windows drops a pulled USB serial
' port; the others report Status "OK". Only the members PrivaTo calls are here.
Imports System.Collections
Imports System.IO
Imports System.Runtime.InteropServices

Namespace System.Management

    Public Class ManagementClass
        Private ReadOnly m_Path As String

        Public Sub New(ByVal path As String)
            m_Path = path
        End Sub

        Public Shared ReadOnly Property PortFolder() As String
            Get
                Dim folder As String = Environment.GetEnvironmentVariable("PRIVATO_PORTS")
                If String.IsNullOrEmpty(folder) Then folder = Path.Combine(Path.GetTempPath(), "privato-ports")
                Return folder
            End Get
        End Property

        Public Function GetInstances() As ManagementObjectCollection
            Dim ports As New List(Of ManagementObject)
            If m_Path = "Win32_SerialPort" AndAlso Directory.Exists(PortFolder) Then
                Dim pnps() As String = Directory.GetFiles(PortFolder, "*.pnp")
                Array.Sort(pnps)
                For Each pnp As String In pnps
                    Dim port As String = Path.Combine(PortFolder, Path.GetFileNameWithoutExtension(pnp))
                    ' access() follows the link, so a link to a closed pty fails here.
                    If access(port, 0) <> 0 Then Continue For
                    Try
                        Dim obj As New ManagementObject
                        obj.Properties("DeviceID") = Path.GetFileName(port)
                        obj.Properties("PNPDeviceID") = File.ReadAllText(pnp).Trim()
                        obj.Properties("Status") = "OK"
                        ports.Add(obj)
                    Catch ex As IOException
                        ' The port went away while it was being read.
                    End Try
                Next
            End If
            Return New ManagementObjectCollection(ports)
        End Function

        <DllImport("libc")> Private Shared Function access(ByVal path As String, ByVal mode As Integer) As Integer
        End Function
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable

        Private ReadOnly m_Items As List(Of ManagementObject)

        Friend Sub New(ByVal items As List(Of ManagementObject))
            m_Items = items
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Items.GetEnumerator()
        End Function
    End Class

    Public Class ManagementObject
        Friend Properties As New Dictionary(Of String, Object)

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Return Properties(propertyName)
            End Get
        End Property
    End Class

End Namespace
