Partial Public Class BatteryIndicator
    ''' <summary>
    ''' Only builds the designer component. This code-behind holds no logic.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub
End Class
