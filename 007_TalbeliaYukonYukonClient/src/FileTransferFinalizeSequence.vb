' Sends the finalization data for a file transfer by passing the caller's YukonDataDictionary to
' the IFinalizeFileTransfer command found in a shared, type-keyed command dictionary. It then
' converts the command's reply back into a YukonDataDictionary. A CommandErrorInReplyException
' from the command is rethrown as a FileTransferException, with the original kept as the inner
' exception, and other failures pass through.
Imports System.Collections.Generic
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonClient.Contracts.Exceptions
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions

Public Class FileTransferFinalizeSequence
    Implements ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary)

#Region "Fields"

    Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)
    Private Shared ReadOnly Log As Logger = New Logger(GetType(FileTransferFinalizeSequence).FullName)

#End Region

#Region "Constructor"

    Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))

        _commands = commands

    End Sub

#End Region

#Region "Interface Implementation"

    ''' <summary>
    ''' Executes the sequence and sends the finalization data 
    ''' </summary>
    ''' <param name="data">The data.</param>
    Public Function Execute(data As YukonDataDictionary) As YukonDataDictionary Implements ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary).Execute

        Log.Log(LogLevel.VERBOSE, "Enter")

        Try

            ' CType, unlike TryCast, throws InvalidCastException if the registered object does not
            ' implement IFinalizeFileTransfer, and a missing key throws KeyNotFoundException.
            Dim result = CType(_commands(GetType(IFinalizeFileTransfer)), IFinalizeFileTransfer).Execute(data)

            Return YukonDataDictionary.Convert(result)

        Catch e As CommandErrorInReplyException

            Throw New FileTransferException("Could not finalize file transfer", e)

        End Try

    End Function 'Execute

#End Region

End Class
