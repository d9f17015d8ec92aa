Imports System.Collections.ObjectModel
Imports System.Globalization

Imports GalaSoft.MvvmLight.Messaging
Imports GalaSoft.MvvmLight.Threading

Imports Obdedex.BuildingBlocks.ExcelWrapper
Imports Obdedex.LogWrapper
Imports Obdedex.BuildingBlocks.Telemetry
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Helpers.Session
	''' <summary>
	''' Basepart on export of sessions to an excel table.
	''' </summary>
	Public MustInherit Class SessionExporterBase
		Implements IExportASessionToExcel

#Region "Fields"

		Private ReadOnly _excelExporter As IExportToExcel

		Private Shared ReadOnly Log As New Logger

		''' <summary>
		''' The stopwatch and payload hold per-export state shared between ExportSessionToExcel and
		''' OnExportFinished; only the synchronous export path sets them.
		''' </summary>
		Private _stopWatch As Stopwatch
		Private _telemetryPayload As Dictionary(Of String, String)

#End Region

#Region "ctor"

		''' <summary>
		''' Ctor
		''' </summary>
		''' <param name="excelExporter"></param>
		Protected Sub New(excelExporter As IExportToExcel, messenger As IMessenger)
			' The messenger is stored before InitValueFormats runs, so overrides can already reach
			' MessengerInstance.
			Me.MessengerInstance = messenger
			_excelExporter = excelExporter
			' ValueFormats must exist before InitValueFormats below, which fills it.
			Me.ValueFormats = New Dictionary(Of Type, String)

			' This runs from the base constructor, before any derived constructor body, so
			' overrides see derived fields still at their default values.
			InitValueFormats()
		End Sub

#End Region

#Region "IExportASessionToExcel"

		''' <summary>
		''' Check if Excel can be instantiated.
		''' </summary>
		''' <returns>true, if Excel can be instantiated; false, if not</returns>
		Public Function CanExportToExcel() As Boolean Implements IExportASessionToExcel.CanExportToExcel
			Return _excelExporter.CanExport()
		End Function

		''' <summary>
		''' Exports the given sessions to the given profile, but starts at the cell A1.
		''' </summary>
		''' <param name="measurements">List of Sessions</param>
		''' <param name="profile">Export profile to use</param>
		Public Sub ExportSessionToExcel(measurements As IEnumerable(Of SingleMeasurement),
		                                profile As ViewingProfile) _
			Implements IExportASessionToExcel.ExportSessionToExcel

			ExportSessionToExcel(measurements, profile, CellAddressComplete.Empty)
		End Sub

		''' <summary>
		''' Exports the given sessions to the given profile, but starts at the cell A1.
		''' The export will switch to the sheet of that start addresse regardless that this sheet identity in the cell address remains the default which 
		''' depends on Excel localization.
		''' </summary>
		''' <param name="measurements">List of Sessions</param>
		''' <param name="profile">Export profile to use</param>
		''' <returns>a task which represents the export operation.</returns>
		Public Function ExportSessionToExcelAsync(measurements As IEnumerable(Of SingleMeasurement),
		                                          profile As ViewingProfile) _
			As Task Implements IExportASessionToExcel.ExportSessionToExcelAsync

			' Passing False allows the export to switch to the sheet named in the start cell.
			Return ExportSessionToExcelAsync(measurements, profile, CellAddressComplete.Empty, False)
		End Function

		''' <summary>
		''' Exports the given sessions to the given profile, but starts at the given start cell.
		''' </summary>
		''' <param name="measurements">List of sessions</param>
		''' <param name="profile">Export profile to use</param>
		''' <param name="startCell">The address of the start cell. This address contains the sheet, column and row of the start cell.
		''' If column and row equals <see cref="CellAddress.Empty"/>, the first cell of the sheet will be used.
		''' If sheet equals <see cref="CellAddress.EmptyKey"/> as well as column and row equals <see cref="CellAddress.Empty"/>, 
		''' no sheet switch will happen, but the first cell of the active sheet will be used, if available.
		''' </param>
		Public Sub ExportSessionToExcel(measurements As IEnumerable(Of SingleMeasurement),
		                                profile As ViewingProfile,
		                                startCell As CellAddressComplete) _
			Implements IExportASessionToExcel.ExportSessionToExcel
			If CanExportToExcel() Then
				'start wait animation
				MessengerInstance.Send(New ShowWaitCursorMessage)

				' Each export gets a fresh payload; RecordTelemetryEvent adds the duration and any
				' error to it when the export finishes.
				_telemetryPayload = New Dictionary(Of String, String)
				' Count() enumerates the measurements here and ConvertSessionToTable enumerates
				' them again, so the sequence must be readable twice with the same items.
				_telemetryPayload.Add("MeasurementsCount", CStr(measurements.Count()))
				'start time measurement 
				_stopWatch = New Stopwatch
				' Timing starts before the table is built, so ExportDuration covers the conversion
				' as well as the Excel write.
				_stopWatch.Start()

				'do export to excel
				ExportToExcelWithToastWhenFinished(measurements, profile, startCell)
			Else
				' Without Excel no export runs, so the event is tracked at once with only the
				' error key and no duration.
				_telemetryPayload = New Dictionary(Of String, String) From {
					{"ExportError", "No Excel available"}
				}
				Telemetry.Current.TrackEvent("Excel Export Session", _telemetryPayload)
				_telemetryPayload.Clear()

				ShowWarningToast()
			End If
		End Sub

		''' <summary>
		''' Exports the given sessions to the given profile, but starts at the given start cell.
		''' </summary>
		''' <param name="measurements">List of sessions</param>
		''' <param name="profile">Export profile to use</param>
		''' <param name="startCell">The address of the start cell. This address contains the sheet, column and row of the start cell.
		''' If column and row equals <see cref="CellAddress.Empty"/>, the first cell of the sheet will be used.
		''' If sheet equals <see cref="CellAddress.EmptyKey"/> as well as column and row equals <see cref="CellAddress.Empty"/>, 
		''' no sheet switch will happen, but the first cell of the active sheet will be used, if available.
		''' </param>
		''' <param name="doNotSwitchToTargetSheet"><c>true</c> no sheet switch to the target sheet should happen even the given <paramref name="startCell"></paramref> carries a different value than <see cref="ExportConstant.SheetIdentifierEmpty"></see>. Otherwise <c>false</c>.</param>
		Public Function ExportSessionToExcelAsync(measurements As IEnumerable(Of SingleMeasurement),
		                                          profile As ViewingProfile,
		                                          startCell As CellAddressComplete,
		                                          doNotSwitchToTargetSheet As Boolean) As Task _
			Implements IExportASessionToExcel.ExportSessionToExcelAsync

			' This is thrown synchronously rather than through the returned task, because the
			' method is not Async.
			If profile Is Nothing Then Throw New ArgumentNullException(NameOf(profile))

			' This path shows no wait cursor, records no telemetry and shows no finish toast;
			' completion is left to the returned task.
			If CanExportToExcel() Then
				Dim excelTable = ConvertSessionToTable(measurements, profile.Items)
				Dim columnFormats = BuildColumnFormats(profile.Items)

				Return _excelExporter.ExportSessionAsync(excelTable, columnFormats, startCell, doNotSwitchToTargetSheet)
			Else
				' The warning is sent from a thread-pool thread, and the returned task completes
				' once it has been sent.
				Return Task.Run(
					Sub()
						ShowWarningToast()
					End Sub)
			End If
		End Function

#End Region

#Region "Toast Messages"

		''' <summary>
		''' Shows a <see cref="ToastWarning"/> on the screen.
		''' </summary>
		Private Sub ShowWarningToast()
			Dim warningToast = New ToastWarning(My.Resources.ViewModelResources.Toast_Export_ExcelNotInstalled_Title,
			                                    ToastClosingMode.WithUserConfirmation)
			MessengerInstance.Send(New ShowToastMessage(warningToast))
		End Sub


