Public NotInheritable Class ApplicationVersionProvider

#Region "Version Providing"
    Private Shared _fileVersion As String
    Private Shared _informalVersion As String
#End Region

#Region "Version Instances"

    Public Shared ReadOnly Property FileVersion() As String
        Get
            Return _fileVersion
        End Get
    End Property

    Public Shared ReadOnly Property InformalVersion() As String
        Get
            Return _informalVersion
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The shared constructor runs before the first member access, so both properties are filled
    ''' before they are read.
    ''' </summary>
    Shared Sub New()
        'in shared constructor (called only once) update the versions of this application
        UpdateVersion()
    End Sub

    ''' <summary>
    ''' Uses the same format as FileVersion, for any given version.
    ''' </summary>
    Friend Shared Function GetSpecificVersion(ByVal appVersion As Version) As String

        Return GetVersionString(appVersion)
    End Function

    Private Shared Sub UpdateVersion()
        Try
            Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()
            If assembly Is Nothing Then
                'in designer mode Assembly.GetEntryAssembly returns null, but Assembly.GetExecutingAssembly works
                assembly = System.Reflection.Assembly.GetExecutingAssembly()
            End If
            _fileVersion = GetVersionString(assembly.GetName().Version)

            ' The product version is taken directly out of the assembly file, because
            ' AssemblyInformationalVersionAttribute.InformationalVersion returns only the file version without revision number.
            Dim versionInfo As FileVersionInfo
            versionInfo = FileVersionInfo.GetVersionInfo(assembly.Location)
            _informalVersion = versionInfo.ProductVersion

        Catch ex As Exception
            _fileVersion = "Accu-Gold 0.0.0"
            _informalVersion = _fileVersion
        End Try
    End Sub

    Private Shared Function GetVersionString(ByVal appVersion As Version) As String
        Return String.Format("Accu-Gold {0}.{1}.{2}.{3}",
                             appVersion.Major,
                             appVersion.Minor,
                             appVersion.Build,
                             appVersion.Revision)
    End Function

    ''' <summary>
    ''' Reverses GetVersionString by taking the last space-separated token, so the product prefix is
    ''' ignored. A Nothing value throws instead of returning False.
    ''' </summary>
    Public Shared Function TryParse(ByVal value As String,
                                    ByRef appVersion As Version) As Boolean
        ' The last element is the version part
        Return Version.TryParse(value.Trim().Split(" "c).Last(), appVersion)
    End Function

    Private Sub New()
    End Sub

End Class
