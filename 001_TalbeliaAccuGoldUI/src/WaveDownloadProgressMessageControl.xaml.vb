''' <summary>
''' Code-behind for a control whose constructor loads its XAML-defined content through
''' InitializeComponent.
''' </summary>
Public Class WaveDownloadProgressMessageControl

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
