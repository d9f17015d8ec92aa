' Selectable connection option with a name, legend, interface type and measurement stack, plus a
' call that announces its selection.
Namespace ViewModels.Device.Connection

  Public Interface IAmAConnectionType

    ReadOnly Property Name As String

    ReadOnly Property Legend As String

    ReadOnly Property ConnectionInterface As ConnectionInterfaceType

    ReadOnly Property ConnectionStack As ConnectionMeasurementStack

    Sub NotifyAboutSelection()

  End Interface

End Namespace