#End Region

#Region "Convert Session to Table"

		''' <summary>
		''' Creates and fills an table with measurement data
		''' </summary>
		''' <param name="measurements">session to export as table</param>
		''' <param name="profile">profile which knows how to display the measurements</param>
		Private Sub ExportToExcelWithToastWhenFinished(measurements As IEnumerable(Of SingleMeasurement),
		                                               profile As ViewingProfile,
		                                               startCell As CellAddressComplete)
			Dim excelTable = ConvertSessionToTable(measurements, profile.Items)
			Dim columnFormats = BuildColumnFormats(profile.Items)

			' The returned task is not awaited here; completion and any exception arrive only
			' through OnExportFinished, which also hides the wait cursor.
			_excelExporter.ExportSessionAsync(excelTable, columnFormats, New Action(Of Exception)(AddressOf OnExportFinished), startCell)
		End Sub

		''' <summary>
		''' Creates and fills an table with measurement data
		''' </summary>
		''' <param name="measurements">session to export as table</param>
		''' <param name="columnDefinitions">defines which columns should be exported</param>
		Private Function ConvertSessionToTable(measurements As IEnumerable(Of SingleMeasurement),
		                                       columnDefinitions As IEnumerable(Of MeasurementItemIdentifierTriple)) _
			As CellCollection
			Dim table As New CellCollection()

			' Header rows are added before the data rows so they end up above them; the exporter
			' without a header adds none.
			AddHeader(table, columnDefinitions)

			For Each measurement As SingleMeasurement In measurements
				' Each measurement becomes one row, so an empty sequence yields a table with only
				' the header rows.
				Dim row = ConvertMeasurementToRow(columnDefinitions, measurement)
				table.Add(row)
			Next

			Return table
		End Function

		''' <summary>
		''' Converts a measurement to a row of data
		''' </summary>
		''' <param name="columnDefinitions">column definition defines which data of the measurement should be added</param>
		''' <param name="measurement">measurement which should be converted</param>
		Private Function ConvertMeasurementToRow(columnDefinitions As IEnumerable(Of MeasurementItemIdentifierTriple),
		                                         measurement As SingleMeasurement) _
			As List(Of Object)
			Dim row = New List(Of Object)()

			For Each columnDefinition In columnDefinitions
				' The adjusted definition drives the lookup and the unit column of this row, while
				' headers and formats use the unadjusted profile items. Overrides should therefore
				' keep the unit-column decision for the ItemType unchanged.
				columnDefinition = AdjustColumnDefinition(columnDefinition, measurement)
				AddColumnValueAndUnitToRow(measurement, row, columnDefinition)
			Next

			Return row
		End Function

		''' <summary>
		''' May adjust a column definition if necerray as when using export profiles with wildcards
		''' </summary>
		''' <param name="itemId">The item as defined by the export profile</param>
		''' <param name="measurement">The measurement as read in from input file</param>
		''' <returns>An adjusted column definition</returns>
		Protected Overridable Function AdjustColumnDefinition(itemId As MeasurementItemIdentifierTriple,
		                                                      measurement As SingleMeasurement) _
			As MeasurementItemIdentifierTriple
			Return itemId
		End Function


		Private Sub AddColumnValueAndUnitToRow(measurement As SingleMeasurement,
		                                       row As List(Of Object),
		                                       columnDefinition As MeasurementItemIdentifierTriple)
			Dim rawValue As Object
			Dim rawUnit As String

			' A missing item still produces empty value and unit cells, so the columns stay
			' aligned across rows.
			If measurement.MeasurementItemCollection.Contains(columnDefinition) Then
				Dim item = measurement.MeasurementItemCollection(columnDefinition)
				rawValue = GetValue(columnDefinition, item)
				' The unit comes from the item type and the current UI culture, not from the value
				' text.
				rawUnit = CStr(GetUnit(columnDefinition.ItemType, item))
			Else
				rawValue = ""
				rawUnit = ""
			End If

			row.Add(rawValue)

			' This is the same test BuildColumnFormats uses, so the unit cell matches its format
			' entry.
			If IncludeUnitColumn(columnDefinition.ItemType) Then
				row.Add(rawUnit)
			End If
		End Sub

		''' <summary>
		''' Extracts a value out of a measurement
		''' When there is a meaningful number, the resulting value is of the appropriate numeric type.
		''' </summary>
		''' <param name="columnDefinition">the value in the given measurement which is indentified by the column definition</param>
		''' <param name="measurementItem"></param>
		''' <returns>value of given type if parseable, otherwise designed value. </returns>
		Private Function GetValue(columnDefinition As MeasurementItemIdentifierTriple,
		                          measurementItem As MeasurementItem) _
			As Object
			' The invariant culture keeps the decimal separator as '.' whatever the user's locale,
			' which matches the parse below.
			Dim culture As CultureInfo = CultureInfo.InvariantCulture

			'Python cannot handle per se converted numbers adequately, therefore transferring the en-us format to it is a delegate here.
			' Another solution is to use the same setting in the database file creator script; this would shrink the file and save therefore time and storage;
			'  especially important, when the files are huge.
			Dim value = GetValue(columnDefinition.ItemType, measurementItem, culture)
			' GetValue must not return Nothing, because GetType is called on the result.
			' Non-string results, such as a start time already given as a Double, pass through
			' unchanged.
			If value.GetType Is GetType(String) Then
				' The item's Result type chooses the target numeric type; text that does not parse
				' stays a string.
				Return TryToParseNumberFromString(CStr(value), measurementItem.Result.GetType, culture)
			End If
			Return value
		End Function

		''' <summary>
		''' Builds a list of number formats as used in Excel.
		''' </summary>
		''' <param name="triples">Holds the <see cref="ItemType"></see>s to check, whether the items of these types known the unit or not.</param>
		''' <returns></returns>
		Private Function BuildColumnFormats(triples As IEnumerable(Of MeasurementItemIdentifierTriple)) _
			As Collection(Of String)
			Dim formats = New Collection(Of String)()

			' Formats are listed in cell order: the value column first, then its unit column when
			' IncludeUnitColumn is true.
			For Each triple In triples
				SetFormatForValueColumn(formats, triple.ItemType)
				If IncludeUnitColumn(triple.ItemType) Then
					SetFormatForUnitColumn(formats, triple.ItemType)
				End If
			Next

			Return formats
		End Function

		Private Sub SetFormatForValueColumn(formats As Collection(Of String),
		                                    itemType As ItemType)
			' "@" is Excel's text format. Item types without a standard definition, and value
			' types without an entry in ValueFormats, are written as text.
			If Not ItemTypeUnitAndValueDefinitionDictionary.Standard.ContainsKey(itemType) Then
				formats.Add("@")
			Else
				' Item1 is the value definition, and its runtime type is the key into
				' ValueFormats.
				Dim value = ItemTypeUnitAndValueDefinitionDictionary.Standard(itemType).Item1

				If ValueFormats.ContainsKey(value.GetType()) Then
					formats.Add(ValueFormats(value.GetType()))
				Else
					formats.Add("@")
				End If
			End If
		End Sub

#End Region

#Region "Toast"

		''' <summary>
		'''   Callback if exporting has been finished.
		'''   Returns to UI Thread!
		''' </summary>
		''' <param name="exception"></param>
		Protected Sub OnExportFinished(exception As Exception)
			' This runs on whichever thread completes the export; timing and telemetry are handled
			' there, and only the UI work below is marshalled.
			_stopWatch.Stop()
			Log.Info("Export finished after " & _stopWatch.Elapsed.ToString)
			RecordTelemetryEvent(exception)

			' CheckBeginInvokeOnUI needs DispatcherHelper.Initialize to have run on the UI thread.
			' It runs the action inline when already on that thread.
			GalaSoft.MvvmLight.Threading.DispatcherHelper.CheckBeginInvokeOnUI(Sub()
				                                      'Hides the wait animation
				                                      MessengerInstance.Send(New HideWaitCursorMessage)

				                                      If exception IsNot Nothing Then
					                                      ' The failure toast stays until the user confirms
					                                      ' it, and the exception message is appended to the
					                                      ' resource text.
					                                      Dim toast = New ToastFail(My.Resources.ViewModelResources.Toast_ExcelExportFailed_Title, My.Resources.ViewModelResources.Toast_ExcelExportFailed_Message & exception.Message, ToastClosingMode.WithUserConfirmation)
					                                      MessengerInstance.Send(New ShowToastMessage(toast))
				                                      Else
					                                      ' The success toast hides itself after 3000 ms and
					                                      ' does not bring the main window forward.
					                                      Dim autoHideToast = New ToastSuccess(My.Resources.ViewModelResources.MessageExcelExportFinished, ToastClosingMode.AutoHide) With {
						                                      .AutoHideTimeoutInMilliSeconds = 3000
					                                      }
					                                      MessengerInstance.Send(New ShowToastMessage(autoHideToast) With {
						                                      .ActivateMainWindow = False
					                                      })
				                                      End If
			                                      End Sub)
		End Sub

		''' <summary>
		''' Writes an event into the telemetry service.
		''' </summary>
		''' <param name="exception"></param>
		Private Sub RecordTelemetryEvent(exception As Exception)
			' Dictionary.Add throws on a repeated key, so this depends on the fresh payload that
			' ExportSessionToExcel creates for each export.
			_telemetryPayload.Add("ExportDuration", Telemetry.TranslateElapsedSecondsForTracking(_stopWatch))

			If exception IsNot Nothing Then
				_telemetryPayload.Add("ExportError", exception.Message)
			End If

			Telemetry.Current.TrackEvent("Excel Export Session", _telemetryPayload)
			_telemetryPayload.Clear()
		End Sub

