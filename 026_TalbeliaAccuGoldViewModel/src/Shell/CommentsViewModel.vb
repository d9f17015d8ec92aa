' Keeps a free-text comment in step with the selected measurement. Text entered by the user goes
' through the Text setter, which writes it to the selected measurement through a
' MeasurementWrapper. When no measurement is selected, the setter keeps the text as the initial
' comment for the session's first measurement. On a selection change, model and device events
' reload the enabled state and text. Just before a selection change, they ask the UI for its
' current text so it is saved first. When a measurement finishes, it receives the initial comment
' or the previous measurement's comment, and an append command inserts a blank labelled template.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Threading
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Measurement
Imports Talbelia.Devices
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Device

Namespace Shell

    Partial Public Class CommentsViewModel
        Inherits ViewModelBase

        ''' <summary>
        ''' Property names passed to RaisePropertyChanged; a binding only updates if the name
        ''' matches the property exactly.
        ''' </summary>
        Public Const IsEnabledPN = "IsEnabled"
        Public Const TextPN = "Text"
        Public Const HasCommentPN = "HasComment"
        Public Const CarryCommentOverPN = "CarryCommentOver"

        Private _isEnabled As Boolean = False
        Private _text As String
        Private _hasComment As Boolean
        Private _carryCommentOver As Boolean

        ''' <summary>
        ''' Comment entered while no measurement was selected; ApplyInitialCommentToNewMeasurement
        ''' assigns it when the session's first measurement finishes.
        ''' </summary>
        Private _initialText As String

        Private WithEvents _model As Model
        Private WithEvents _device As AccuGoldDeviceBase

        ''' <summary>
        ''' Key of the user-comment item inside a measurement's item collection;
        ''' MeasurementHasComment looks it up to tell whether a measurement carries a comment.
        ''' </summary>
        Private ReadOnly _textTriple As New MeasurementItemIdentifierTriple(ItemTypes.UserComment, Sensors.Null, DeviceTypes.AccuGoldDevice)

        ''' <summary>
        ''' Information whether and how the AppendSnippet command can be invoked
        ''' </summary>
        Private _appendSnippetCommand As UICommand

        ''' <summary>
        ''' Fills the Text with an empty Snippet if the text is empty;
        ''' Adds a Nextline plus snippent if the text is NOT empty
        ''' </summary>
        Public ReadOnly Property AppendSnippetCommand() As UICommand
            Get
                Return _appendSnippetCommand
            End Get
        End Property
#Region "Command Stuff"

        ''' <summary>
        ''' Fills the Text with an empty Snippet if the text is empty;
        ''' Otherwise adds the snippets
        ''' </summary>
        Private Sub AppendSnippet()
            ' Blank or whitespace-only text is replaced by the template. Text ending in CR LF gets
            ' the template directly. Otherwise a CR LF is inserted first, so "abc" becomes "abc",
            ' a line break, then the template. The field is written directly, so this step neither
            ' writes to the measurement nor recomputes HasComment.
            If String.IsNullOrWhiteSpace(_text) Then
                _text = CommentSnippet.Print()
            ElseIf _text.EndsWith(vbCrLf) Then
                _text += CommentSnippet.Print()
            Else
                _text += vbCrLf + CommentSnippet.Print()
            End If
            RaisePropertyChanged(TextPN)
        End Sub

        ''' <summary>
        ''' Disabled as soon as any one label occurs anywhere in the text, so typing "Notes: " by
        ''' hand also disables the command.
        ''' </summary>
        Private Function CanAppendSnippet() As Boolean
            ''' Interpretation: ALL snippets where appended exactly once
            If _text.Contains(CommentSnippet.Location) OrElse
               _text.Contains(CommentSnippet.Generator) OrElse
               _text.Contains(CommentSnippet.SensorPosition) OrElse
               _text.Contains(CommentSnippet.Kvp) OrElse
               _text.Contains(CommentSnippet.mAmAs) OrElse
               _text.Contains(CommentSnippet.Time) OrElse
               _text.Contains(CommentSnippet.SDD) OrElse
               _text.Contains(CommentSnippet.Filt) OrElse
               _text.Contains(CommentSnippet.Mode) OrElse
               _text.Contains(CommentSnippet.Notes) Then
                Return False
            Else
                Return True
            End If
        End Function

