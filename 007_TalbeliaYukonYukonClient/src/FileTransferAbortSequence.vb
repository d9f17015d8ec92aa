' Runs the abort-file-transfer command taken from a shared, type-keyed command dictionary and
' converts its raw reply into a YukonDataDictionary. The command takes no input, and nothing is
' caught here, so errors from the lookup or the command reach the caller unchanged.
Imports System.Collections.Generic
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts
Imports Talbelia.Yukon.YukonClient.Contracts.Exceptions
Imports Talbelia.Yukon.YukonProtocol.Contracts.Exceptions


Public Class FileTransferAbortSequence
    Implements ICanBeExecutedWithResult(Of YukonDataDictionary)


#Region "Fields"

    Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

#End Region

#Region "Constructor"

    Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
        _commands = commands
    End Sub

#End Region

#Region "Interface Implementation"

    ''' <summary>
    ''' Executes the AbortFileTransfer command and converts the answer to a YukonDataDictionary.
    ''' </summary>
    ''' <returns>Converted YukonDataDictionary from plain idTupleDictionary</returns>
    Public Function Execute() As YukonDataDictionary Implements ICanBeExecutedWithResult(Of YukonDataDictionary).Execute

        ' The key must be registered, or the dictionary indexer throws KeyNotFoundException.
        Dim abortFileTransfer = TryCast(_commands(GetType(IAbortFileTransfer)), IAbortFileTransfer)
        Return YukonDataDictionary.Convert(abortFileTransfer.Execute())

    End Function


#End Region

End Class
