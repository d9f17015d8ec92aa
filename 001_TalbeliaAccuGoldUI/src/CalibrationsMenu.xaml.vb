''' <summary>
''' Declares the menu's code-behind class and adds no members or handlers of its own.
''' </summary>
Public Class CalibrationsMenu

End Class
