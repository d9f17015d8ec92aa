''' <summary>
''' ViewModel to view a measurement preview
''' </summary>
Public Class PreviewWaveViewModel : Inherits WaveViewModelBase
    Public Sub New()

    End Sub

    ''' <summary>
    ''' All wave behaviour comes from WaveViewModelBase; this class adds no state.
    ''' </summary>
    Public Sub New(model As Model)
        MyBase.New(model)
    End Sub
End Class
