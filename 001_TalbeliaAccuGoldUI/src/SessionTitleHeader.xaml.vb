''' <summary>
''' Code-behind with no members of its own; any behaviour comes from its markup.
''' </summary>
Public Class SessionTitleHeader
End Class
