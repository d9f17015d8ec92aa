' Places the main application window beside an Excel window, and back again, in answer to three
' messenger messages. The constructor registers the message handlers. Initialize must supply the
' main window before any handler runs, or the handler throws NotInitializedException. Entering
' companion mode gets an Excel window from the factory only when none is held yet. It wraps that
' window in ExcelWindowAdapter so the companion can treat it like any other window. Leaving
' companion mode also gets a window if none is held, then exits and releases it. Each path sends a
' "Companion Mode" telemetry event whose Toggle value tells the paths apart.
Imports GalaSoft.MvvmLight.Messaging
Imports Talbelia.AccuGold.ViewModel.Messages.Navigation
Imports Obdedex.BuildingBlocks.ExcelWrapper
Imports Talbelia.Astatine.Companion
Imports Obdedex.BuildingBlocks.Telemetry
Imports System.IO
Imports System.Windows

Namespace Helpers
    Public Class ExcelCompanionManager

        ''' <summary>
        ''' Does the actual arrangement; it receives both windows on every enter and exit call.
        ''' </summary>
        Private ReadOnly _companion As WindowCompanion
        Private _excelFactory As ICreateAExcelInstance
        Private _accugoldWindow As Window
        ''' <summary>
        ''' Stays Nothing until a request gets Excel. It is set back to Nothing after leaving
        ''' companion mode, so the next entry gets a new instance.
        ''' </summary>
        Private _excelWindow As ExcelWindowAdapter

        Public Sub New()
            ' The innermost factory gets the path of a template file in the SetupContent folder
            ' beside the application. GrabExcelInstance later checks whether a new instance has a
            ' workbook of that name open.
            Me.New(New WindowCompanion, New RunningExcelInstanceFactory(New NewExcelInstanceFactory(Path.Combine(My.Application.Info.DirectoryPath, "SetupContent", "AG3 Companion Mode.xltx"))))
        End Sub

        Public Sub New(windowCompanion As WindowCompanion, excelFactory As ICreateAExcelInstance)
            _companion = windowCompanion
            _excelFactory = excelFactory
            ' These registrations on Messenger.Default are the only entry points that change the
            ' window arrangement.
            Messenger.Default.Register(Of RequestCompanionWindowArrangementMessage)(Me, AddressOf OnRequestCompanionWindowArrangement)
            Messenger.Default.Register(Of RequestCompanionWindowArrangementOnAppStartMessage)(Me, AddressOf OnRequestCompanionWindowArrangementOnAppStart)
            Messenger.Default.Register(Of RequestNormalWindowArrangementMessage)(Me, AddressOf OnRequestNormalWindowArrangement)
        End Sub

        ''' <summary>
        ''' Must run before any arrangement message is handled, because every handler throws while
        ''' this window is Nothing.
        ''' </summary>
        Public Sub Initialize(mainWindow As Window)
            _accugoldWindow = mainWindow
        End Sub

        Private Sub OnRequestCompanionWindowArrangement(msg As RequestCompanionWindowArrangementMessage)
            ' "On" marks a user toggle and "AppStartOn" marks the startup path. GrabExcelInstance
            ' may add Warning or Error keys to this same dictionary.
            Dim telemetryDictionary As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
                {"Toggle", "On"}
            }

            RequestCompanionWindowArrangement(telemetryDictionary)
        End Sub

        Private Sub OnRequestCompanionWindowArrangementOnAppStart(msg As RequestCompanionWindowArrangementOnAppStartMessage)
            Dim telemetryDictionary As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
                {"Toggle", "AppStartOn"}
            }

            RequestCompanionWindowArrangement(telemetryDictionary)
        End Sub

        Private Sub RequestCompanionWindowArrangement(telemetryData As Dictionary(Of String, String))
            ' Checked before getting Excel, so a manager that was never initialized does not start
            ' an Excel instance.
            If _accugoldWindow Is Nothing Then Throw New NotInitializedException()

            ' Reuses a window already held, so repeated On requests do not create more instances.
            If _excelWindow Is Nothing Then GrabExcelInstance(telemetryData)

            _companion.EnterCompanionMode(_accugoldWindow, _excelWindow)
            ' Sent only after EnterCompanionMode returns. If getting Excel failed, the Catch in
            ' GrabExcelInstance has already sent the event with an Error key.
            Telemetry.Current.TrackEvent("Companion Mode", telemetryData)
        End Sub

        Private Sub OnRequestNormalWindowArrangement(msg As RequestNormalWindowArrangementMessage)
            If _accugoldWindow Is Nothing Then Throw New NotInitializedException()

            Dim telemetryDictionary As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
                {"Toggle", "Off"}
            }

            ' ExitCompanionMode needs an Excel window, so one is obtained here if none is held,
            ' and it is released again right after.
            If _excelWindow Is Nothing Then GrabExcelInstance(telemetryDictionary)

            _companion.ExitCompanionMode(_accugoldWindow, _excelWindow)
            ' Releasing after the exit means the next On request gets Excel again through the
            ' factory.
            ReleaseExcelInstance()
            Telemetry.Current.TrackEvent("Companion Mode", telemetryDictionary)
        End Sub

        Private Sub GrabExcelInstance(telemetryData As Dictionary(Of String, String))
            Try
                Messenger.Default.Send(New Messages.ShowWaitCursorMessage())
                Dim iExcelWindow As IAmAExcelWindow = _excelFactory.CreateExcelWindow()

                ' A new instance without the template workbook open is reported to the user with a
                ' failure toast that needs confirmation. The window is still wrapped and used
                ' afterwards.
                If iExcelWindow.IsNewInstance AndAlso Not iExcelWindow.IsWorkBookOpen("AG3 Companion Mode") Then
                    Dim toastModel As New Toast.ToastFail(My.Resources.ViewModelResources.Toast_CompanionMode_ExcelTemplateNotFound, Toast.ToastClosingMode.WithUserConfirmation())
                    ' Hidden before the toast appears. The Finally block sends the same message
                    ' again, so the cursor is hidden on every path.
                    Messenger.Default.Send(New Messages.HideWaitCursorMessage())
                    Messenger.Default.Send(New Messages.ShowToastMessage(toastModel))
                    ' The dictionary is new for each request, so this key is added at most once
                    ' per call.
                    telemetryData.Add("Warning", "ExcelTemplateNotFound")
                End If

                _excelWindow = New ExcelWindowAdapter(iExcelWindow)
            Catch e As Exception
                ' Records the exception message, sends the event, and rethrows to abort the
                ' arrangement. _excelWindow stays Nothing, so the next request tries again.
                telemetryData.Add("Error", e.Message)
                Telemetry.Current.TrackEvent("Companion Mode", telemetryData)
                Throw
            Finally
                Messenger.Default.Send(New Messages.HideWaitCursorMessage())
            End Try
        End Sub

        Private Sub ReleaseExcelInstance()
            ' Callers make sure a window is held before this runs; it is only reached after
            ' ExitCompanionMode.
            _excelWindow.ReleaseInstance()
            _excelWindow = Nothing
        End Sub

        ''' <summary>
        ''' Makes an Excel window usable through the companion's IAmAWindow interface. Handle and
        ''' state are passed straight through. Size-change events are raised again with the same
        ''' width and height deltas, with the adapter as sender.
        ''' </summary>
        Private Class ExcelWindowAdapter
            Implements IAmAWindow

            Private ReadOnly _excelWindow As IAmAExcelWindow

            Public Event WindowSizeChanged As IAmAWindow.WindowSizeChangedEventHandler Implements IAmAWindow.WindowSizeChanged

            Public ReadOnly Property WindowHandle As IntPtr Implements IAmAWindow.WindowHandle
                Get
                    Return _excelWindow.WindowHandle
                End Get
            End Property

            Public Property WindowState As WindowState Implements IAmAWindow.WindowState
                Get
                    Return _excelWindow.WindowState
                End Get
                Set(value As WindowState)
                    _excelWindow.WindowState = value
                End Set
            End Property

            Public Sub ReleaseInstance() Implements IAmAWindow.ReleaseInstance
                ' The handler is detached before the underlying instance is released, so a size
                ' event from the released window no longer reaches this adapter.
                RemoveHandler _excelWindow.WindowSizeChanged, AddressOf OnWindowSizeChanged
                _excelWindow.ReleaseInstance()
            End Sub

            Public Sub New(excelWindow As IAmAExcelWindow)
                _excelWindow = excelWindow
                AddHandler _excelWindow.WindowSizeChanged, AddressOf OnWindowSizeChanged
            End Sub

            Private Sub OnWindowSizeChanged(sender As Object, e As ExcelWindowSizeChangedEventArgs)
                RaiseEvent WindowSizeChanged(Me, New Astatine.Companion.WindowSizeChangedEventArgs(e.WidthDelta, e.HeightDelta))
            End Sub
        End Class
    End Class
End Namespace
