Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonClient.Contracts.Exceptions
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions

Namespace Sequences
    Public Class SetSettingsSequence
        Implements ICanBeExecutedWithParameter(Of YukonDataDictionary)

        ''' <summary>
        ''' Shared by all instances, so every SetSettingsSequence writes to one logger named after
        ''' the class's full type name.
        ''' </summary>
        Private Shared ReadOnly Log As Logger = New Logger(GetType(SetSettingsSequence).FullName)
        ''' <summary>
        ''' The constructor stores the caller's dictionary itself, not a copy, so entries the caller
        ''' adds or removes later are seen when Execute runs.
        ''' </summary>
        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
            _commands = commands
        End Sub

        Public Sub Execute(data As YukonDataDictionary) Implements ICanBeExecutedWithParameter(Of YukonDataDictionary).Execute
            Log.Log(LogLevel.[Trace], "Enter")
            ' Settings are logged before the command runs, so the trace lists every setting even
            ' when applying them then fails.
            LogSetting(data)
            ' Only CommandErrorInReplyException becomes ApplyingSettingsFailedException; other
            ' exceptions pass through unchanged.
            Try
                ' DirectCast makes an entry of the wrong type under ISetSettings fail with
                ' InvalidCastException, and a missing key fails with KeyNotFoundException.
                DirectCast(_commands(GetType(ISetSettings)), ISetSettings).Execute(data)
            Catch ex As CommandErrorInReplyException
                Throw New ApplyingSettingsFailedException("Could not set settings", ex)
            End Try
        End Sub

        Private Shared Sub LogSetting(data As YukonDataDictionary)
            ' Null data only skips logging and is still handed to the command.
            If data IsNot Nothing Then
                For Each o In data
                    ' Each entry is logged as its key plus the text of its value's ToString, in
                    ' the order the dictionary enumerates them.
                    Log.Log(LogLevel.[Trace], "Applying Setting ""{0}"" to ""{1}""", o.Key, o.Value.ToString())
                Next
            End If
        End Sub
    End Class
End Namespace
