''' <summary>
''' Declares the view class with no members, state or behavior of its own.
''' </summary>
Public Class RegisterStepView

End Class
