' String constants naming tracked events or actions; NameOf makes each value equal to its
' constant's name, so the recorded text changes if a constant is renamed.
Namespace Helpers.Tracking
    Public Structure TrackingName
        Public Const Undefined As String = NameOf(Undefined)
        Public Const ExportToExcel As String = NameOf(ExportToExcel)
        Public Const USB As String = NameOf(USB)
        Public Const WiFi As String = NameOf(WiFi)
        Public Const IP As String = NameOf(IP)
        Public Const Copy As String = NameOf(Copy)
        Public Const DragAndDrop As String = NameOf(DragAndDrop)
        Public Const Changed As String = NameOf(Changed)
        Public Const MeasurementDone As String = NameOf(MeasurementDone)
        Public Const Nugget As String = NameOf(Nugget)
        Public Const CompanionMode As String = NameOf(CompanionMode)
        Public Const AppStarted As String = NameOf(AppStarted)
    End Structure
End Namespace
