''' <summary>
''' Holds the raw calibration fields as strings, with value equality over all nine of them. Equals
''' compares each field with ordinal String.Equals, so Nothing and an empty string count as
''' different. The operators and object Equals all route to the typed overload. GetHashCode XORs 397
''' with the hashes of eight fields, leaving out MSCalGroupName. It maps Nothing to empty first, so
''' absent fields hash without a null reference, and equal values still hash alike.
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
        Return String.Equals(MSCalLabel, other.MSCalLabel) _
            AndAlso String.Equals(MSCalName, other.MSCalName) _
            AndAlso String.Equals(MSCalGroupName, other.MSCalGroupName) _
            AndAlso String.Equals(MSSerial, other.MSSerial) _
            AndAlso String.Equals(MSCalAnode, other.MSCalAnode) _
            AndAlso String.Equals(MSCalFilter, other.MSCalFilter) _
            AndAlso String.Equals(MSCalModality, other.MSCalModality) _
            AndAlso String.Equals(MSCalSensorType, other.MSCalSensorType) _
            AndAlso String.Equals(MSCalId, other.MSCalId)
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        Return (TypeOf obj Is RawCalibration) AndAlso Equals(DirectCast(obj, RawCalibration))
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return (397 Xor NullSaveString(MSCalLabel).GetHashCode()) _
            Xor NullSaveString(MSCalName).GetHashCode() _
            Xor NullSaveString(MSSerial).GetHashCode() _
            Xor NullSaveString(MSCalAnode).GetHashCode() _
            Xor NullSaveString(MSCalFilter).GetHashCode() _
            Xor NullSaveString(MSCalModality).GetHashCode() _
            Xor NullSaveString(MSCalSensorType).GetHashCode() _
            Xor NullSaveString(MSCalId).GetHashCode()
    End Function

    Private Shared Function NullSaveString(value As String) As String
        If Not String.IsNullOrEmpty(value) Then
            Return value
        End If
        Return String.Empty
    End Function

    Public Shared Operator =(left As RawCalibration, right As RawCalibration) As Boolean
        Return left.Equals(right)
    End Operator

    Public Shared Operator <>(left As RawCalibration, right As RawCalibration) As Boolean
        Return Not left.Equals(right)
    End Operator
End Structure
