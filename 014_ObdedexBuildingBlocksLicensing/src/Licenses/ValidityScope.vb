Namespace Licenses
    ''' <summary>
    ''' Where a license is installed: for all users of the machine or for one user. Unknown where
    ''' the file names no scope.
    ''' </summary>
    Public Enum ValidityScope
        Unknown = 0
        Machine = 1
        User = 2
    End Enum
End Namespace
