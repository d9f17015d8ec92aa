''' <summary>
''' Turns a plain string into cipher text and back again.
''' </summary>
Public Interface ICypherAString
    Function Encrypt(plainText As String) As String
    Function Decrypt(cipherText As String) As String
End Interface
