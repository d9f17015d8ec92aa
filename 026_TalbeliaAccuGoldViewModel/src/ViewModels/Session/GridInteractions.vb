' Connects the session's data grid view to its view model and to messenger traffic. Each
' InteractionRequest, created once in the constructor, is a channel the view answers. Public
' methods raise requests directly for scrolling, unit settings and cell selection. Messenger
' messages received between ActivateInteractions and DeactivateInteractions are relayed to the
' matching request: column additions, removals and column scrolls pass through unchanged, while
' unit-format and unit-position messages become settings updates and table refreshes.
Imports System.Windows.Controls
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages

Namespace ViewModels.Session
    Public Class GridInteractions
        Inherits ViewModelBase

#Region "FIELDS"
        Private Shared ReadOnly Log As New Logger(GetType(GridInteractions).FullName)
#End Region

#Region "PROPERTIES"
        ''' <summary>
        ''' Raised only from OnAddColumn, carrying the incoming messenger message.
        ''' </summary>
        Private _addColumnRequest As InteractionRequest(Of AddColumnMessage)
        Public ReadOnly Property AddColumnRequest() As InteractionRequest(Of AddColumnMessage)
            Get
                Return _addColumnRequest
            End Get
        End Property

        Private _removeColumnRequest As InteractionRequest(Of RemoveColumnMessage)
        Public ReadOnly Property RemoveColumnRequest() As InteractionRequest(Of RemoveColumnMessage)
            Get
                Return _removeColumnRequest
            End Get
        End Property

        Private _clearColumnsRequest As InteractionRequest(Of ClearColumnsMessage)
        Public ReadOnly Property ClearColumnsRequest() As InteractionRequest(Of ClearColumnsMessage)
            Get
                Return _clearColumnsRequest
            End Get
        End Property

        Private _updateUnitSettingsRequest As InteractionRequest(Of UpdateUnitSettingsMessage)
        Public ReadOnly Property UpdateUnitSettingsRequest() As InteractionRequest(Of UpdateUnitSettingsMessage)
            Get
                Return _updateUnitSettingsRequest
            End Get
        End Property

        ''' <summary>
        ''' Raised after unit format or unit position changes so the view redraws cells with the
        ''' current setting.
        ''' </summary>
        Private _refreshTableRequest As InteractionRequest(Of RefreshTableMessage)
        Public ReadOnly Property RefreshTableRequest() As InteractionRequest(Of RefreshTableMessage)
            Get
                Return _refreshTableRequest
            End Get
        End Property

        Private _scrollMeasurementIntoViewRequest As InteractionRequest(Of ScrollMeasurementIntoViewMessage)
        Public ReadOnly Property ScrollMeasurementIntoViewRequest() As InteractionRequest(Of ScrollMeasurementIntoViewMessage)
            Get
                Return _scrollMeasurementIntoViewRequest
            End Get
        End Property

        Private _scrollColumnIntoViewRequest As InteractionRequest(Of ScrollColumnIntoViewMessage)
        Public ReadOnly Property ScrollColumnIntoViewRequest() As InteractionRequest(Of ScrollColumnIntoViewMessage)
            Get
                Return _scrollColumnIntoViewRequest
            End Get
        End Property

        ''' <summary>
        ''' GetSelectedMeasurements reads SelectedCells from the message handed to its callback.
        ''' </summary>
        Private _getSelectedCellsRequest As InteractionRequest(Of GetSelectedCellsMessage)
        Public ReadOnly Property GetSelectedCellsRequest() As InteractionRequest(Of GetSelectedCellsMessage)
            Get
                Return _getSelectedCellsRequest
            End Get
        End Property

        Private _selectRowCellsRequest As InteractionRequest(Of SelectRowCellsMessage)
        Public ReadOnly Property SelectRowCellsRequest() As InteractionRequest(Of SelectRowCellsMessage)
            Get
                Return _selectRowCellsRequest
            End Get
        End Property

#End Region

#Region "CONSTRUCTOR"
        ''' <summary>
        ''' The messenger goes to ViewModelBase and is the one ActivateInteractions registers with;
        ''' every request exists once construction finishes.
        ''' </summary>
        Public Sub New(messenger As IMessenger)
            MyBase.New(messenger)
            InitInteractions()
        End Sub

        Private Sub InitInteractions()
            _addColumnRequest = New InteractionRequest(Of AddColumnMessage)()
            _removeColumnRequest = New InteractionRequest(Of RemoveColumnMessage)()
            _clearColumnsRequest = New InteractionRequest(Of ClearColumnsMessage)()
            _updateUnitSettingsRequest = New InteractionRequest(Of UpdateUnitSettingsMessage)()
            _refreshTableRequest = New InteractionRequest(Of RefreshTableMessage)()
            _scrollMeasurementIntoViewRequest = New InteractionRequest(Of ScrollMeasurementIntoViewMessage)()
            _scrollColumnIntoViewRequest = New InteractionRequest(Of ScrollColumnIntoViewMessage)()
            _getSelectedCellsRequest = New InteractionRequest(Of GetSelectedCellsMessage)()
            _selectRowCellsRequest = New InteractionRequest(Of SelectRowCellsMessage)()
        End Sub
