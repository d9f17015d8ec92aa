Public Interface IAmAPasswordStore
    ''' <summary>
    ''' Returns an empty string when no password can be had on this machine.
    ''' </summary>
    Function GetPassword() As String
End Interface
