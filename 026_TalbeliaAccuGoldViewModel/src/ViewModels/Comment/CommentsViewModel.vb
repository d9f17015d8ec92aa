' Keeps the comment text of the selected measurement in step with the comment pane. Edits to
' CommentText are sent out as AssignCommentToMeasurementMessage, and a change of selection reloads
' the text from the new measurement through CommentsAccessor. While the comment is pinned, its
' text is kept in _pinnedCommentText and sent to each newly selected measurement that is not
' deleted. Pinning is offered only when the selection is the last element of the session, which is
' learned through a GetSessionElementCountMessage callback. The constructor registers the message
' handlers on Messenger.Default.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.CommandWpf
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Tracking
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Messages.Measurement
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Talbelia.AccuGold.ViewModel.Messages.Session

Namespace ViewModels.Comment
Public Class CommentsViewModel : Inherits ViewModelBase

	Private _appendSnippetCommand As RelayCommand
	Private _commentText As String = String.Empty
	Private _isCommentSet As Boolean
	Private _isCommentVisible As Boolean = False
	Private _isCommentPinned As Boolean
	Private _canPinnComment As Boolean = True
	Private _pinnedCommentText As String

	Public ReadOnly Property AppendSnippetCommand As RelayCommand
		Get
			Return _appendSnippetCommand
		End Get
	End Property

	Public Property CommentText As String
		Get
			Return _commentText
		End Get
		Set
			' Order matters here: the new text is stored and announced first, then sent to the
			' measurement, and only then is IsCommentSet recomputed.
			_commentText = Value
			RaisePropertyChanged(NameOf(CommentText))
			AssignCommentToMeasurement()
			UpdateIsCommentSet(_commentText)

			' The pinned copy is refreshed only while the text is non-empty, so clearing the text
			' while pinned keeps the last non-empty pinned text.
			If (IsCommentPinned AndAlso IsCommentSet) Then
				_pinnedCommentText = _commentText
			End If
		End Set
	End Property

	Public Property IsCommentVisible As Boolean
		Get
			Return _isCommentVisible
		End Get
		Set
			_isCommentVisible = Value
			RaisePropertyChanged(NameOf(IsCommentVisible))
		End Set
	End Property


	Public Property IsCommentSet As Boolean
		Get
			Return _isCommentSet
		End Get
		Private Set
			_isCommentSet = Value
			RaisePropertyChanged(NameOf(IsCommentSet))
		End Set
	End Property

	Public Property IsCommentPinned As Boolean
		Get
			Return _isCommentPinned
		End Get
		Set(value As Boolean)
			' Pinning takes a copy of the current text; unpinning drops it, so a later pin starts
			' from whatever text is current at that moment.
			_isCommentPinned = value
			If (_isCommentPinned) Then
				_pinnedCommentText = _commentText
			Else
				_pinnedCommentText = String.Empty
			End If
			RaisePropertyChanged(NameOf(IsCommentPinned))
		End Set
	End Property

	Public Property CanPinnComment As Boolean
		Get
			Return _canPinnComment
		End Get
		Set(value As Boolean)
			_canPinnComment = value
			RaisePropertyChanged(NameOf(CanPinnComment))
		End Set
	End Property

	Public Sub New()
		InitCommands()
		InitMessaging()
	End Sub

	Private Sub InitCommands()
		_appendSnippetCommand = New TrackingRelayCommand(AddressOf OnAppendSnippet, Function() CanAppendSnippet(), NameOf(CommentsViewModel), "AppendSnippet")
	End Sub

	Private Sub InitMessaging()
		Messenger.Default.Register(Of SelectedMeasurementChangedMessage)(Me, AddressOf OnSelectedMeasurementChanged)
		Messenger.Default.Register(Of ShowCommentPaneMessage)(Me, AddressOf OnShowComment)
		Messenger.Default.Register(Of HideCommentPaneMessage)(Me, AddressOf OnHideComment)
	End Sub

	''' <summary>
	''' Each branch assigns through the CommentText setter, so the result is also sent to the
	''' measurement. For example, "abc" becomes "abc" + vbCrLf + snippet, "abc" + vbCrLf only gets
	''' the snippet, and blank text is replaced by the snippet.
	''' </summary>
	Private Sub OnAppendSnippet()
		If String.IsNullOrWhiteSpace(_commentText) Then
			CommentText = CommentSnippet.Print()
		ElseIf _commentText.EndsWith(vbCrLf) Then
			CommentText += CommentSnippet.Print()
		Else
			CommentText += vbCrLf + CommentSnippet.Print()
		End If

	End Sub

	Private Function CanAppendSnippet() As Boolean
		Return CommentSnippet.CanAppend(_commentText)
	End Function

	Private Sub AssignCommentToMeasurement()
		Log.Log(LogLevel.Debugging, "New comment was set to {0}", _commentText)
		Messenger.Default.Send(New AssignCommentToMeasurementMessage(_commentText))
	End Sub
	Private Sub AssignPinnedCommentToMeasurement()
		Log.Log(LogLevel.Debugging, "New pinned comment was set to {0}", _pinnedCommentText)
		Messenger.Default.Send(New AssignCommentToMeasurementMessage(_pinnedCommentText))
	End Sub

	Private Sub UpdateIsCommentSet(comment As String)
		' Whitespace-only text counts as set here, although OnAppendSnippet treats it as blank.
		If String.IsNullOrEmpty(comment) Then
			IsCommentSet = False
		Else
			IsCommentSet = True
		End If
	End Sub

	Private Sub OnSelectedMeasurementChanged(message As SelectedMeasurementChangedMessage)

		' The index stays -1 when no measurement is selected, which is still passed to the pin
		' check below.
		Dim measurementIndex As Integer = -1
		Dim measurement As SingleMeasurement = message.Content

		With measurement
			If measurement IsNot Nothing Then
				measurementIndex = .Index

				If _isCommentPinned Then
					If (.MeasurementState <> MeasurementState.MeasurementDeleted) Then
						AssignPinnedCommentToMeasurement()
					End If
				Else
					' Without a pin, the current text is pushed only to the measurement at index
					' 0. This runs before the reload below, so _commentText still holds the
					' previously shown text.
					If (measurementIndex = 0 AndAlso .MeasurementState <> MeasurementState.MeasurementDeleted) Then
						AssignCommentToMeasurement()
					End If
				End If
			End If
		End With

		' The field is written directly rather than through the setter, so loading a measurement's
		' comment sends no assign message and leaves the pinned text untouched.
		UpdateCommentFromMeasurement(measurement)
		CheckIfSelectedMeasurementIsLastElementInSession(measurementIndex)
	End Sub

	Private Sub UpdateCommentFromMeasurement(measurement As SingleMeasurement)
		_commentText = CommentsAccessor.TryGetCommentFromMeasurement(measurement)
		RaisePropertyChanged(NameOf(CommentText))
		UpdateIsCommentSet(_commentText)
	End Sub

	Private Sub OnHideComment(msg As HideCommentPaneMessage)
		IsCommentVisible = False
	End Sub

	Private Sub OnShowComment(msg As ShowCommentPaneMessage)
		IsCommentVisible = True
	End Sub
	Private Sub CheckIfSelectedMeasurementIsLastElementInSession(index As Integer)
		' For a later element, CanPinnComment first mirrors the pin state, and the callback may
		' then overwrite it.
		If (index > 0) Then CanPinnComment = _isCommentPinned

		MessengerInstance.Send(New GetSessionElementCountMessage(
							        Sub(count As Integer)
										' For example, with a count of 5, index 4 allows pinning
										' and index 2 does not; index -1 matches only a count of
										' 0.
										CanPinnComment = (index = count - 1)
							        End Sub))
	End Sub

#Region "Fields"
	Private Shared ReadOnly Log As Logger = New Logger(GetType(CommentsViewModel).FullName)
#End Region
End Class
End Namespace
