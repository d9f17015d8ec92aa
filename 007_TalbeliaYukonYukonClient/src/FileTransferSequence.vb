' Transfers a file by handing the caller's YukonDataDictionary to the ITransferAFile command,
' looked up by interface type in a shared command dictionary, and converting its reply into a
' YukonDataDictionary. The class keeps no state beyond that dictionary and a per-class logger.
' Reply errors, signalled by CommandErrorInReplyException, become a FileTransferException with the
' original kept as the inner exception.
Imports System.Collections.Generic
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonClient.Contracts.Exceptions
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions

Public Class FileTransferSequence
    Implements ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary)


#Region "Fields"

    Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)
    Private Shared ReadOnly Log As Logger = New Logger(GetType(FileTransferSequence).FullName)

#End Region

#Region "Constructor"


    Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))

        _commands = commands

    End Sub

#End Region

#Region "Interface Implementation"

    ''' <summary>
    ''' Executes the sequence and transfers the file
    ''' </summary>
    ''' <param name="data">The data.</param>
    Public Function Execute(data As YukonDataDictionary) As YukonDataDictionary Implements ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary).Execute

        ' This is logged on every call before the lookup, so it appears even when the lookup or
        ' the command fails.
        Log.Log(LogLevel.VERBOSE, "Enter")

        Try

            Dim result = CType(_commands(GetType(ITransferAFile)), ITransferAFile).Execute(data)
            Return YukonDataDictionary.Convert(result)

        Catch e As CommandErrorInReplyException

            Throw New FileTransferException("Could not transfer file", e)

        End Try

    End Function 'Execute

#End Region

End Class
