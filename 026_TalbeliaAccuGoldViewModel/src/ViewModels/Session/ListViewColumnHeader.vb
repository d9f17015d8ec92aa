' Presents one measurement column of a list grid, built around a MeasurementItemIdentifierTriple
' whose item type and sensor type supply the header labels and, through ItemTypeToUnitConverter
' and the list formats, the unit label. Whether the column is shown is kept in IsActive. Setting
' IsActive publishes add-and-scroll or remove messages on the given messenger, so the grid reacts
' without holding a reference to this header. AddColumnToGrid and RemoveColumnFromGrid change the
' same flag but send only the add or remove message. DisplayIndex tracks the column's position and
' goes back to -1 when the column is deactivated through IsActive.
Imports GalaSoft.MvvmLight
Imports Obdedex.MeasurementFramework.Converters
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModels.Session
    Public Class ListViewColumnHeader
        Inherits ViewModelBase
        Private _triple As MeasurementItemIdentifierTriple
        ''' <summary>
        ''' Each header has its own converter instance, and UnitLabel asks it for the unit text of
        ''' the item type.
        ''' </summary>
        Private _unitConverter As New ItemTypeToUnitConverter

        Private _isActive As Boolean
        ''' <summary>
        ''' -1 means the column has no position in the grid; the short constructor starts with it
        ''' and deactivation through IsActive resets to it.
        ''' </summary>
        Private _displayIndex As Integer

        Public ReadOnly Property ItemTypeLabel As String
            Get
                Return _triple.ItemType.LabelResource.LabelShort
            End Get
        End Property

        Public ReadOnly Property ItemTypeLabelLong As String
            Get
                Return _triple.ItemType.LabelResource.Label
            End Get
        End Property

        Public ReadOnly Property CombinedLabel As String
            Get
                ' Joins the long item label with the short sensor label in parentheses. For
                ' example, item label A and sensor label B give "A (B)"; a blank or whitespace
                ' sensor label leaves just A.
                Dim labelText = ItemTypeLabelLong
                If Not String.IsNullOrWhiteSpace(SensorTypeLabel) Then labelText += " (" & SensorTypeLabel & ")"
                Return labelText
            End Get
        End Property

        Public ReadOnly Property SensorTypeLabel As String
            Get
                Return _triple.SensorType.LabelResource.LabelShort
            End Get
        End Property

        Public ReadOnly Property SensorTypeLabelLong As String
            Get
                Return _triple.SensorType.LabelResource.LabelLong
            End Get
        End Property

        Public ReadOnly Property Triple As MeasurementItemIdentifierTriple
            Get
                Return _triple
            End Get
        End Property

        Public ReadOnly Property UnitLabel As String
            Get
                ' Only the item type and the list formats reach the converter, so the sensor type
                ' has no effect on the unit, and the result is cast to String.
                Return CStr(_unitConverter.Convert(_triple.ItemType, Nothing, ListFormatFactory.ListFormats, Nothing))
            End Get
        End Property

        Public Property IsActive As Boolean
            Get
                Return _isActive
            End Get
            Set(value As Boolean)
                ' The field is stored before notifying so bindings read the new value.
                ' OnIsActiveChanged runs even when the value is unchanged, so setting True twice
                ' sends the add messages twice.
                _isActive = value
                RaisePropertyChanged("IsActive")
                OnIsActiveChanged()
            End Set
        End Property

        Public Property DisplayIndex As Integer
            Get
                Return _displayIndex
            End Get
            Set(value As Integer)
                _displayIndex = value
                RaisePropertyChanged("DisplayIndex")
            End Set
        End Property


        Public Sub New(triple As MeasurementItemIdentifierTriple, messenger As GalaSoft.MvvmLight.Messaging.IMessenger)
            ' A header built this way starts inactive with DisplayIndex -1.
            Me.New(triple, False, -1, messenger)
        End Sub

        Public Sub New(triple As MeasurementItemIdentifierTriple, isActive As Boolean, displayIndex As Integer, messenger As GalaSoft.MvvmLight.Messaging.IMessenger)
            MyBase.New(messenger)
            ' The fields are set directly, so building an active header sends no messages; the
            ' grid only learns of it through later IsActive changes or AddColumnToGrid.
            _triple = triple
            _isActive = isActive
            _displayIndex = displayIndex
        End Sub

        Public Overrides Function ToString() As String
            ' Unlike CombinedLabel, this uses the short item label and skips only an empty or
            ' Nothing sensor label, so a whitespace sensor label still produces parentheses.
            Dim label = ItemTypeLabel

            Dim combinedLabel = New System.Text.StringBuilder(label)
            If Not String.IsNullOrEmpty(SensorTypeLabel) Then
                combinedLabel.Append(" (" & SensorTypeLabel & ")")
            End If

            Return combinedLabel.ToString()
        End Function

        Private Sub OnIsActiveChanged()
            ' The add message is sent before the scroll message so the column exists before the
            ' grid is asked to bring it into view.
            If _isActive = True Then
                'Send message that new column should be added to the grid
                MessengerInstance.Send(Of AddColumnMessage)(New AddColumnMessage(Me))

                'Scroll to new column in the grid
                MessengerInstance.Send(Of ScrollColumnIntoViewMessage)(New ScrollColumnIntoViewMessage(Me))
            Else
                'Send message that added column should be removed from the grid
                MessengerInstance.Send(Of RemoveColumnMessage)(New RemoveColumnMessage(Me))
                'Reset column DisplayIndex.
                _displayIndex = -1
                RaisePropertyChanged("DisplayIndex")
            End If
        End Sub

        Public Sub AddColumnToGrid()
            ' This bypasses the IsActive setter, so no scroll message is sent and DisplayIndex
            ' keeps its value.
            _isActive = True
            RaisePropertyChanged("IsActive")

            MessengerInstance.Send(Of AddColumnMessage)(New AddColumnMessage(Me))
        End Sub

        Public Sub RemoveColumnFromGrid()
            ' This also bypasses the setter, so DisplayIndex is not reset to -1 here, unlike
            ' deactivation through IsActive.
            _isActive = False
            RaisePropertyChanged("IsActive")

            MessengerInstance.Send(Of RemoveColumnMessage)(New RemoveColumnMessage(Me))
        End Sub

    End Class
End Namespace
