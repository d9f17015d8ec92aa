''' <summary>
''' Declares a single call that reads and returns the Agdm serial as text.
''' </summary>
Public Interface IReadTheAgdmSerial
    Function ReadAgdmSerial() As String
End Interface