#End Region


        ''' <summary>
        ''' Raises the change notification on every set, even when the value is unchanged.
        ''' </summary>
        Public Property IsEnabled As Boolean
            Get
                Return _isEnabled
            End Get
            Set(ByVal value As Boolean)
                _isEnabled = value
                RaisePropertyChanged(IsEnabledPN)
            End Set
        End Property

        ''' <summary>
        ''' Order matters: the field is stored first, then pushed to the measurement (or kept as
        ''' initial text), then bindings are notified and HasComment is recomputed from the new
        ''' value.
        ''' </summary>
        Public Property Text As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
                AssignCommentToMeasurement(value)

                RaisePropertyChanged(TextPN)
                UpdateHasComment()
            End Set
        End Property

        ''' <summary>
        ''' With no selected measurement the comment goes to _initialText only; it is not written
        ''' anywhere else until a first measurement finishes.
        ''' </summary>
        Private Sub AssignCommentToMeasurement(ByVal comment As String)
            Dim measurement = _model.SelectedMeasurement
            If measurement Is Nothing Then
                _initialText = comment
                Return
            End If

            AssignCommentToMeasurementIfisDifferent(comment, measurement)
        End Sub


        ''' <summary>
        ''' Writes only when the text differs from the comment already read from the selected
        ''' measurement, so re-assigning the same text does not set it again.
        ''' </summary>
        Private Sub AssignCommentToMeasurementIfisDifferent(ByVal comment As String, ByVal measurement As SingleMeasurement)
            Dim measComment As String = TryGetCommentFromCurrentMeasurement()
            If comment <> measComment Then
                Dim wrapper = New MeasurementWrapper(measurement, _device)
                wrapper.SetUserComment(comment)
            End If
        End Sub

        ''' <summary>
        ''' Sets the text without writing back to the measurement; used when loading from a
        ''' measurement, so loading never triggers a write.
        ''' </summary>
        Private WriteOnly Property TextInternal As String
            Set(ByVal value As String)
                _text = value
                RaisePropertyChanged(TextPN)
                UpdateHasComment()
            End Set
        End Property


        Public Property HasComment As Boolean
            Get
                Return _hasComment
            End Get
            Private Set(ByVal value As Boolean)
                _hasComment = value
                RaisePropertyChanged(HasCommentPN)
            End Set
        End Property

        Public Property CarryCommentOver As Boolean
            Get
                Return _carryCommentOver
            End Get
            Set(ByVal value As Boolean)
                _carryCommentOver = value
                RaisePropertyChanged(CarryCommentOverPN)
            End Set
        End Property


