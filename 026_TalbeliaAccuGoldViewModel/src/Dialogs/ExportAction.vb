' Lists what can be done with exported data: copy it to the clipboard, write a CSV file, or
' cancel.
Namespace Dialogs
Public Enum ExportAction
    CopyToClipboard
    WriteToCsv
    Cancel
End Enum
End Namespace