#End Region

#Region "METHODS"
        Public Sub ScrollMeasurementIntoView(measurement As SingleMeasurement)
            ScrollMeasurementIntoViewRequest.Raise(New ScrollMeasurementIntoViewMessage(measurement))
        End Sub

        Public Sub UpdateUnitSettings(includeUnitInCell As Boolean)
            UpdateUnitSettingsRequest.Raise(New UpdateUnitSettingsMessage(includeUnitInCell))
        End Sub

        ''' <summary>
        ''' Results are collected inside the Raise callback, so the list is filled only if the
        ''' callback runs before Raise returns; otherwise an empty list comes back. Each selected
        ''' cell adds its row item, so a row with three selected cells appears three times, and an
        ''' item that is not a SingleMeasurement adds Nothing.
        ''' </summary>
        Public Function GetSelectedMeasurements() As IEnumerable(Of SingleMeasurement)
            Dim measurements As New List(Of SingleMeasurement)()
            GetSelectedCellsRequest.Raise(New GetSelectedCellsMessage(), Sub(msg)
                                                                             For Each cell As DataGridCellInfo In msg.SelectedCells
                                                                                 measurements.Add(TryCast(cell.Item, SingleMeasurement))
                                                                             Next
                                                                         End Sub)
            Return measurements
        End Function

        Public Sub SelectRowCells(measurement As SingleMeasurement)
            SelectRowCellsRequest.Raise(New SelectRowCellsMessage(measurement))
        End Sub

        ''' <summary>
        ''' Until this is called, no messenger messages reach the grid; the five registrations here
        ''' must match the five unregistrations in DeactivateInteractions, same message types and
        ''' handlers, or a handler stays attached.
        ''' </summary>
        Public Sub ActivateInteractions()
            MessengerInstance.Register(Of AddColumnMessage)(Me, AddressOf OnAddColumn)
            MessengerInstance.Register(Of RemoveColumnMessage)(Me, AddressOf OnRemoveColumn)
            MessengerInstance.Register(Of UnitFormatChangedMessage)(Me, AddressOf OnUnitFormatChanged)
            MessengerInstance.Register(Of ChangeListViewUnitPositionMessage)(Me, AddressOf OnChangeListViewUnitPosition)
            MessengerInstance.Register(Of ScrollColumnIntoViewMessage)(Me, AddressOf OnScrollColumnIntoView)
        End Sub

        ''' <summary>
        ''' Removes the registrations made by ActivateInteractions, after which relayed column and
        ''' unit messages stop reaching the view.
        ''' </summary>
        Public Sub DeactivateInteractions()
            MessengerInstance.Unregister(Of AddColumnMessage)(Me, AddressOf OnAddColumn)
            MessengerInstance.Unregister(Of RemoveColumnMessage)(Me, AddressOf OnRemoveColumn)
            MessengerInstance.Unregister(Of UnitFormatChangedMessage)(Me, AddressOf OnUnitFormatChanged)
            MessengerInstance.Unregister(Of ChangeListViewUnitPositionMessage)(Me, AddressOf OnChangeListViewUnitPosition)
            MessengerInstance.Unregister(Of ScrollColumnIntoViewMessage)(Me, AddressOf OnScrollColumnIntoView)
        End Sub
#End Region

#Region "EVENTHANDLER"
        ''' <summary>
        ''' Messenger messages are forwarded as they are, so the view receives the same message
        ''' object the sender posted.
        ''' </summary>
        Private Sub OnAddColumn(msg As AddColumnMessage)
            AddColumnRequest.Raise(msg)
        End Sub

        Private Sub OnRemoveColumn(msg As RemoveColumnMessage)
            RemoveColumnRequest.Raise(msg)
        End Sub

        Private Sub OnScrollColumnIntoView(msg As ScrollColumnIntoViewMessage)
            ScrollColumnIntoViewRequest.Raise(msg)
        End Sub

        ''' <summary>
        ''' The message content is not read; any unit format change just triggers a full table
        ''' refresh.
        ''' </summary>
        Private Sub OnUnitFormatChanged(msg As UnitFormatChangedMessage)
            Log.Enter()
            RefreshTableRequest.Raise(New RefreshTableMessage())
        End Sub

        ''' <summary>
        ''' AtValue means the unit is shown inside each cell (True); any other position sends False.
        ''' The settings update is raised before the refresh so the redraw uses the new setting.
        ''' </summary>
        Private Sub OnChangeListViewUnitPosition(msg As ChangeListViewUnitPositionMessage)
            If msg.Content = UnitPosition.AtValue Then
                UpdateUnitSettingsRequest.Raise(New UpdateUnitSettingsMessage(True))
            Else
                UpdateUnitSettingsRequest.Raise(New UpdateUnitSettingsMessage(False))
            End If

            RefreshTableRequest.Raise(New RefreshTableMessage())
        End Sub
#End Region

    End Class
End Namespace
