' Updates the measurement profile library by running the IUpdateMeasurementProfileLibrary command
' from the shared dictionary, which throws KeyNotFoundException if that command was never
' registered.
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Talbelia.Yukon.YukonProtocol.Contracts

Namespace Sequences
    Public Class UpdateMeasurementProfileLibrarySequence
        Implements ICanBeExecuted

        Private ReadOnly _commands As Dictionary(Of Type, IExecuteACommand)

        Public Sub New(commands As Dictionary(Of Type, IExecuteACommand))
            _commands = commands
        End Sub

        Public Sub Execute() Implements ICanBeExecuted.Execute
            TryCast(_commands(GetType(IUpdateMeasurementProfileLibrary)), IUpdateMeasurementProfileLibrary).Execute()
        End Sub
    End Class
End Namespace
