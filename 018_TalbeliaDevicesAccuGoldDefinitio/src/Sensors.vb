' Holds one shared SensorType object per kind of sensor and groups them into three read-only
' lists. Each object is built once, with a fixed Guid and a label looked up through
' LabelResourceManager. The shared constructor runs resource setup, object creation and list
' building in that order, because each step reads what the previous one wrote. The list filter
' compares sensors by reference, which works because every property returns the one instance
' created at type initialization.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Types

''' <summary>
''' Contains the definition of all Sensors.
''' </summary>
Public NotInheritable Class Sensors
    ''' <summary>
    ''' Created first in the shared constructor, because CreateSensorTypes reads every label through
    ''' it.
    ''' </summary>
    Private Shared _labelsResourceManager As LabelResourceManager

    Private Shared _digitizer As SensorType
    Private Shared _ionChamber As SensorType
    Private Shared _dapChamber As SensorType
    Private Shared _dlpChamber As SensorType
    Private Shared _doseDiode As SensorType
    Private Shared _multi As SensorType
    Private Shared _mA As SensorType
    Private Shared _light As SensorType
    Private Shared _illuminance As SensorType
    Private Shared _dapCheckPlus As SensorType
    Private Shared _dynalyzer As SensorType
    Private Shared _system As SensorType
    Private Shared _null As SensorType
    Private Shared _aux As SensorType
    ''' <summary>
    ''' RealSensors ends up with 7 entries, AllSensors with 13 and AccuGoldSensors with 11. Aux is
    ''' in none of them.
    ''' </summary>
    Private Shared _sensors As ReadOnlyCollection(Of SensorType)
    Private Shared _realSensors As ReadOnlyCollection(Of SensorType)
    Private Shared _accuGoldSensors As ReadOnlyCollection(Of SensorType)

#Region "Individual Sensor Declarations"

    Public Shared ReadOnly Property Digitizer() As SensorType
        Get
            Return _digitizer
        End Get
    End Property

    Public Shared ReadOnly Property IonChamber() As SensorType
        Get
            Return _ionChamber
        End Get
    End Property

    Public Shared ReadOnly Property DAPChamber() As SensorType
        Get
            Return _dapChamber
        End Get
    End Property

    Public Shared ReadOnly Property DLPChamber() As SensorType
        Get
            Return _dlpChamber
        End Get
    End Property

    Public Shared ReadOnly Property DoseDiode() As SensorType
        Get
            Return _doseDiode
        End Get
    End Property

    Public Shared ReadOnly Property Multi() As SensorType
        Get
            Return _multi
        End Get
    End Property

    Public Shared ReadOnly Property mA() As SensorType
        Get
            Return _mA
        End Get
    End Property

    Public Shared ReadOnly Property Light() As SensorType
        Get
            Return _light
        End Get
    End Property

    Public Shared ReadOnly Property DAPCheckPlus() As SensorType
        Get
            Return _dapCheckPlus
        End Get
    End Property

    Public Shared ReadOnly Property Illuminance() As SensorType
        Get
            Return _illuminance
        End Get
    End Property

    Public Shared ReadOnly Property Dynalyzer() As SensorType
        Get
            Return _dynalyzer
        End Get
    End Property

    Public Shared ReadOnly Property System() As SensorType
        Get
            Return _system
        End Get
    End Property

    Public Shared ReadOnly Property Null() As SensorType
        Get
            Return _null
        End Get
    End Property

    ''' <summary>
    ''' The auxiliary input (taken from 028's copy of this class); like System and Null it is in
    ''' none of the sensor lists.
    ''' </summary>
    Public Shared ReadOnly Property Aux() As SensorType
        Get
            Return _aux
        End Get
    End Property

#End Region

#Region "Combining Sensor Declarations"

    Public Shared ReadOnly Property AllSensors As ReadOnlyCollection(Of SensorType)
        Get
            Return _sensors
        End Get
    End Property

    Public Shared ReadOnly Property RealSensors As ReadOnlyCollection(Of SensorType)
        Get
            Return _realSensors
        End Get
    End Property

    ''' <summary>
    ''' The sensors that carry the standard sensor items (calibration, serial, presence): every
    ''' sensor of AllSensors but the System and Null pseudo sensors.
    ''' </summary>
    Public Shared ReadOnly Property AccuGoldSensors As ReadOnlyCollection(Of SensorType)
        Get
            Return _accuGoldSensors
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The order matters: CreateSensorTypes needs _labelsResourceManager, and CreateSensorList
    ''' needs the filled fields. An exception in any step surfaces as a TypeInitializationException
    ''' on first use of Sensors, and the class then stays unusable for that application domain.
    ''' </summary>
    Shared Sub New()
        InitResources()
        CreateSensorTypes()
        CreateSensorList()
    End Sub


    ''' <summary>
    ''' Private constructor, so the class is used only through its shared members and is never
    ''' instantiated.
    ''' </summary>
    Private Sub New()
    End Sub


    Private Shared Sub InitResources()
        ' Passes GetType(Sensors), tying the manager to this class; the label keys used in
        ' CreateSensorTypes are looked up through it.
        _labelsResourceManager = New LabelResourceManager(GetType(Sensors))

    End Sub

    Private Shared Sub CreateSensorTypes()
        ' Each sensor type pairs a hard-coded Guid literal with a label key, so a given sensor
        ' carries the same Guid in every run.
        _digitizer = New SensorType(New Guid("C721F192-4855-44F7-AA8B-1162F51A2F82"), _
                                    _labelsResourceManager.LabelResource("SensorTypeDigitizer"))
        _ionChamber = New SensorType(New Guid("37DC9A7C-B412-4AA2-9452-D6A463A7D256"), _
                                     _labelsResourceManager.LabelResource("SensorTypeIonChamber"))
        _dapChamber = New SensorType(New Guid("23B7623A-AA7B-4782-BC3A-DC16E7026023"), _
                                        _labelsResourceManager.LabelResource("SensorTypeDAPChamber"))
        _dlpChamber = New SensorType(New Guid("BDDC1F2A-1DE9-4CB7-A683-9FA11DBE645C"), _
                                        _labelsResourceManager.LabelResource("SensorTypeDLPChamber"))
        _doseDiode = New SensorType(New Guid("BFE80CF0-860A-4F2D-9B6C-597D509E12D5"), _
                                    _labelsResourceManager.LabelResource("SensorTypeDoseDiode"))
        _multi = New SensorType(New Guid("112C3699-1360-41FC-9C4F-2385C890FA4A"), _
                                _labelsResourceManager.LabelResource("SensorTypeMulti"))
        _mA = New SensorType(New Guid("EECEE9D9-6901-400E-A06F-F842CB2E3DBD"), _
                             _labelsResourceManager.LabelResource("SensorTypemA"))
        ' The Light sensor takes its label from the SensorTypeLuminance key, not a key named after
        ' Light.
        _light = New SensorType(New Guid("6D70F811-09E8-4908-9950-4E0A97DA8A16"), _
                                _labelsResourceManager.LabelResource("SensorTypeLuminance"))
        _illuminance = New SensorType(New Guid("4AE8124E-083C-4D36-BF56-80796F3A415C"), _
                                  _labelsResourceManager.LabelResource("SensorTypeIlluminance"))
        _dapCheckPlus = New SensorType(New Guid("DB2E514C-1857-4B60-A962-A696C9816074"), _
                                       _labelsResourceManager.LabelResource("SensorTypeDAPCheckPlus"))
        _dynalyzer = New SensorType(New Guid("21EE9F55-8D23-48F8-9482-EC895167C9CD"), _
                                    _labelsResourceManager.LabelResource("SensorTypeDynalyzer"))
        _system = New SensorType(New Guid("B3F0F6A0-6F0F-4F9A-9F9A-5F6F6F6F6F6F"), _
                                    _labelsResourceManager.LabelResource("SensorTypeSystem"))
        _null = New SensorType(New Guid("23DB83E0-9B8D-4A1E-9202-08356F21F0C2"), _
                                _labelsResourceManager.LabelResource("SensorTypeNull"))
        _aux = New SensorType(New Guid("B4D5C077-A755-4130-B59F-CFF2827B3BB5"), _
                                _labelsResourceManager.LabelResource("SensorTypeAux"))

    End Sub

    Private Shared Sub CreateSensorList()
        ' The real list must come first: CreateAllSensorList copies RealSensors, which would
        ' otherwise still be Nothing and make AddRange throw.
        CreateRealSensorList()
        CreateAllSensorList()
        ' Reads AllSensors, so it must follow CreateAllSensorList. It drops System and Null by
        ' reference with IsNot and keeps the original order: 13 entries minus 2 gives 11.
        _accuGoldSensors = New ReadOnlyCollection(Of SensorType)(AllSensors.Where(Function(s) s IsNot _system AndAlso s IsNot _null).ToList())
    End Sub

    Private Shared Sub CreateAllSensorList()
        Dim sensorList As New List(Of SensorType)
        ' Resulting order: Digitizer, Illuminance, the seven real sensors, DAPChamber, DLPChamber,
        ' System, Null. Anyone indexing or displaying AllSensors sees that order.
        sensorList.Add(_digitizer)
        sensorList.Add(_illuminance)
        sensorList.AddRange(RealSensors)
        sensorList.Add(_dapChamber)
        sensorList.Add(_dlpChamber)
        sensorList.Add(_system)
        sensorList.Add(_null)
        ' The ReadOnlyCollection wraps sensorList, and the local list is not kept anywhere else,
        ' so nothing can change the published list afterwards.
        _sensors = New ReadOnlyCollection(Of SensorType)(sensorList)
    End Sub

    Private Shared Sub CreateRealSensorList()
        Dim realSensorList As New List(Of SensorType)
        ' The order here (IonChamber, DoseDiode, Multi, mA, Light, DAPCheckPlus, Dynalyzer) also
        ' fixes the middle section of AllSensors.
        realSensorList.Add(_ionChamber)
        realSensorList.Add(_doseDiode)
        realSensorList.Add(_multi)
        realSensorList.Add(_mA)
        realSensorList.Add(_light)
        realSensorList.Add(_dapCheckPlus)
        realSensorList.Add(_dynalyzer)
        _realSensors = New ReadOnlyCollection(Of SensorType)(realSensorList)
    End Sub

End Class
