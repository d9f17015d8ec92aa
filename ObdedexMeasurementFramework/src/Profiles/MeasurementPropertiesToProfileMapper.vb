Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types

Namespace Profiles
    ''' <summary>
    ''' Maps a measurement mode and the sensors a measurement used to the profile that shows them
    ''' best. Derived classes give the table (InitProfileMap), the sensors that play no part in
    ''' the choice (CreateDontCareSensors) and the profiles used when no entry fits.
    ''' </summary>
    Public MustInherit Class MeasurementPropertiesToProfileMapper

        Private _profileMap As Dictionary(Of ModeSensorsTupel, ViewingProfile)
        Private _dontCareSensors As List(Of SensorType)

        Public Sub New(deviceType As DeviceType)
            Me.DeviceType = deviceType
        End Sub

        ''' <summary>
        ''' The device type of the triples in the profiles.
        ''' </summary>
        Public ReadOnly Property DeviceType As DeviceType

        Protected MustOverride Function InitProfileMap() As Dictionary(Of ModeSensorsTupel, ViewingProfile)

        Protected MustOverride Function CreateDontCareSensors() As List(Of SensorType)

        Protected MustOverride ReadOnly Property FallbackProfile As ViewingProfile

        Protected MustOverride ReadOnly Property FallbackProfileMammo As ViewingProfile

        ''' <summary>
        ''' The profile of the table entry for this mode and these sensors (the don't-care sensors
        ''' left out, order and repeats of no account). Without such an entry: the mammography
        ''' fallback for a mammography, the general fallback else. Modes other than the three
        ''' (Nothing, None, Average) count as the normal mode.
        ''' </summary>
        Public Function GetProfile(characteristic As MeasurementCharacteristic, sensors As IEnumerable(Of SensorType)) As ViewingProfile
            If _profileMap Is Nothing Then
                _profileMap = InitProfileMap()
                _dontCareSensors = CreateDontCareSensors()
            End If
            Dim mode = Normalize(characteristic)
            Dim key As New ModeSensorsTupel With {
                .SensorMode = mode,
                .SensorList = sensors.Where(Function(s) s IsNot Nothing AndAlso Not _dontCareSensors.Contains(s)).ToList()}
            Dim profile As ViewingProfile = Nothing
            If _profileMap.TryGetValue(key, profile) Then
                Return profile
            End If
            Return If(mode = MeasurementCharacteristic.Mammo, FallbackProfileMammo, FallbackProfile)
        End Function

        Private Shared Function Normalize(characteristic As MeasurementCharacteristic) As MeasurementCharacteristic
            Select Case characteristic
                Case MeasurementCharacteristic.FluoroNonMammo, MeasurementCharacteristic.Mammo
                    Return characteristic
                Case Else
                    Return MeasurementCharacteristic.NonFluoroNonMammo
            End Select
        End Function

        ''' <summary>
        ''' Key of the table: a mode and a set of sensors. Two keys are equal when their modes are
        ''' and their lists hold the same sensors, in whatever order.
        ''' </summary>
        Public Class ModeSensorsTupel
            Public Property SensorMode As MeasurementCharacteristic
            Public Property SensorList As List(Of SensorType) = New List(Of SensorType)

            Public Overrides Function Equals(obj As Object) As Boolean
                Dim other = TryCast(obj, ModeSensorsTupel)
                If other Is Nothing OrElse other.SensorMode <> SensorMode Then Return False
                Dim mine = New HashSet(Of SensorType)(SensorList)
                Return mine.SetEquals(other.SensorList)
            End Function

            Public Overrides Function GetHashCode() As Integer
                Dim hash = SensorMode.GetHashCode()
                For Each sensor In SensorList.Distinct()
                    hash = hash Xor sensor.GetHashCode()
                Next
                Return hash
            End Function
        End Class
    End Class
End Namespace