#Region "Constructors"
        ''' <summary>
        ''' Design-time constructor: model and device stay Nothing, so Update is not called here.
        ''' </summary>
        Public Sub New()
            InitDesignTime()
            InitCommands()
        End Sub

        ''' <summary>
        ''' Update reads the model and device, so both must be non-null; the command is created
        ''' first so it exists when bindings see the initial state.
        ''' </summary>
        Public Sub New(ByVal model As Model, ByVal device As AccuGoldDeviceBase)

            _model = model
            _device = device

            InitCommands()

            Update()
        End Sub


#End Region

        Private Sub InitDesignTime()
            IsEnabled = True
            TextInternal = "Dummy Comment"
            HasComment = True
        End Sub

        Private Sub InitCommands()
            ''' Create Commands.
            Dim appendSnippetRelayCommand = New RelayCommand(Sub()
                                                                 AppendSnippet()
                                                             End Sub,
                                                             Function() CanAppendSnippet())
            _appendSnippetCommand = New UICommand(appendSnippetRelayCommand, "", My.Resources.ViewModelResources.CommandTooltipAppendSnippetToComment, True)
        End Sub

        Private Sub Update()
            UpdateIsEnabled()
            UpdateText()
            UpdateHasComment()
        End Sub

        ''' <summary>
        ''' Checks run in order: a device in the error state disables editing regardless of
        ''' selection, no selection enables it (text then goes to _initialText), a measurement not
        ''' yet Done disables it, and a Done one enables it.
        ''' </summary>
        Private Sub UpdateIsEnabled()
            Dim measurement = _model.SelectedMeasurement
            If (_device.DeviceState = DeviceState.ErrorState) Then
                IsEnabled = False
            ElseIf (measurement Is Nothing) Then
                IsEnabled = True
            ElseIf (measurement.MeasurementState <> MeasurementState.Done) Then
                IsEnabled = False
            Else
                IsEnabled = True
            End If


        End Sub

        ''' <summary>
        ''' Any exception while reading the comment leaves the text empty rather than failing the
        ''' update.
        ''' </summary>
        Private Sub UpdateText()
            Try
                TextInternal = TryGetCommentFromCurrentMeasurement()
            Catch ex As Exception
                TextInternal = String.Empty
            End Try
        End Sub

        Private Function TryGetCommentFromCurrentMeasurement() As String
            Dim measurement = _model.SelectedMeasurement
            If measurement Is Nothing Then
                Return String.Empty
            Else
                Return TryGetCommentFromMeasurement(measurement)
            End If
        End Function


        Private Function MeasurementHasComment(ByVal measurement As SingleMeasurement) As Boolean
            Return measurement.MeasurementItemCollection.Contains(_textTriple)
        End Function

        ''' <summary>
        ''' Reads through Text; Nothing or "" means no comment, but whitespace-only text counts as a
        ''' comment.
        ''' </summary>
        Private Sub UpdateHasComment()
            HasComment = Not String.IsNullOrEmpty(Text)
        End Sub

#Region "Model Event Handling"
        ''' <summary>
        ''' Listener that updates the CommentViewModel if the device state changes
        ''' </summary>
        Private Sub DeviceDeviceStateChanged(ByVal sender As Object, ByVal e As DeviceStateChangedEventArgs) Handles _device.DeviceStateChanged
            UpdateIsEnabled()
        End Sub

        ''' <summary>
        ''' Updates the text
        ''' </summary>
        Private Sub ModelSelectedMeasurementChanged(ByVal sender As Object, ByVal e As SingleMeasurementEventArgs) Handles _model.SelectedMeasurementChanged
            Update()
        End Sub

        ''' <summary>
        ''' Updates the measurement
        ''' </summary>
        Private Sub ModelSelectedMeasurementIsAboutToChange(ByVal sender As Object, ByVal e As SingleMeasurementEventArgs) Handles _model.SelectedMeasurementIsAboutToChange

            ''' we want the CommentViewModel to update the current measurement comment
            ''' therefor we send a message to the UI that it should update the CommentViewModel
            UpdateTextFromUserInterface()
        End Sub

        ''' <summary>
        ''' The callback assigns through the Text setter, so whatever the receiver passes back is
        ''' written to the measurement selected at that moment, before the selection moves on.
        ''' </summary>
        Private Sub UpdateTextFromUserInterface()
            ' Send a message to GetCommentText and give it a callback
            Dim message As New Messages.GetCommentText(Me, Sub(p As String)
                                                               ' set the text
                                                               Text = p
                                                           End Sub)
            Messenger.Default.Send(message)
        End Sub


        ''' <summary>
        ''' Updates the Measurementstate
        ''' </summary>
        Private Sub ModelSelectedMeasurementStateChanged(ByVal sender As Object, ByVal e As SingleMeasurementEventArgs) Handles _model.SelectedMeasurementStateChanged
            ' Only the transition to Done triggers the initial or carried-over comment.
            If e.Measurement.MeasurementState = MeasurementState.Done Then
                NewMeasurementHasFinished()
            End If
        End Sub

#End Region

        Private Sub NewMeasurementHasFinished()
            ' A count of exactly one means the finished measurement is the session's first, so it
            ' gets the text entered before any measurement existed; later ones may inherit from
            ' their predecessor.
            If _model.Session.Measurements.Items.Count = 1 Then
                ApplyInitialCommentToNewMeasurement()
            Else
                CarryPreviousCommentOverToNewMeasurement()
            End If
        End Sub
        Private Sub CarryPreviousCommentOverToNewMeasurement()
            If CanCarryOverToNewMeasurement() Then
                Dim previousMeasurement = GetPreviousMeasurement()
                CopyCommentFromThisMeasurement(previousMeasurement)
            End If
        End Sub

        Private Function CanCarryOverToNewMeasurement() As Boolean
            ' Both conditions are evaluated (And does not short-circuit); carry-over needs an
            ' earlier measurement and the user's CarryCommentOver choice.
            Return (ExistsPreviousMeasurement) And _carryCommentOver
        End Function

        Private Function ExistsPreviousMeasurement() As Boolean
            Return _model.Session.Measurements.Items.Count > 1
        End Function

        Private Function GetPreviousMeasurement() As SingleMeasurement
            Dim newMeasurement As SingleMeasurement = _model.SelectedMeasurement
            ' The previous measurement is the one just before the selected one in the session
            ' list, e.g. selected at index 3 gives item 2.
            Dim previousIndex = _model.Session.Measurements.Items.IndexOf(newMeasurement) - 1
            Return _model.Session.Measurements.Items.Item(previousIndex)
        End Function

        Private Sub CopyCommentFromThisMeasurement(ByVal previousMeasurement As SingleMeasurement)
            ' If the previous measurement has no comment item, the new measurement's text is left
            ' as it is; otherwise assigning Text also writes the copied comment to the selected
            ' measurement.
            If MeasurementHasComment(previousMeasurement) Then
                Dim prevComment As String = TryGetCommentFromMeasurement(previousMeasurement)
                Text = prevComment
            End If
        End Sub
        Private Sub ApplyInitialCommentToNewMeasurement()
            ' Goes through the Text setter, so the stored initial text is written to the
            ' now-selected first measurement.
            Text = _initialText
        End Sub
    End Class

End Namespace
