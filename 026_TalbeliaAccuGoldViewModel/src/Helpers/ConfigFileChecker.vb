' Checks that the per-user settings file can be opened and reports itself healthy, and replaces it
' otherwise. AssureHealthyConfig first opens the configuration, then asks the shared settings
' holder for its health flag. A configuration error from either step leads to the file named in
' the exception being deleted and the settings being reloaded. Any other exception is only written
' to the console.
Imports System.Configuration
Imports System.IO

Namespace Helpers
Public NotInheritable Class ConfigFileChecker
  ''' <summary>
  ''' Friend and writable, so code in the same assembly can swap the settings holder that
  ''' AccessConfiguration queries.
  ''' </summary>
  Friend Shared NativeSettings As IHoldNativeSettings = New NativeSettings()

  Private Sub New()
  End Sub

  Public Shared Sub AssureHealthyConfig()
    Try
      OpenConfigurationFile()
      AccessConfiguration()
    Catch ex As ConfigurationErrorsException
      FixConfigurationFile(GetConfigurationFileName(ex))
    Catch ex As Exception
      Console.WriteLine("Cannot open config file - Error: {0}", ex)
    End Try
  End Sub

  Private Shared Function OpenConfigurationFile() As System.Configuration.Configuration
    Console.WriteLine("Check if 'user.config' is healthy")
    Return ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.PerUserRoamingAndLocal)
  End Function

  Private Shared Sub AccessConfiguration()
    If Not NativeSettings.ConfigHealthy Then
      Throw New System.Configuration.ConfigurationErrorsException("Error: Config file is not healthy...")
    End If
  End Sub

  Private Shared Sub FixConfigurationFile(ByVal filename As String)
    If File.Exists(filename) Then
      DeleteConfigurationFile(filename)
      CreateDefaultConfiguration()
    End If
  End Sub

  Private Shared Function GetConfigurationFileName(ByVal ex As System.Configuration.ConfigurationErrorsException) As String
    Console.WriteLine("Cannot open config file - Error: {0}", ex)
    Return ex.Filename
  End Function

  Private Shared Sub DeleteConfigurationFile(ByVal filename As String)
    Console.WriteLine("Config file '{0}' content:\n{1}", filename, File.ReadAllText(filename))
    File.Delete(filename)
    Console.WriteLine("Config file deleted")
  End Sub

  Private Shared Sub CreateDefaultConfiguration()
    ' Upgrade runs before Reload, so values from a previous settings version are carried over
    ' before the settings are read again.
    My.MySettings.Default.Upgrade()
    My.MySettings.Default.Reload()
  End Sub
End Class
End Namespace
