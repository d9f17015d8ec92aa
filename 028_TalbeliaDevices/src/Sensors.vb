Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework

''' <summary>
''' Defines all known sensors.
''' </summary>
Public NotInheritable Class Sensors

#Region " Initialization"

	''' <summary>
	''' Order matters: the sensor types read labels from the resource manager, and the lists
	''' hold the type fields, so building a list before the types would store Nothing in it.
	''' </summary>
	Shared Sub New()
		InitResources()
		CreateSensorTypes()
		CreateSensorList()
	End Sub

	''' <summary>
	''' Initializes the resource manager.
	''' </summary>
	''' <remarks>
	''' Extracted to avoid "beforefieldinit"
	''' </remarks>
	Private Shared Sub InitResources()
		' Every label lookup in CreateSensorTypes goes through this manager, so it must exist
		' before any sensor type is created.
		_labelsResourceManager = New LabelResourceManager(GetType(Sensors))
	End Sub

	''' <summary>
	''' Creates all sensor types.
	''' </summary>
	''' <remarks>
	''' Extracted to avoid "beforefieldinit"
	''' </remarks>
	Private Shared Sub CreateSensorTypes()

		' Each sensor type gets its own fixed Guid. Give a new type a fresh Guid rather than
		' reusing one.
		_digitizer = New Types.SensorType( _
			New Guid("C721F192-4855-44F7-AA8B-1162F51A2F82"), _
			_labelsResourceManager.LabelResource("SensorTypeDigitizer"))

		_ionChamber = New Types.SensorType( _
			New Guid("37DC9A7C-B412-4AA2-9452-D6A463A7D256"), _
			_labelsResourceManager.LabelResource("SensorTypeIonChamber"))

		_doseDiode = New Types.SensorType( _
			New Guid("BFE80CF0-860A-4F2D-9B6C-597D509E12D5"), _
			_labelsResourceManager.LabelResource("SensorTypeDoseDiode"))

		_multi = New Types.SensorType( _
			New Guid("112C3699-1360-41FC-9C4F-2385C890FA4A"), _
			_labelsResourceManager.LabelResource("SensorTypeMulti"))

		_mA = New Types.SensorType( _
			New Guid("EECEE9D9-6901-400E-A06F-F842CB2E3DBD"), _
			_labelsResourceManager.LabelResource("SensorTypemA"))

		_light = New Types.SensorType( _
			New Guid("6D70F811-09E8-4908-9950-4E0A97DA8A16"), _
			_labelsResourceManager.LabelResource("SensorTypeLuminance"))

		' Illuminance has no public property. It can only be reached through AllSensors.
		_illuminance = New Types.SensorType( _
			New Guid("4AE8124E-083C-4D36-BF56-80796F3A415C"), _
			_labelsResourceManager.LabelResource("SensorTypeIlluminance"))

		_aux = New Types.SensorType( _
			New Guid("B4D5C077-A755-4130-B59F-CFF2827B3BB5"), _
			_labelsResourceManager.LabelResource("SensorTypeAux"))

		_null = New Types.SensorType( _
			New Guid("23DB83E0-9B8D-4A1E-9202-08356F21F0C2"), _
			_labelsResourceManager.LabelResource("SensorTypeNull"))
	End Sub

	''' <summary>
	''' Creates the lis of sensors.
	''' </summary>
	''' <remarks>
	''' Extracted to avoid "beforefieldinit"
	''' </remarks>
	Private Shared Sub CreateSensorList()
		CreateRealSensorList()
		' CreateAllSensorList copies RealSensors, so the real list must be built first.
		' Otherwise AddRange gets Nothing and throws.
		CreateAllSensorList()
	End Sub

	''' <summary>
	''' Creates a list of all sensors.
	''' </summary>
	''' <remarks>
	''' Extracted to avoid "beforefieldinit"
	''' </remarks>
	Private Shared Sub CreateAllSensorList()
		' Resulting order: Digitizer, Illuminance, the five real sensors, Null, Aux. That
		' gives nine entries.
		Dim l As New List(Of Types.SensorType)

		l.Add(_digitizer)
		l.Add(_illuminance)
		l.AddRange(RealSensors)
		l.Add(_null)
		l.Add(_aux)

		_sensors = New ReadOnlyCollection(Of Types.SensorType)(l)
	End Sub

	''' <summary>
	''' Creates a list of all real sensors.
	''' </summary>
	''' <remarks>
	''' Extracted to avoid "beforefieldinit"
	''' </remarks>
	Private Shared Sub CreateRealSensorList()
		' The digitizer, illuminance, null and aux pseudo sensors are left out. Code that
		' treats only physical sensors relies on this list and not on AllSensors.
		Dim l As New List(Of Types.SensorType)

		l.Add(_ionChamber)
		l.Add(_doseDiode)
		l.Add(_multi)
		l.Add(_mA)
		l.Add(_light)
		_realSensors = New ReadOnlyCollection(Of Types.SensorType)(l)
	End Sub

#End Region

	''' <summary>
	''' Gets the digitizer.
	''' </summary>
	''' <remarks>
	''' This is a pseudo sensors and provides access to the digitizer's internal 'sensor'.
	''' </remarks>
	Public Shared ReadOnly Property Digitizer() As Types.SensorType
		Get
			Return _digitizer
		End Get
	End Property

	''' <summary>
	''' Gets the Ion Chamber.
	''' </summary>
	Public Shared ReadOnly Property IonChamber() As Types.SensorType
		Get
			Return _ionChamber
		End Get
	End Property

	''' <summary>
	''' Gets the dose diode.
	''' </summary>
	''' <remarks>
	''' Device: Comet Ultra Duo
	''' </remarks>
	Public Shared ReadOnly Property DoseDiode() As Types.SensorType
		Get
			Return _doseDiode
		End Get
	End Property

	''' <summary>
	''' Gets the multi-detector sensor (AGMS detectors).
	''' </summary>
	Public Shared ReadOnly Property Multi() As Types.SensorType
		Get
			Return _multi
		End Get
	End Property

	''' <summary>
	''' Gets the current sensor (AGMS current sensor).
	''' </summary>
	Public Shared ReadOnly Property mA() As Types.SensorType
		Get
			Return _mA
		End Get
	End Property

	''' <summary>
	''' Gets the luminance sensor.
	''' </summary>
	Public Shared ReadOnly Property Light() As Types.SensorType
		Get
			Return _light
		End Get
	End Property

	''' <summary>
	''' Gets the Null sensor (no sensor connected).
	''' </summary>
	Public Shared ReadOnly Property Null() As Types.SensorType
		Get
			Return _null
		End Get
	End Property

	''' <summary>
	''' Gets the auxiliary sensor.
	''' </summary>
	Public Shared ReadOnly Property Aux() As Types.SensorType
		Get
			Return _aux
		End Get
	End Property

	''' <summary>
	''' Gets a list of all known sensors.
	''' </summary>
	''' <remarks>
	''' Be careful how you check for the real sensor or when you prevent to view properties
	''' of special sensors ==> IsRealSensor, RealSensorList
	''' </remarks>
	Public Shared ReadOnly Property AllSensors() As ReadOnlyCollection(Of Types.SensorType)
		Get
			Return _sensors
		End Get
	End Property

	''' <summary>
	''' Gets a list of all real sensors. Note: Only real sensors are allowed to be connected
	'''	the the detector head of AGMS devices!
	''' </summary>
	Public Shared ReadOnly Property RealSensors() As ReadOnlyCollection(Of Types.SensorType)
		Get
			Return _realSensors
		End Get
	End Property

	''' <summary>
	''' Private so the class cannot be instantiated. It exposes shared members only.
	''' </summary>
	Private Sub New()
		MyBase.New()
	End Sub

#Region " Fields"

	Private Shared _labelsResourceManager As LabelResourceManager

	Private Shared _digitizer As Types.SensorType
	Private Shared _ionChamber As Types.SensorType
	Private Shared _doseDiode As Types.SensorType
	Private Shared _multi As Types.SensorType
	Private Shared _mA As Types.SensorType
	Private Shared _light As Types.SensorType
	Private Shared _illuminance As Types.SensorType
	Private Shared _aux As Types.SensorType
	Private Shared _null As Types.SensorType

	Private Shared _sensors As ReadOnlyCollection(Of Types.SensorType)
	Private Shared _realSensors As ReadOnlyCollection(Of Types.SensorType)

#End Region

End Class
