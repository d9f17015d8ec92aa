' Sends the get-settings command and then the get-descriptors command. It takes the "Settings" and
' "Descriptors" entries from the two replies, converts each with KlondikeDataDictionary.Convert,
' and wraps both in one KlondikeSettingsChangedEventArgs.
Imports Talbelia.Klondike.KlondikeClient.Contracts
Imports Talbelia.Klondike.KlondikeProtocol.Contracts

Namespace Sequences
Public Class GetSettingsSequence
    Implements ICanBeExecutedWithResult(Of KlondikeSettingsChangedEventArgs)

    Private Const SettingsToken As String = "Settings"
    Private Const DescriptorsToken As String = "Descriptors"

    Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

    Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
        _commands = commands
    End Sub

    Public Function Execute() As KlondikeSettingsChangedEventArgs Implements ICanBeExecutedWithResult(Of KlondikeSettingsChangedEventArgs).Execute
        ' The reply entry is cast to IdTupleDictionary before conversion, and a reply without the
        ' "Settings" key throws KeyNotFoundException.
        Dim settings = KlondikeDataDictionary.Convert(
            CType(TryCast(_commands(GetType(IGetSettings)), IGetSettings).Execute()(SettingsToken), IdTupleDictionary))
        Dim descriptors = KlondikeDataDictionary.Convert(
            CType(TryCast(_commands(GetType(IGetDescriptors)), IGetDescriptors).Execute()(DescriptorsToken), IdTupleDictionary))

        Return New KlondikeSettingsChangedEventArgs(settings, descriptors)
    End Function
End Class
End Namespace
