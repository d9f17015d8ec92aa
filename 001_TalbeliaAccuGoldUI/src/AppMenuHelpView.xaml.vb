''' <summary>
''' Declares no members of its own, so this view adds no code-behind behaviour.
''' </summary>
Public Class AppMenuHelpView

End Class
