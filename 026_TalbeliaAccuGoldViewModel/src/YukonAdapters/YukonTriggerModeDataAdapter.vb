' Turns trigger-mode change events into YukonTriggerModeChangedMessage broadcasts on the default
' messenger. Each event's raw data is converted to a YukonTriggerMode by reading its
' "DgTriggerMode" entry. Automatic is the fallback for empty data, a missing entry, or a value
' that does not parse. The event subscription made in the constructor stays active until Dispose.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.Astatine.Yukon
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.Yukon.YukonClient.Contracts

Namespace YukonAdapters
    Public Class YukonTriggerModeDataAdapter
        Implements IDisposable

        ''' <summary>
        ''' Key of the raw result that carries the trigger mode.
        ''' </summary>
        Private Const DgTriggerModeIdentifier As String = "DgTriggerMode"
        Private ReadOnly _triggerModeOwner As IReportTriggerModeData
        Private disposedValue As Boolean

#Region "Public Interface"

        Public Sub New(triggerModeOwner As IReportTriggerModeData)
            ' Rejecting null here ensures the subscription below always has a source.
            If triggerModeOwner Is Nothing Then
                Throw New ArgumentNullException(NameOf(triggerModeOwner))
            End If
            _triggerModeOwner = triggerModeOwner
            AddHandler _triggerModeOwner.TriggerModeDataChanged, AddressOf OnTriggerModeChangedEvent
        End Sub

#End Region

#Region "Event Implementations"

        Private Sub OnTriggerModeChangedEvent(sender As Object, e As YukonDataEventArgs)
            Dim triggerMode As YukonTriggerMode = Convert(e.Results)
            Messenger.Default.Send(New YukonTriggerModeChangedMessage(triggerMode))
        End Sub

        Private Shared Function Convert(data As YukonDataDictionary) As YukonTriggerMode
            ' Automatic is the result for every case that yields no parsed value.
            Dim triggerMode As YukonTriggerMode = YukonTriggerMode.Automatic

            ' Empty data skips the raw-result conversion entirely.
            If 0 = data.Count Then
                Return triggerMode
            End If

            Dim resultOut As ReadOnlyRawResultDictionary = (New YukonDataToRawResultsConverter).Convert(data)
            If Not resultOut.ContainsKey(DgTriggerModeIdentifier) Then
                Return triggerMode
            End If

            ' Enum.TryParse accepts a member name or a numeric string and, by default, matches
            ' names case-sensitively. On failure it writes the enum's zero value into triggerMode,
            ' so the next line restores Automatic explicitly. For example, an unrecognized name
            ' returns False and ends as Automatic.
            If Not [Enum].TryParse(Of YukonTriggerMode)(CStr(resultOut(DgTriggerModeIdentifier).Result), triggerMode) Then
                triggerMode = YukonTriggerMode.Automatic
            End If
            Return triggerMode
        End Function

#End Region

#Region "IDispose"

        ''' <summary>
        ''' Removes the handler only on the first call with disposing True. The flag is set either
        ''' way, so repeated calls do nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not disposedValue Then
                If disposing Then
                    If _triggerModeOwner IsNot Nothing Then
                        RemoveHandler _triggerModeOwner.TriggerModeDataChanged, AddressOf OnTriggerModeChangedEvent
                    End If
                End If
            End If

            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub

#End Region

    End Class
End Namespace
