' Wraps a VersionInfo so the LatestVersionReceived event can hand it to handlers read-only.
Imports System.ComponentModel

Public Class VersionInfoEventArgs
    Inherits EventArgs

    Private ReadOnly _versionInfo As VersionInfo

    Public ReadOnly Property VersionInfo() As VersionInfo
        Get
            Return _versionInfo
        End Get
    End Property

    ''' <summary>
    ''' The argument is stored as given, and Nothing is not rejected.
    ''' </summary>
    Public Sub New(ByVal versionInfo As VersionInfo)
        _versionInfo = versionInfo
    End Sub
End Class
