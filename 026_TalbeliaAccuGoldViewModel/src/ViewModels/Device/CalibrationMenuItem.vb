' Menu entry view model for one calibration, or for a parent item that holds a submenu. The two
' FromCalibration factories copy identity, grouping and label data from either calibration type
' and map its modality onto the IsDiagnostic and IsMammo flags. Command calls back MenuCommand
' with the item itself, so the handler receives the chosen entry.
Imports GalaSoft.MvvmLight.Command

Namespace ViewModels.Device

    Public Class CalibrationMenuItem
        Private ReadOnly _command As RelayCommand

        ''' <summary>
        ''' Object initializers such as those in FromCalibration still run this constructor first,
        ''' so every item, parents included, has a Command.
        ''' </summary>
        Public Sub New()
            _command = New RelayCommand(AddressOf OnCommand)
        End Sub

        Public Property Header As String
        Public Property SubMenuItems As List(Of CalibrationMenuItem)
        Public Property Id As String
        Public Property Group As String
        Public Property Label As String
        Public Property IsMammo As Boolean
        Public Property IsDiagnostic As Boolean
        Public Property MenuCommand As Action(Of CalibrationMenuItem)

        Public ReadOnly Property Command As RelayCommand
            Get
                Return _command
            End Get
        End Property

        ''' <summary>
        ''' Parent items built by the converter have no MenuCommand, so executing their command does
        ''' nothing.
        ''' </summary>
        Private Sub OnCommand()
            If MenuCommand IsNot Nothing Then
                MenuCommand.Invoke(Me)
            End If
        End Sub

        Public Shared Function FromCalibration(calibration As Devices.MultisensorCalibrationAndCorrection,
                                               action As Action(Of CalibrationMenuItem)) As CalibrationMenuItem
            Return New CalibrationMenuItem With {
                .Header = calibration.LabelWithGroup,
                .Id = calibration.Identifier,
                .Group = calibration.GroupName,
                .Label = calibration.Label,
                .IsDiagnostic = (calibration.Modality = Devices.AccuGold.Definitions.Modality.Diagnostic) OrElse
                                (calibration.Modality = Devices.AccuGold.Definitions.Modality.General),
                .IsMammo = (calibration.Modality = Devices.AccuGold.Definitions.Modality.Mammo),
                .MenuCommand = action
            }
        End Function

        Public Shared Function FromCalibration(calibration As Astatine.Yukon.YukonCalibration,
                                               action As Action(Of CalibrationMenuItem)) As CalibrationMenuItem
            Return New CalibrationMenuItem With {
                .Header = calibration.LabelWithGroup,
                .Id = calibration.Id,
                .Group = calibration.GroupName,
                .Label = calibration.Label,
                .IsDiagnostic = (calibration.Modality = "Diagnostic" OrElse calibration.Modality = "General" OrElse calibration.Modality = "CT"),
                .IsMammo = (calibration.Modality = "Mammo"),
                .MenuCommand = action
            }
        End Function

    End Class

End Namespace
