''' <summary>
''' Code-behind with no members of its own; its behaviour comes from markup.
''' </summary>
Public Class YukonConnectionControl
End Class
