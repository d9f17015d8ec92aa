Imports System.Collections.ObjectModel

''' <summary>
''' Front end that generates and checks everything with the AG3 generator. It uses the other
''' generators only to explain why an activation key was rejected.
''' </summary>
Public Class KeyGeneratorFacade

    Implements IGenerateKeys

    Private ReadOnly _mainKeyGenerator As IGenerateKeys
    Private ReadOnly _incompatibleKeyGenerators As ReadOnlyDictionary(Of String, IGenerateKeys)

    Public Sub New()
        _mainKeyGenerator = New AG3KeyGenerator
        ' Keyed by a display name, which is inserted into the IncompatibleActivationKeyException
        ' message.
        _incompatibleKeyGenerators = New ReadOnlyDictionary(Of String, IGenerateKeys)(
            New Dictionary(Of String, IGenerateKeys) From {
            {"Accu-Gold 2", New AG2KeyGenerator}})
    End Sub

    ''' <summary>
    ''' A key the main generator rejects is tried on each listed generator. The first one that
    ''' accepts it raises IncompatibleActivationKeyException instead of a False result. Keys the
    ''' main generator accepts, and keys no generator accepts, return the main generator's result.
    ''' </summary>
    Public Function IsValidActivationKey(activationKey As String, digitizerSerial As String, machineKey As String) As Boolean Implements IGenerateKeys.IsValidActivationKey
        Dim isValidKey = _mainKeyGenerator.IsValidActivationKey(activationKey, digitizerSerial, machineKey)
        If Not isValidKey Then
            For Each incompatibleKeyGenerator In _incompatibleKeyGenerators
                If incompatibleKeyGenerator.Value.IsValidActivationKey(activationKey, digitizerSerial, machineKey) Then
                    Throw New IncompatibleActivationKeyException("Incompatible activation key - This key is only valid for " & incompatibleKeyGenerator.Key)
                End If
            Next
        End If
        Return isValidKey
    End Function

    Public Function IsValidComputerID(computerID As String) As Boolean Implements IGenerateKeys.IsValidComputerID
        Return _mainKeyGenerator.IsValidComputerID(computerID)
    End Function

    Public Function GenerateActivationKey(computerID As String) As String Implements IGenerateKeys.GenerateActivationKey
        Return _mainKeyGenerator.GenerateActivationKey(computerID)
    End Function

    Public Function GenerateComputerID(digitizerSerial As String, machineKey As String) As String Implements IGenerateKeys.GenerateComputerID
        Return _mainKeyGenerator.GenerateComputerID(digitizerSerial, machineKey)
    End Function

    Public Function ExtractSerial(computerID As String) As String Implements IGenerateKeys.ExtractSerial
        Return _mainKeyGenerator.ExtractSerial(computerID)
    End Function

End Class
