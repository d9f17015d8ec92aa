Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports Obdedex.LogWrapper

''' <summary>
''' The password is the volume serial number of the system drive, as eight hex digits. Where the
''' system gives none (no Windows volume API), the password is empty.
''' </summary>
Public Class WindowsDriveSerialPasswordStore
    Implements IAmAPasswordStore

    Private Shared ReadOnly Log As New Logger(GetType(WindowsDriveSerialPasswordStore))

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function GetVolumeInformation(rootPathName As String, volumeNameBuffer As StringBuilder, volumeNameSize As Integer,
                                                 ByRef volumeSerialNumber As UInteger, ByRef maximumComponentLength As UInteger,
                                                 ByRef fileSystemFlags As UInteger, fileSystemNameBuffer As StringBuilder, nFileSystemNameSize As Integer) As Boolean
    End Function

    Public Function GetPassword() As String Implements IAmAPasswordStore.GetPassword
        Try
            ' For example, a system directory of C:\Windows\System32 gives the root C:\, the
            ' volume whose serial is read.
            Dim root = Path.GetPathRoot(Environment.SystemDirectory)
            Dim serial As UInteger
            ' Nothing buffers of size 0 ask only for the serial; the literal zeros passed ByRef go
            ' to temporaries that are thrown away.
            If GetVolumeInformation(root, Nothing, 0, serial, 0, 0, Nothing, 0) Then
                ' X8 pads to eight upper-case hex digits: serial 255 gives 000000FF.
                Return serial.ToString("X8", Globalization.CultureInfo.InvariantCulture)
            End If
        Catch ex As DllNotFoundException
            ' A missing kernel32 or entry point, as off Windows, is logged and ends in the empty
            ' password below.
            Log.Log(LogLevel.Warning, "No drive serial on this system.", ex)
        Catch ex As EntryPointNotFoundException
            Log.Log(LogLevel.Warning, "No drive serial on this system.", ex)
        Catch ex As ArgumentException
            Log.Log(LogLevel.Warning, "No system drive on this system.", ex)
        End Try
        ' Reached also when the call returns False; exceptions other than the three caught ones
        ' propagate.
        Return String.Empty
    End Function
End Class
