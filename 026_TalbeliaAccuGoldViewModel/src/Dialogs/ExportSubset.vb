' Names three scopes an export can cover: a profile, everything with results, or everything
' possible.
Namespace Dialogs
Public Enum ExportSubset
    Profile
    AllWithResults
    AllPossible
End Enum
End Namespace
