' Abstract serializable base for these wifi exceptions, plus a parameterless subclass signalling
' that no wifi adapter is present.
Namespace Contracts
<Serializable(), Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage()>
Public MustInherit Class KlondikeWifiExceptionBase
    Inherits Exception
    Protected Sub New()
    End Sub
End Class

<Serializable(), Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage()>
Public Class NoWifiAdapterAvailableException
    Inherits KlondikeWifiExceptionBase
    Public Sub New()
    End Sub
End Class
End Namespace
