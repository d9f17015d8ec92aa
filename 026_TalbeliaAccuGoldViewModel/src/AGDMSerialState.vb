''' <summary>
''' Event arguments for a serial state change: an empty base, a success variant holding the serial
''' string passed to its constructor, and an empty fail variant.
''' </summary>
Public Class AGDMSerialStateChangedEventArgs
    Inherits EventArgs

End Class

Public Class AGDMSerialSuccessStateEventArgs
    Inherits AGDMSerialStateChangedEventArgs

    Private _serial As String

    Public ReadOnly Property Serial As String
        Get
            Return _serial
        End Get
    End Property

    Public Sub New(serial As String)
        _serial = serial
    End Sub
End Class

Public Class AGDMSerialFailStateEventArgs
    Inherits AGDMSerialStateChangedEventArgs

End Class
