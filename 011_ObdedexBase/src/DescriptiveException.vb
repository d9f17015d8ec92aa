' ShortLabel is a serializable value type that wraps one string and bases its equality, hash code
' and =/<> operators on that string. DescriptiveException carries such a label beside its message.
' Its constructors that get only a label use the label's Text as the message. The label
' round-trips under the key "ShortLabel", so GetObjectData and the deserializing constructor must
' use the same key.
Imports System.Diagnostics.CodeAnalysis
Imports System.Runtime.Serialization

<Serializable()>
Public Structure ShortLabel

    ''' <summary>
    ''' Nothing in the default structure value, so equality and hashing below must accept a missing
    ''' string.
    ''' </summary>
    Private ReadOnly _text As String
    Public ReadOnly Property Text As String
        Get
            Return _text
        End Get
    End Property

    Public Sub New(text As String)
        _text = text
    End Sub

    Public Overloads Function Equals(other As ShortLabel) As Boolean
        ' Shared String.Equals is ordinal and null-safe: two default labels are equal, and a
        ' default label never equals one with text.
        Return String.Equals(_text, other._text)
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If
        ' The type test comes before DirectCast, so an argument of any other type returns False
        ' instead of raising a cast exception.
        Return TypeOf obj Is ShortLabel AndAlso Equals(DirectCast(obj, ShortLabel))
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' This agrees with Equals: every label with Nothing text hashes to 0.
        If _text Is Nothing Then
            Return 0
        End If
        Return _text.GetHashCode()
    End Function

    Public Shared Operator =(left As ShortLabel, right As ShortLabel) As Boolean
        Return left.Equals(right)
    End Operator

    Public Shared Operator <>(left As ShortLabel, right As ShortLabel) As Boolean
        Return Not left.Equals(right)
    End Operator
End Structure

<Serializable()> _
Public Class DescriptiveException
    Inherits LoggingException

    Private ReadOnly _shortLabel As ShortLabel
    Public ReadOnly Property ShortLabel() As ShortLabel
        Get
            Return _shortLabel
        End Get
    End Property

    Public Sub New()

    End Sub

    Public Sub New(ByVal shortLabel As ShortLabel)
        MyBase.New(shortLabel.Text)
        _shortLabel = shortLabel
    End Sub

    Public Sub New(ByVal message As String, ByVal shortLabel As ShortLabel)
        MyBase.New(message)
        _shortLabel = shortLabel
    End Sub

    Public Sub New(ByVal message As String, ByVal shortLabel As ShortLabel, ByVal innerException As Exception)
        MyBase.New(message, innerException)
        _shortLabel = shortLabel
    End Sub

    Public Sub New(ByVal shortLabel As ShortLabel, ByVal innerException As Exception)
        MyBase.New(shortLabel.Text, innerException)
        _shortLabel = shortLabel
    End Sub

    ''' <summary>
    ''' Without a label argument, _shortLabel keeps the default value, whose Text is Nothing.
    ''' </summary>
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    <ExcludeFromCodeCoverage()> _
    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    <ExcludeFromCodeCoverage()> _
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)

        ' If the stored value comes back as Nothing, an empty ShortLabel is used instead.
        _shortLabel = DirectCast(If(info.GetValue("ShortLabel", GetType(ShortLabel)),
                         New ShortLabel()), ShortLabel)
    End Sub

    <ExcludeFromCodeCoverage()> _
    Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, _
                                       context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("ShortLabel", ShortLabel)
    End Sub
End Class
