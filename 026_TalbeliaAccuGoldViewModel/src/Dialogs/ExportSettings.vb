' Holds export choices and persists them in application settings as one boolean and two enum
' names. GetLastSettings loads them, or returns defaults in design mode. Save writes them back.
' Action is neither saved nor loaded, so a loaded instance keeps its default value Cancel.
Imports GalaSoft.MvvmLight

Namespace Dialogs

Public Enum ExportSubset
    Profile
    AllWithResults
    AllPossible
End Enum

Public Enum ExportFormatting
    CurrentSystemSetting
    International
End Enum

Public Enum ExportAction
    CopyToClipboard
    WriteToCsv
    Cancel
End Enum

Public Class ExportSettings

    Public Property IncludeHeader As Boolean = True
    Public Property ExportSubset As ExportSubset = Dialogs.ExportSubset.Profile
    Public Property ExportFormat As ExportFormatting = ExportFormatting.CurrentSystemSetting
    Public Property Action As ExportAction = ExportAction.Cancel

    Public Shared Function GetLastSettings() As ExportSettings

        ' In design mode, defaults are returned without touching the application settings.
        If (ViewModelBase.IsInDesignModeStatic) Then
            Return New ExportSettings()
        End If

        Return GetFromSettings()

    End Function

    Private Shared Function GetFromSettings() As ExportSettings

        ' Enum.Parse is case-sensitive and throws on a name that is not in the enum; Save stores
        ' ToString names, so values round-trip, for example "AllPossible" back to
        ' ExportSubset.AllPossible.
        Return New ExportSettings() With {.IncludeHeader = My.Settings.ExportIncludeHeader, _
                                          .ExportSubset = CType(System.Enum.Parse(GetType(ExportSubset), My.Settings.ExportSubset), ExportSubset), _
                                          .ExportFormat = CType(System.Enum.Parse(GetType(ExportFormatting), My.Settings.ExportFormatting), ExportFormatting)}

    End Function

    Public Sub Save()

        My.Settings.ExportIncludeHeader = IncludeHeader
        My.Settings.ExportSubset = ExportSubset.ToString()
        My.Settings.ExportFormatting = ExportFormat.ToString()
        ' Without this call, the assigned values would stay in memory only and would not be
        ' persisted to the settings store.
        My.Settings.Save()

    End Sub

End Class

End Namespace
