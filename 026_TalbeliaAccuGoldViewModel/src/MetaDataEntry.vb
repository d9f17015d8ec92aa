''' <summary>
''' Immutable pair of label and value strings, fixed in the constructor and exposed through
''' read-only properties without change notification.
''' </summary>
Public Class MetaDataEntry

    Private ReadOnly _label As String
    Public ReadOnly Property Label As String
        Get
            Return _label
        End Get
    End Property

    Private ReadOnly _value As String
    Public ReadOnly Property Value As String
        Get
            Return _value
        End Get
    End Property

    Public Sub New(label As String, value As String)
        _label = label
        _value = value
    End Sub
End Class
