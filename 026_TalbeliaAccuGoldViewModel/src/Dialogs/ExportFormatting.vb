' Picks whether an export is formatted by the current system setting or in an international form.
Namespace Dialogs
Public Enum ExportFormatting
    CurrentSystemSetting
    International
End Enum
End Namespace
