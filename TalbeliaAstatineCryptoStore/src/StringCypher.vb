Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' AES with a key derived from the password of the password store. The result is Base64 of the
''' random IV followed by the cipher text.
''' </summary>
Public Class StringCypher
    Implements ICypherAString

    ''' <summary>
    ''' Salt and iteration count are fixed, so the same password always yields the same key;
    ''' changing either makes every text written before fail to decrypt.
    ''' </summary>
    Private Shared ReadOnly Salt As Byte() = Encoding.ASCII.GetBytes("Talbelia.Astatine.CryptoStore")
    Private Const Iterations As Integer = 1000

    Private ReadOnly _passwordStore As IAmAPasswordStore

    Public Sub New(passwordStore As IAmAPasswordStore)
        If passwordStore Is Nothing Then Throw New ArgumentNullException(NameOf(passwordStore))
        _passwordStore = passwordStore
    End Sub

    Private Function CreateAlgorithm() As Aes
        Dim algorithm = Aes.Create()
        ' The password is fetched on each call, so Encrypt and Decrypt agree only while the store
        ' returns the same string.
        Using deriveBytes As New Rfc2898DeriveBytes(_passwordStore.GetPassword(), Salt, Iterations)
            ' KeySize is in bits; with the 256-bit default of Aes.Create, 32 key bytes are
            ' derived.
            algorithm.Key = deriveBytes.GetBytes(algorithm.KeySize \ 8)
        End Using
        Return algorithm
    End Function

    Public Function Encrypt(plainText As String) As String Implements ICypherAString.Encrypt
        Using algorithm = CreateAlgorithm()
            algorithm.GenerateIV()
            Using output As New MemoryStream()
                ' The IV is stored in plain ahead of the cipher text; Decrypt takes it back from
                ' the first BlockSize/8 bytes.
                output.Write(algorithm.IV, 0, algorithm.IV.Length)
                Using crypto As New CryptoStream(output, algorithm.CreateEncryptor(), CryptoStreamMode.Write)
                    Dim data = Encoding.UTF8.GetBytes(plainText)
                    crypto.Write(data, 0, data.Length)
                End Using
                ' This runs after the CryptoStream has been disposed, which writes the final
                ' padded block; ToArray still works on the MemoryStream that the CryptoStream
                ' closed.
                Return Convert.ToBase64String(output.ToArray())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Throws FormatException or CryptographicException when the text was not made with this
    ''' password.
    ''' </summary>
    Public Function Decrypt(cipherText As String) As String Implements ICypherAString.Decrypt
        Dim data = Convert.FromBase64String(cipherText)
        Using algorithm = CreateAlgorithm()
            ' AES blocks are 128 bits, so the IV is 16 bytes; "abc" thus becomes 16 IV bytes plus
            ' one padded 16-byte block, 44 Base64 characters.
            Dim iv(algorithm.BlockSize \ 8 - 1) As Byte
            If data.Length < iv.Length Then Throw New CryptographicException("Cipher text is too short.")
            Array.Copy(data, iv, iv.Length)
            algorithm.IV = iv
            Using input As New MemoryStream(data, iv.Length, data.Length - iv.Length)
                Using crypto As New CryptoStream(input, algorithm.CreateDecryptor(), CryptoStreamMode.Read)
                    Using reader As New StreamReader(crypto, Encoding.UTF8)
                        Return reader.ReadToEnd()
                    End Using
                End Using
            End Using
        End Using
    End Function
End Class
