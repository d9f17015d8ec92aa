' Holds a lazily built, shared lookup from fixed string keys to a TypeAndUnit paired with the
' sensor it belongs to. Default builds the table on first access under a lock. CreateStandard
' fills it through a private Add helper, which wraps each item type and unit in a TypeAndUnit.
Imports System.Runtime.Serialization
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Talbelia.Devices.AccuGold.Definitions

<Serializable()>
Public NotInheritable Class TypeAndUnitAndSensorDictionary
    Inherits Dictionary(Of String, Tuple(Of TypeAndUnit, SensorType))
    ''' <summary>
    ''' Every read takes the lock, so the table is built only once and other threads wait until it
    ''' is fully filled.
    ''' </summary>
    Public Shared ReadOnly Property [Default] As TypeAndUnitAndSensorDictionary
        Get
            SyncLock _syncRoot
                If _singleton Is Nothing Then CreateStandard()
                Return _singleton
            End SyncLock
        End Get
    End Property

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Lets the Serializable dictionary be rebuilt by runtime serialization; the stored entries are
    ''' passed to the Dictionary base.
    ''' </summary>
    Private Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    Private Shared Sub CreateStandard()
        ' _singleton must be assigned before the Add calls because Add writes into it; a repeated
        ' key would make Dictionary.Add throw.
        _singleton = New TypeAndUnitAndSensorDictionary()
        Add("DdByMsDoseRatio", Sensors.DoseDiode, ItemTypes.DoseRatioDDByAgms, StandardUnits.Empty)
        Add("DdByMsDoseRatioRoi1", Sensors.DoseDiode, ItemTypes.DoseRatioDDByAgmsRoi1, StandardUnits.Empty)
        Add("DdByMsDoseRatioRoi2", Sensors.DoseDiode, ItemTypes.DoseRatioDDByAgmsRoi2, StandardUnits.Empty)
        Add("DdByMsDoseRatioRoi3", Sensors.DoseDiode, ItemTypes.DoseRatioDDByAgmsRoi3, StandardUnits.Empty)
        Add("DdByIcDoseRatio", Sensors.DoseDiode, ItemTypes.DoseRatioDDByIC, StandardUnits.Empty)
        Add("DdByIcDoseRatioRoi1", Sensors.DoseDiode, ItemTypes.DoseRatioDDByICRoi1, StandardUnits.Empty)
        Add("DdByIcDoseRatioRoi2", Sensors.DoseDiode, ItemTypes.DoseRatioDDByICRoi2, StandardUnits.Empty)
        Add("DdByIcDoseRatioRoi3", Sensors.DoseDiode, ItemTypes.DoseRatioDDByICRoi3, StandardUnits.Empty)
        Add("IcByMsDoseRatio", Sensors.IonChamber, ItemTypes.DoseRatioICByAgms, StandardUnits.Empty)
        Add("IcByMsDoseRatioRoi1", Sensors.IonChamber, ItemTypes.DoseRatioICByAgmsRoi1, StandardUnits.Empty)
        Add("IcByMsDoseRatioRoi2", Sensors.IonChamber, ItemTypes.DoseRatioICByAgmsRoi2, StandardUnits.Empty)
        Add("IcByMsDoseRatioRoi3", Sensors.IonChamber, ItemTypes.DoseRatioICByAgmsRoi3, StandardUnits.Empty)
        Add("MsCalModality", Sensors.Null, ItemTypes.Modality, StandardUnits.Empty)
        ' Maps to UserComment, whose values TypeAndUnit.GetValue Base64-decodes into ASCII text.
        Add("Comment", Sensors.Null, ItemTypes.UserComment, StandardUnits.Empty)
    End Sub

    Private Overloads Shared Sub Add(key As String, sensor As SensorType, item As ItemType, unit As AtomUnit)
        _singleton.Add(key, New Tuple(Of TypeAndUnit, SensorType)(New TypeAndUnit(item, unit), sensor))
    End Sub

    Private Shared _singleton As TypeAndUnitAndSensorDictionary = Nothing
    Private Shared ReadOnly _syncRoot As New Object()
End Class
