''' <summary>
''' Holds the identifying strings of one raw calibration and compares them by value. The typed
''' Equals requires all nine strings to match through String.Equals, so two Nothing fields count as
''' equal, but Nothing and an empty string do not. The Object overload rejects Nothing and other
''' types first, and both operators delegate to the typed Equals. GetHashCode XORs 397 with the
''' hashes of eight fields and leaves out MSCalGroupName. NullSaveString turns Nothing into an empty
''' string, so no hash call meets Nothing, and calibrations that are equal still get the same hash.
''' </summary>
Public Structure RawCalibration
    Public Property MSCalLabel As String
    Public Property MSCalName As String
    Public Property MSCalGroupName As String
    Public Property MSSerial As String
    Public Property MSCalAnode As String
    Public Property MSCalFilter As String
    Public Property MSCalModality As String
    Public Property MSCalSensorType As String
    Public Property MSCalId As String

    Public Overloads Function Equals(other As RawCalibration) As Boolean
        Return String.Equals(MSCalLabel, other.MSCalLabel) AndAlso String.Equals(MSCalName, other.MSCalName) AndAlso String.Equals(MSCalGroupName, other.MSCalGroupName) AndAlso String.Equals(MSSerial, other.MSSerial) AndAlso String.Equals(MSCalAnode, other.MSCalAnode) AndAlso String.Equals(MSCalFilter, other.MSCalFilter) AndAlso String.Equals(MSCalModality, other.MSCalModality) AndAlso String.Equals(MSCalSensorType, other.MSCalSensorType) AndAlso String.Equals(MSCalId, other.MSCalId)
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If
        Return TypeOf obj Is RawCalibration AndAlso Equals(DirectCast(obj, RawCalibration))
    End Function

    Public Overrides Function GetHashCode() As Integer
        'HashCodes must be the same on every application run. 
        'Since on some platforms (.NET Core) the hash of the framework returns random (not constant) values, 
        'the execution of the framework implementation is avoided by transforming Null to empty strings.
        Return 397 Xor NullSaveString(MSCalLabel).GetHashCode() Xor NullSaveString(MSCalName).GetHashCode() Xor NullSaveString(MSSerial).GetHashCode() Xor NullSaveString(MSCalAnode).GetHashCode() Xor NullSaveString(MSCalFilter).GetHashCode() Xor NullSaveString(MSCalModality).GetHashCode() Xor NullSaveString(MSCalSensorType).GetHashCode() Xor NullSaveString(MSCalId).GetHashCode()
    End Function

    Private Shared Function NullSaveString(value As String) As String
        If Not String.IsNullOrEmpty(value) Then Return value
        Return String.Empty
    End Function

    Public Shared Operator =(left As RawCalibration, right As RawCalibration) As Boolean
        Return left.Equals(right)
    End Operator

    Public Shared Operator <>(left As RawCalibration, right As RawCalibration) As Boolean
        Return Not left.Equals(right)
    End Operator
End Structure
