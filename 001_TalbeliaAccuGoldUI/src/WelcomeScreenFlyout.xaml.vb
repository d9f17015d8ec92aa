''' <summary>
''' Code-behind with no members of its own; its behaviour comes from markup.
''' </summary>
<CLSCompliant(False)>
Public Class WelcomeScreenFlyout
End Class
