' Holds device information as a MeasurementItemCollection; the parameterless constructor starts
' with a new, empty collection.
Imports Obdedex.MeasurementFramework.Measurement

Public Class YukonDeviceInfos
    Public ReadOnly Property Infos() As MeasurementItemCollection
    Public Sub New()
        Infos = New MeasurementItemCollection
    End Sub
    Public Sub New(ByVal infos As MeasurementItemCollection)
        Me.Infos = infos
    End Sub
End Class
