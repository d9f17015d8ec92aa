''' <summary>
''' A concrete generator whose six-letter seed gives six-digit activation keys, the length that
''' IsValidActivationKey accepts.
''' </summary>
Public Class AG3KeyGenerator
    Inherits KeyGeneratorBase

    Private _ActivationKeySeed As String = "VGMXQP"

    Protected Overrides ReadOnly Property ActivationKeySeed As String
        Get
            Return _ActivationKeySeed
        End Get
    End Property
End Class