#End Region

		''' <summary>
		''' Generate a friendly excel format for numbers based on value type.
		''' Rounding is done in excel
		''' </summary>
		Protected ReadOnly Property ValueFormats As Dictionary(Of Type, String)

		''' <summary>
		''' Excel formats for the units of item types.
		''' </summary>
		Protected ReadOnly Property UnitFormats As Dictionary(Of ItemType, String)

#Region "Getter"

		''' <summary>
		''' This method will be invoked on creating an instance of this class to specify the value types ("number formats")
		''' available for using in generating an Excel file.
		''' </summary>
		Protected MustOverride Sub InitValueFormats()

		Protected MustOverride Sub AddHeader(table As CellCollection,
		                                     triples As IEnumerable(Of MeasurementItemIdentifierTriple))

		''' <summary>
		''' Gets the value from measurement item if the values are to be converted into the unit as set in the profile.
		''' </summary>
		Protected MustOverride Function GetValue(itemType As ItemType,
		                                         measurementItem As MeasurementItem,
		                                         culture As CultureInfo) _
			As Object

		''' <summary>
		''' Gets the unit in which the value of the given item type has to be stated.
		''' </summary>
		Protected MustOverride Function GetUnit(itemType As ItemType,
		                                        measurementItem As MeasurementItem) _
			As Object

		''' <summary>
		''' The export includes the header row if it needs a column for value describing unit. Or not.
		''' </summary>
		''' <param name="itemType"></param>
		''' <returns>true, if the header column has to hold the value describing unit; false, if not.</returns>
		Protected MustOverride Function IncludeUnitColumn(itemType As ItemType) As Boolean

		''' <summary>
		''' Specifies the number format and, if available, the position of the describing unit in this number format for the <paramref name="itemType"></paramref>.
		''' </summary>
		''' <param name="formats"></param>
		''' <param name="itemType"></param>
		Protected MustOverride Sub SetFormatForUnitColumn(formats As Collection(Of String),
		                                                  itemType As ItemType)

		''' <summary>
		''' Try to parse the given string to a number in the given type.
		''' When there is a meaningful number, the resulting value is of the appropriate numeric type.
		''' </summary>
		''' <param name="value"></param>
		''' <param name="valueType"></param>
		''' <param name="culture">The Provider to use to format <paramref name="value"/>.</param>
		''' <returns >a <paramref name="value"></paramref> of the given type if parseable, otherwise designed value.</returns>
		Protected Shared Function TryToParseNumberFromString(value As String,
		                                                     valueType As Type,
		                                                     culture As IFormatProvider) As Object
			' Null, empty or whitespace input is returned as given and never turned into 0.
			If String.IsNullOrWhiteSpace(value) Then Return value

			Dim parsedValue As Object = value
			' Date-time results are parsed as Double as well, when their text is numeric.
			If valueType Is GetType(ValueOfDouble) OrElse valueType Is GetType(ValueOfDateTime) Then
				Dim d = 0R
				' NumberStyles.Number accepts a sign, thousands separators and a decimal point, so
				' with the invariant culture "1,234.5" becomes 1234.5.
				If Double.TryParse(value, NumberStyles.Number, culture, d) Then
					parsedValue = d
				End If
			ElseIf valueType Is GetType(ValueOfInteger) Then
				Dim i = 0
				' With the same style "1,234" becomes 1234, while "12.5" fails because of its
				' nonzero fraction and stays a string.
				If Integer.TryParse(value, NumberStyles.Number, culture, i) Then
					parsedValue = i
				End If
			End If

			Return parsedValue
		End Function

		Protected ReadOnly Property MessengerInstance As IMessenger
#End Region
	End Class
End Namespace
