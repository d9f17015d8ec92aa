''' <summary>
''' The code-behind only loads the XAML; this header adds no behavior.
''' </summary>
Public Class MeasurementHeader
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
End Class
