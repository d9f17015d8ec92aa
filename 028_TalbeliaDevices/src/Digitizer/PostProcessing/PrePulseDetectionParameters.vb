' Groups a sample array with a time filter constant, a trigger threshold and start and stop
' trigger indices as settable properties.
Namespace Digitizer.PostProcessing
    Public Class PrePulseDetectionParameters
        Public Property Wave As Single()
        Public Property TimeFilterConstant As Double
        Public Property TriggerThreshold As Double
        Public Property StartTriggerIndex As Integer
        Public Property StopTriggerIndex As Integer
    End Class
End Namespace
