' Reads the digitizer's settings and then its descriptors, and takes the IdTupleDictionary each
' reply holds under its token. It converts both with YukonDataDictionary.Convert and returns them
' together as settings-changed event arguments.
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Sequences

    Public Class GetSettingsSequence : Implements ICanBeExecutedWithResult(Of YukonSettingsChangedEventArgs)

        Private Const SettingsToken As String = "Settings"
        Private Const DescriptorsToken As String = "Descriptors"

        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
            _commands = commands
        End Sub

        Public Function Execute() As YukonSettingsChangedEventArgs Implements ICanBeExecutedWithResult(Of YukonSettingsChangedEventArgs).Execute

            ' DirectCast throws InvalidCastException if the Settings entry is not an
            ' IdTupleDictionary, and the descriptors are then never requested.
            Dim settings = YukonDataDictionary.Convert(DirectCast(TryCast(_commands(GetType(IGetSettings)), IGetSettings).Execute()(SettingsToken), IdTupleDictionary))
            Dim descriptors = YukonDataDictionary.Convert(DirectCast(TryCast(_commands(GetType(IGetDescriptors)), IGetDescriptors).Execute()(DescriptorsToken), IdTupleDictionary))

            Return New YukonSettingsChangedEventArgs(settings, descriptors)

        End Function

    End Class

End Namespace
