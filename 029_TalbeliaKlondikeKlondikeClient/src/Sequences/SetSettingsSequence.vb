' Logs each key and value at Notice level, then passes the dictionary to the ISetSettings command
' from the injected command map. A CommandErrorInReplyException from that command is rethrown as
' ApplyingSettingsFailedException, with the original kept as the inner exception. Other exceptions
' pass through unchanged.
Imports Obdedex.LogWrapper
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeClient.Contracts.Exceptions
Imports Talbelia.Klondike.KlondikeProtocol.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts.Exceptions
Namespace Sequences
Public Class SetSettingsSequence
    Implements ICanBeExecutedWithParameter(Of KlondikeDataDictionary)

    Private Shared ReadOnly Log As Logger = New Logger(GetType(SetSettingsSequence).FullName)
    Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

    Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
        _commands = commands
    End Sub

    Public Sub Execute(data As KlondikeDataDictionary) Implements ICanBeExecutedWithParameter(Of KlondikeDataDictionary).Execute
        Log.Log(LogLevel.Notice, "Enter")
        LogSetting(data)

        Try
            ' CType throws InvalidCastException when the entry has another type, and a missing key
            ' throws KeyNotFoundException. Neither is wrapped.
            CType(_commands(GetType(ISetSettings)), ISetSettings).Execute(data)
        Catch ex As CommandErrorInReplyException
            Throw New ApplyingSettingsFailedException("Could not set settings", ex)
        End Try
    End Sub

    Private Shared Sub LogSetting(data As KlondikeDataDictionary)
        ' Nothing skips logging but is still handed to the command.
        If data IsNot Nothing Then
            For Each setting In data
                Log.Log(LogLevel.Notice, "Applying Setting ""{0}"" to ""{1}""", setting.Key, setting.Value.ToString())
            Next
        End If
    End Sub
End Class
End Namespace
