' Starts a file transfer by handing the input dictionary to the IInitializeFileTransfer command
' registered in a type-keyed command dictionary and converting the reply into a
' YukonDataDictionary. An error reported in the command's reply comes out as a
' FileTransferException that wraps the CommandErrorInReplyException, while lookup and cast
' failures are not caught.
Imports System.Collections.Generic
Imports Obdedex.LogWrapper
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonClient.Contracts.Exceptions
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions

Public Class FileTransferInitializeSequence
    Implements ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary)

#Region "Fields"

    Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)
    Private Shared ReadOnly Log As Logger = New Logger(GetType(FileTransferInitializeSequence).FullName)

#End Region

#Region "Constructor"

    Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))

        ' Only the reference is stored, so the command that gets used is whatever the dictionary
        ' holds when Execute runs.
        _commands = commands

    End Sub

#End Region

#Region "Interface Implementation"

    Public Function Execute(data As YukonDataDictionary) As YukonDataDictionary Implements ICanBeExecutedWithParameterAndResult(Of YukonDataDictionary, YukonDataDictionary).Execute

        Log.Log(LogLevel.VERBOSE, "Enter")

        Try

            Dim result = CType(_commands(GetType(IInitializeFileTransfer)), IInitializeFileTransfer).Execute(data)
            Return YukonDataDictionary.Convert(result)
        Catch e As CommandErrorInReplyException
            Throw New FileTransferException("Could not initialize file transfer", e)
        End Try

    End Function

#End Region

End Class
