' String constants that label the category of a tracked event; each constant's value equals its
' own name through NameOf, so renaming a constant also changes the text that is recorded.
Namespace Helpers.Tracking
    Public Structure TrackingCategory
        Public Const Undefined As String = NameOf(Undefined)
        Public Const List As String = NameOf(List)
        Public Const ConnectionRequest As String = NameOf(ConnectionRequest)
        Public Const MeasurementMatrix As String = NameOf(MeasurementMatrix)
        Public Const Comment As String = NameOf(Comment)
        Public Const Measuring As String = NameOf(Measuring)
        Public Const MeasuringSensor As String = NameOf(MeasuringSensor)
        Public Const MeasuringDevice As String = NameOf(MeasuringDevice)
        Public Const MainWindow As String = NameOf(MainWindow)
    End Structure
End Namespace
