''' <summary>
''' Contract for turning a digitizer serial and machine key into a checksummed computer ID, deriving
''' activation keys from that ID, and validating or reversing both.
''' </summary>
Public Interface IGenerateKeys
    Function GenerateActivationKey(computerID As String) As String
    Function GenerateComputerID(digitizerSerial As String, machineKey As String) As String
    Function IsValidActivationKey(activationKey As String, digitizerSerial As String, machineKey As String) As Boolean
    Function IsValidComputerID(computerID As String) As Boolean
    Function ExtractSerial(computerID As String) As String
End Interface
