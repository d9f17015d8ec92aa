''' <summary>
''' Reports whether the operating system is Windows Embedded by testing its full name for two
''' substrings; the private constructor leaves the shared property as the only entry point.
''' </summary>
Public Class WindowsVersion
    Private Sub New()
    End Sub

    Public Shared ReadOnly Property IsWindowsEmbeddedStandard As Boolean
        Get
            ' Only "Embedded" and "Windows" are tested, so any OS name containing both returns
            ' True; Contains is case-sensitive.
            If IsEmbedded() And IsWindows() Then
                Return True
            End If

            Return False
        End Get
    End Property

    Private Shared Function IsEmbedded() As Boolean
        Return My.Computer.Info.OSFullName.Contains("Embedded")
    End Function

    Private Shared Function IsWindows() As Boolean
        Return My.Computer.Info.OSFullName.Contains("Windows")
    End Function

End Class
