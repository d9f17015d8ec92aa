''' <summary>
''' Session header view class; it adds no code of its own here.
''' </summary>
Public Class SessionHeader

End Class
