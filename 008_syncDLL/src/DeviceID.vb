Imports System
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Reads the device identifier from the kernel through CoreDll's KernelIoControl and renders it as
''' text. s_GetDeviceID calls the control code in a loop and enlarges the buffer when the kernel
''' reports it too small. It then reads four offset/size fields from the returned structure and
''' hex-encodes the preset ID and the platform ID, joined by a dash. getDeviceID is the public entry
''' point: it appends "MK" and turns any failure into "FEHLER".
''' </summary>
Public Class DeviceID

    Private Declare Function KernelIoControl Lib "CoreDll.dll" ( _
     ByVal dwIoControlCode As Integer, _
     ByVal lpInBuf As IntPtr, _
     ByVal nInBufSize As Integer, _
     ByVal lpOutBuf As Byte(), _
     ByVal nOutBufSize As Integer, _
     ByRef lpBytesReturned As Integer) As Boolean

    Private Const ERROR_NOT_SUPPORTED As Integer = 50
    Private Const ERROR_INSUFFICIENT_BUFFER As Integer = 122

    '#define CTL_CODE( DeviceType, Function, Method, Access ) ( \ 
    '((DeviceType) << 16) | ((Access) << 14) | ((Function) << 2) | (Method) 
    '#define METHOD_BUFFERED 0 
    Private Shared METHOD_BUFFERED As Integer = 0


    '#define FILE_ANY_ACCESS 0 
    Private Shared FILE_ANY_ACCESS As Integer = 0

    '#define FILE_DEVICE_HAL 0x00000101 
    Private Shared FILE_DEVICE_HAL As Integer = &H101

    ''' <summary>
    ''' Built with the CTL_CODE layout shown above: (&amp;H101 &lt;&lt; 16) Or (0 &lt;&lt; 14) Or
    ''' (21 &lt;&lt; 2) Or 0 gives &amp;H01010054.
    ''' </summary>
    Private Shared IOCTL_HAL_GET_DEVICEID As Integer = ((FILE_DEVICE_HAL) << 16) Or ((FILE_ANY_ACCESS) << 14) Or ((21) << 2) Or (METHOD_BUFFERED)

    Private Shared Function s_GetDeviceID() As String
        Dim buffer(19) As Byte       ' buufer to contain DEVICE_ID structure
        Dim retries As Boolean = False
        Dim bufferSize As Integer = buffer.Length
        ' The first Int32 of the buffer tells the kernel how much room it has, here 20 bytes.
        BitConverter.GetBytes(bufferSize).CopyTo(buffer, 0)
        Dim bytesReturned As Integer = 0

        ' Loops until a call succeeds; every failure either throws or enlarges the buffer and
        ' tries again.
        While Not retries
            ' retrieve the device ID (with error handlng)
            If Not KernelIoControl( _
             IOCTL_HAL_GET_DEVICEID, _
             IntPtr.Zero, _
             0, _
             buffer, _
             bufferSize, _
             bytesReturned _
            ) Then
                Dim error_code As Integer = Marshal.GetLastWin32Error()
                Select Case error_code
                    Case ERROR_NOT_SUPPORTED
                        Throw New NotSupportedException( _
                         "IOCTL_HAL_GET_DEVICEID is not supported on this device", _
                         New System.ComponentModel.Win32Exception(error_code) _
                        )
                    Case ERROR_INSUFFICIENT_BUFFER
                        ' expand the buffer based on known sizes
                        bufferSize = BitConverter.ToInt32(buffer, 0)
                        buffer = New Byte(bufferSize) {}
                        BitConverter.GetBytes(bufferSize).CopyTo(buffer, 0)
                    Case Else
                        Throw New System.ComponentModel.Win32Exception(error_code, "Unexpected error")
                End Select
            Else
                retries = True
            End If
        End While
        ' Access the interesting data in the returned SDEVICE_ID structure
        Dim dwPresetIDOffset As Integer = BitConverter.ToInt32(buffer, 4)
        Dim dwPresetIDsize As Integer = BitConverter.ToInt32(buffer, 8)
        Dim dwPlatformIDOffset As Integer = BitConverter.ToInt32(buffer, 12)
        Dim dwPlatformIDsize As Integer = BitConverter.ToInt32(buffer, 16)

        ' Convert the DeviceID byte array to hex format
        Dim sb As New StringBuilder
        ' Offsets count from the start of the buffer, so the ID bytes are read in place. For
        ' example, offset 20 and size 2 with bytes &H0A, &HFF append "0AFF".
        For x As Integer = dwPresetIDOffset To (dwPresetIDOffset + dwPresetIDsize) - 1
            ' HEX conversion, with leading '0'
            sb.Append(String.Format("{0:X2}", buffer(x)))
        Next

        sb.Append("-")
        For x As Integer = dwPlatformIDOffset To (dwPlatformIDOffset + dwPlatformIDsize) - 1
            ' HEX conversion, with leading '0'
            sb.Append(String.Format("{0:X2}", buffer(x)))
        Next

        Return sb.ToString
    End Function

    Public Function getDeviceID() As String
        Try
            Return s_GetDeviceID & "MK"
        Catch
            Return "FEHLER"
        End Try

    End Function

End Class
