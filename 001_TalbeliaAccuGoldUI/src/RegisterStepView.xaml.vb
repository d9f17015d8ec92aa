''' <summary>
''' Code-behind for its XAML view; it adds no members of its own.
''' </summary>
Public Class RegisterStepView

End Class
