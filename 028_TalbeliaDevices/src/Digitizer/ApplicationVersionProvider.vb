' Works out two version strings for the running program once, when the class is first used, and
' keeps them in shared fields. The assembly is the entry assembly, or the executing assembly when
' there is no entry assembly. FileVersion is the assembly version written as a fixed prefix
' followed by four dotted parts. InformalVersion is the product version from that assembly file's
' version resource. If anything fails, both fall back to a zero version string, and TryParse reads
' a version back from the last space-separated token of such a string.
Imports System.Reflection

Namespace Digitizer

    Public NotInheritable Class ApplicationVersionProvider

        Private Shared _fileVersion As String
        Private Shared _informalVersion As String

        Public Shared ReadOnly Property FileVersion As String
            Get
                Return _fileVersion
            End Get
        End Property

        Public Shared ReadOnly Property InformalVersion As String
            Get
                Return _informalVersion
            End Get
        End Property

        ''' <summary>
        ''' Runs once, before the first member access, so both properties are filled before anyone
        ''' reads them.
        ''' </summary>
        Shared Sub New()
            UpdateVersion()
        End Sub

        Friend Shared Function GetSpecificVersion(appVersion As Version) As String
            Return GetVersionString(appVersion)
        End Function

        Private Shared Sub UpdateVersion()
            Try

                Dim assembly As Assembly = Assembly.GetEntryAssembly()
                If assembly Is Nothing Then
                    assembly = Assembly.GetExecutingAssembly()
                End If

                _fileVersion = GetVersionString(assembly.GetName.Version)

                Dim versionInfo As FileVersionInfo =
                         FileVersionInfo.GetVersionInfo(assembly.Location)

                _informalVersion = versionInfo.ProductVersion

            Catch ex As Exception
                ' Any failure, such as an assembly with no file location, sets both values to the
                ' same zero version string.
                _fileVersion = "Accu-Gold 0.0.0"
                _informalVersion = _fileVersion
            End Try
        End Sub

        Private Shared Function GetVersionString(appVersion As Version) As String
            Return String.Format("Accu-Gold {0}.{1}.{2}.{3}",
                                 appVersion.Major,
                                 appVersion.Minor,
                                 appVersion.Build,
                                 appVersion.Revision)
        End Function

        Public Shared Function TryParse(value As String, ByRef appVersion As Version) As Boolean
            Return Version.TryParse(value.Trim().Split(" ").Last(), appVersion)
        End Function

        ''' <summary>
        ''' The private constructor keeps the class from being instantiated, since every member is
        ''' shared.
        ''' </summary>
        Private Sub New()
        End Sub

    End Class
End Namespace
