''' <summary>
''' Binds KeyGeneratorBase to its own letter seed, which selects the hash digits that form this
''' generator's activation keys.
''' </summary>
Public Class AG2KeyGenerator
    Inherits KeyGeneratorBase

    Private _ActivationKeySeed As String = "OBDEDEX"

    Protected Overrides ReadOnly Property ActivationKeySeed As String
        Get
            Return _ActivationKeySeed
        End Get
    End Property
End Class
