' Holds fixed resource folder paths under the machine-wide application data folder. The two
' profile folders are built from YukonResourcesPath, so that field must stay declared first.
Imports System.IO

Namespace ViewModels.Helpers
    Public Class ResourcesPathHelper
        Public Shared ReadOnly YukonResourcesPath As String =
            Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Talbelia", "Accu-Gold 3", "YukonResources")

        Public Shared ReadOnly ManualProfilePath As String =
            Path.Combine(YukonResourcesPath, "ManualProfiles")

        Public Shared ReadOnly ProfileLibraryPath As String =
            Path.Combine(YukonResourcesPath, "LibraryProfiles")
    End Class
End Namespace
