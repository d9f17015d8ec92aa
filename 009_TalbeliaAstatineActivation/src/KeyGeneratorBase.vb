Imports System.Globalization
Imports System.Text
Imports Obdedex.LogWrapper
Imports System.Security.Cryptography

''' <summary>
''' Shared engine for all generators. It shifts a six-digit serial digit by digit with a two-digit
''' pad derived from the machine key, then appends the pad digits and a checksum to form a
''' nine-digit computer ID. It takes the MD5 of that ID and samples it at positions given by the
''' subclass seed to produce the activation key. Only the seed differs between subclasses.
''' </summary>
Public MustInherit Class KeyGeneratorBase

    Implements IGenerateKeys
    Private Shared ReadOnly _log As Logger = New Logger

    Private Const _passPhraseLength As Integer = 2
    Private Const _checksumLength As Integer = 1
    ''' <summary>
    ''' Used when the machine key is null or empty, so all such machines share one pad.
    ''' </summary>
    Private Const _fallbackMachineKey As String = "3C9A8F8A-1E54-481D-8F9E-01842453DBF2"

    ''' <summary>
    ''' Each letter becomes a zero-based index into the hash digit string, with A giving 1 and Z
    ''' giving 26.
    ''' </summary>
    Protected MustOverride ReadOnly Property ActivationKeySeed As String

    ''' <summary>
    ''' Example: serial 123456 with pass phrase 47 gives pad 4,7,4,7,4,7 and encrypted digits
    ''' 597193. Appending the pad digits gives 59719347, whose digits sum to 45, so the checksum is
    ''' 5 and the ID is 597193475.
    ''' </summary>
    Public Function GenerateComputerID(digitizerSerial As String, machineKey As String) As String Implements IGenerateKeys.GenerateComputerID
        _log.Log(LogLevel.AllUseFullDebugging, "Enter")

        If InputHasInvalidLength(digitizerSerial, 6) Then Throw New InvalidDigitizerSerialException("Digitizer Serial has invalid length: " + digitizerSerial)
        If InputHasInvalidCharacters(digitizerSerial) Then Throw New InvalidDigitizerSerialException("Digitizer Serial has invalid characters: " + digitizerSerial)

        If String.IsNullOrEmpty(machineKey) Then
            _log.Log(LogLevel.Warning, "Empty machine key - using fallback key.")
            machineKey = _fallbackMachineKey
        End If

        Dim clearText As String = digitizerSerial
        Dim passPhrase As String = GeneratePassPhrase(machineKey)

        Dim oneTimePad As Integer() = CreateOneTimePad(passPhrase, clearText.Length)
        Dim encryptedText As Integer() = Encrypt(clearText, oneTimePad)
        Dim computerID As String = AssembleComputerID(oneTimePad, encryptedText)

        Return computerID
    End Function

    Private Shared Function InputHasInvalidLength(input As String, acceptedLenght As Integer) As Boolean
        Return Not input.Length = acceptedLenght
    End Function

    Private Shared Function InputHasInvalidCharacters(input As String) As Boolean
        Return Not input.All(Function(c) Char.IsDigit(c))
    End Function

    ''' <summary>
    ''' Sums the key's ASCII byte values and keeps the last two decimal digits. A sum of 1203 gives
    ''' 03, so a pad digit can be zero.
    ''' </summary>
    Private Shared Function GeneratePassPhrase(machineKey As String) As String
        Dim machineKeyAsciiCodes = Encoding.ASCII.GetBytes(machineKey)
        Dim passPhraseLong As String = machineKeyAsciiCodes.Sum(Function(i) i).ToString(CultureInfo.InvariantCulture)

        Return passPhraseLong.Substring(passPhraseLong.Length - _passPhraseLength, _passPhraseLength)
    End Function

    Private Shared Function CreateOneTimePad(passPhrase As String, lenght As Integer) As Integer()
        'The genration of a OneTimePad follows very simple pattern:
        'Odd numbered positions in the pad is equal to the first digit of the passPhrase.
        'Even numbered positions in the pad is equal to the second digit of the passPhrase.
        Dim oneTimePad(lenght - 1) As Integer

        For index As Integer = 0 To lenght - 1
            If index Mod 2 = 0 Then
                oneTimePad(index) = Integer.Parse(passPhrase(0), CultureInfo.InvariantCulture)
            Else
                oneTimePad(index) = Integer.Parse(passPhrase(1), CultureInfo.InvariantCulture)
            End If
        Next
        Return oneTimePad
    End Function

    Private Shared Function Encrypt(clearText As String, oneTimePad As Integer()) As Integer()
        Dim encryptedText(clearText.Length - 1) As Integer

        For index As Integer = 0 To encryptedText.Length - 1
            Dim digitToBeEncrypted As Integer = Integer.Parse(clearText(index), CultureInfo.InvariantCulture)
            Dim keyDigit As Integer = oneTimePad(index)
            ' Addition modulo 10 keeps each result to one digit. For example, 6 plus 7 gives 3,
            ' and Decrypt reverses this.
            Dim encryptedDigit As Integer = (digitToBeEncrypted + keyDigit) Mod 10
            encryptedText(index) = encryptedDigit
        Next

        Return encryptedText
    End Function

    Private Shared Function AssembleComputerID(oneTimePad As Integer(), encryptedText As Integer()) As String
        ' The bound is an upper index, so the array holds the encrypted digits plus two pad digits
        ' and one checksum digit, nine in total for a six-digit serial.
        Dim computerID(encryptedText.Length - 1 + _passPhraseLength + _checksumLength) As Integer

        Array.Copy(encryptedText, computerID, encryptedText.Count)
        ' Only the first two pad entries are stored because the pad just alternates these two
        ' digits, and ExtractSerial rebuilds it from them.
        computerID(computerID.Length - 1 - _passPhraseLength) = oneTimePad(0)
        computerID(computerID.Length - 1 - _passPhraseLength + 1) = oneTimePad(1)
        ' The checksum covers every digit before it, which is exactly what IsValidComputerID
        ' recomputes.
        computerID(computerID.Length - 1) = CalculateCRC(SubArray(computerID, 0, computerID.Length - 1))

        Return String.Join("", computerID)
    End Function

    Private Shared Function SubArray(Of T)(data As T(), index As Integer, length As Integer) As T()
        Dim result(length - 1) As T
        Array.Copy(data, index, result, 0, length)
        Return result
    End Function

    ''' <summary>
    ''' Sum of the digits modulo 10, so swapping two digits leaves the value unchanged.
    ''' </summary>
    Private Shared Function CalculateCRC(data As Integer()) As Integer
        Return data.Sum() Mod 10
    End Function

    Public Function IsValidComputerID(computerID As String) As Boolean Implements IGenerateKeys.IsValidComputerID
        _log.Log(LogLevel.AllUseFullDebugging, "Enter")

        ' Nine is six serial digits, two pad digits and one checksum digit. Beyond length and
        ' digits, only the checksum is checked, so any nine digits whose first eight sum to the
        ' last modulo 10 pass.
        If InputHasInvalidLength(computerID, 9) Then Return False
        If InputHasInvalidCharacters(computerID) Then Return False

        Dim checkSum As Integer = Integer.Parse(computerID(computerID.Length - 1), CultureInfo.InvariantCulture)
        Dim accumulator As Integer = 0

        For index As Integer = 0 To computerID.Length - 1 - _checksumLength
            accumulator += Integer.Parse(computerID(index), CultureInfo.InvariantCulture)
        Next
        Dim calculatedChecksum = accumulator Mod 10

        Return checkSum = calculatedChecksum
    End Function

    Public Function GenerateActivationKey(computerID As String) As String Implements IGenerateKeys.GenerateActivationKey
        _log.Log(LogLevel.AllUseFullDebugging, "Enter")
        If Not IsValidComputerID(computerID) Then Throw New InvalidComputerIDException("Computer ID is not valid: " + computerID)

        Dim hash As String = CalculateHash(computerID)
        Dim activationKey As String = CalculateActivationKey(hash)
        Return activationKey
    End Function

    ''' <summary>
    ''' The key has one digit per seed letter. Uppercasing first makes lowercase seed letters map
    ''' the same way, and subtracting 64 from the character code turns A into 1.
    ''' </summary>
    Private Function CalculateActivationKey(hash As String) As String
        Dim positions As New List(Of Integer)
        For Each character In ActivationKeySeed.ToUpperInvariant
            positions.Add(Convert.ToInt32(character) - 64)
        Next
        Dim positionArray As Integer() = positions.ToArray
        Dim activationKeyArray As Integer() = New Integer(positionArray.Length - 1) {}
        For index As Integer = 0 To positionArray.Length - 1
            activationKeyArray(index) = Integer.Parse(hash(positionArray(index)), CultureInfo.InvariantCulture)
        Next

        Return String.Join("", activationKeyArray)
    End Function

    ''' <summary>
    ''' Each MD5 byte is written as its decimal value with no padding or separators, so the string
    ''' is 16 to 48 digits long and a given position can fall in different bytes for different
    ''' inputs.
    ''' </summary>
    Private Shared Function CalculateHash(passPhrase As String) As String
        Dim hash As String = ""
        Dim input = Encoding.ASCII.GetBytes(passPhrase)

        Using hasher As MD5 = MD5.Create
            Dim data = hasher.ComputeHash(input)
            hash = String.Join("", data)
        End Using

        Return hash
    End Function

    ''' <summary>
    ''' Rebuilds the ID from the serial and machine key, with the same empty-key fallback, and
    ''' compares the derived key. A malformed key returns False, but a malformed serial throws
    ''' InvalidDigitizerSerialException from GenerateComputerID.
    ''' </summary>
    Public Function IsValidActivationKey(activationKey As String, digitizerSerial As String, machineKey As String) As Boolean Implements IGenerateKeys.IsValidActivationKey
        _log.Log(LogLevel.AllUseFullDebugging, "Enter")

        If String.IsNullOrEmpty(activationKey) Then Return False
        If InputHasInvalidLength(activationKey, 6) Then Return False
        If InputHasInvalidCharacters(activationKey) Then Return False

        Dim computerID As String = GenerateComputerID(digitizerSerial, machineKey)
        Dim hash As String = CalculateHash(computerID)
        Dim calculatedActivationKey As String = CalculateActivationKey(hash)

        Return activationKey = calculatedActivationKey
    End Function

    ''' <summary>
    ''' Inverse of GenerateComputerID: for example, 597193475 yields the serial 123456.
    ''' </summary>
    Public Function ExtractSerial(computerID As String) As String Implements IGenerateKeys.ExtractSerial
        _log.Log(LogLevel.AllUseFullDebugging, "Enter")
        If Not IsValidComputerID(computerID) Then Throw New InvalidComputerIDException("Computer ID is not valid: " + computerID)

        ' Indices 6 and 7 of a nine-digit ID hold the pad digits written by AssembleComputerID.
        Dim passPhrase As String = computerID(computerID.Length - 1 - _passPhraseLength) & computerID(computerID.Length - 1 - _passPhraseLength + 1)
        ' The pad covers only the six serial digits and excludes the pad digits and the checksum.
        Dim oneTimePad As Integer() = CreateOneTimePad(passPhrase, computerID.Length - 1 - _passPhraseLength)
        Dim decryptedText As Integer() = Decrypt(computerID, oneTimePad)
        Dim serial As String = String.Join("", decryptedText)

        Return serial
    End Function

    Private Shared Function Decrypt(computerID As String, oneTimePad As Integer()) As Integer()
        Dim decryptedText(computerID.Length - 1 - _checksumLength - _passPhraseLength) As Integer

        For index As Integer = 0 To decryptedText.Length - 1
            decryptedText(index) = Integer.Parse(computerID(index), CultureInfo.InvariantCulture) - oneTimePad(index)
            ' Adding 10 to a negative difference undoes the modulo in Encrypt, so 1 minus 7 gives
            ' -6, which becomes 4.
            If decryptedText(index) < 0 Then decryptedText(index) += 10
        Next

        Return decryptedText
    End Function

End Class
