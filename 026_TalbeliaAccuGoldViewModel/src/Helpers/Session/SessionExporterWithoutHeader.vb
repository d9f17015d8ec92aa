Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Threading

Imports GalaSoft.MvvmLight.Messaging

Imports Obdedex.BuildingBlocks.ExcelWrapper
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Converters
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Helpers.Session
	''' <summary>
	''' Session exporter which exports a table without header.
	''' </summary>
	Public Class SessionExporterWithoutHeader : Inherits SessionExporterBase
		Private ReadOnly _unitConverter As ItemTypeToUnitConverter
		Private ReadOnly _itemConverter As TrimmedResultDataConverter
		Private ReadOnly _separateUnit As Boolean

#Region "Properties"

		''' <summary>
		''' Defines if a column for unit is used in the export or not.
		''' </summary>
		Protected ReadOnly Property SeparateUnit As Boolean
			Get
				Return _separateUnit
			End Get
		End Property

#End Region

#Region "ctors"

		Public Sub New(separateUnit As Boolean, excel As IWrapExcel, messenger As IMessenger)
			' Each exporter built this way wraps the given IWrapExcel in its own ExcelExporter.
			MyClass.New(New ExcelExporter(excel), separateUnit, messenger)
		End Sub

		Sub New(excelWrapper As IExportToExcel, separateUnit As Boolean, messenger As IMessenger)
			MyBase.New(excelWrapper, messenger)

			' This is assigned after the base constructor has already called InitValueFormats, so
			' that method must not depend on SeparateUnit.
			_separateUnit = separateUnit

			_unitConverter = New ItemTypeToUnitConverter
			' Units are kept out of the value text; they come from GetUnit instead, either in a
			' unit column or in the header.
			_itemConverter = New TrimmedResultDataConverter With {
				.IncludeUnit = False
			}
		End Sub

#End Region

		''' <summary>
		''' Sets the value types ("number formats") available for using in generating an Excel file.
		''' </summary>
		Protected Overrides Sub InitValueFormats()
			'Assigning numeric formats to values, cleared from the dependency from localization in an Excel file,
			'see https://support.office.com/en-us/article/Number-formats-ecma-376-part-1-of-5-3C0BF658-1C00-4B38-8486-25F8D7D51D59#_Toc321329577

			ValueFormats.Add(GetType(ValueOfDouble), "")
			ValueFormats.Add(GetType(ValueOfInteger), "")
			' Excel shows a date serial number through this pattern rather than as a raw fraction.
			ValueFormats.Add(GetType(ValueOfDateTime), "yyyy-mm-dd hh:mm:ss")

		End Sub

		Protected Overrides Sub AddHeader(table As CellCollection,
		                                  triples As IEnumerable(Of MeasurementItemIdentifierTriple))
			'nothing, because of Export Without Header
		End Sub

		''' <summary>
		''' If the <paramref name="itemType"></paramref> is any start time, returns <see cref="StartTimeAsNumeric"></see> as value for calculation purposes in Excel.
		''' Otherwise calls the <see cref="GetValue(itemType, measurementItem, culture)"></see>-Method.
		''' </summary>
		Protected Overrides Function GetValue(itemType As ItemType,
		                                      measurementItem As MeasurementItem,
		                                      culture As CultureInfo) _
			As Object
			If itemType Is Nothing Then
				Throw New ArgumentNullException(NameOf(itemType))
			End If

			' Start times from both item-type definitions are exported as numbers so Excel can
			' calculate with them.
			If itemType.Equals(ItemTypes.StartTime) OrElse itemType.Equals(StandardItemTypes.StartTime) Then
				Return GetValueForStartTime(measurementItem)
			End If

			Return GetValue(measurementItem, culture)
		End Function

		''' <summary>
		''' Casts the start time to a double value for calculation purposes in Excel.
		''' </summary>
		''' <param name="measurementItem">Tha measurement item to use</param>
		''' <returns></returns>
		Private Shared Function GetValueForStartTime(measurementItem As MeasurementItem) As Double
			' The cast throws when Result is not a ValueOfDateTime, so only start-time items may
			' reach this method.
			Dim dateTimeValue = CType(measurementItem.Result, ValueOfDateTime).Data
			' ToOADate gives days since the OLE Automation epoch, with the time as a fraction; for
			' example, 1.25 means one day and six hours later.
			Return dateTimeValue.ToOADate()
		End Function

		''' <summary>
		''' Gets the value from the measurement item.
		''' </summary>
		Private Overloads Function GetValue(measurementItem As MeasurementItem,
		                          culture As CultureInfo) _
			As Object
			'Python cannot handle per se converted numbers adequately, therefore transferring the en-us format to it is a delegate here.
			' Another solution is to use the same setting in the database file creator script; this would shrink the file and save therefore time and storage;
			'  especially important, when the files are huge.
			Dim convertedString = CStr(_itemConverter.Convert(New Object() {measurementItem}, Nothing, ListFormatFactory.ListFormats, culture))
			' CrLf is replaced first, so a Windows line break becomes one space instead of two;
			' every value then stays on a single line within its cell.
			Return convertedString _
				.Replace(vbCrLf, " ") _
				.Replace(vbNewLine, " ") _
				.Replace(vbCr, " ") _
				.Replace(vbLf, " ") _
				.Replace(vbTab, " ") _
				.Trim()
		End Function

		''' <summary>
		''' For devices which report only a unit of type Empty, like KogaNet forms, the related column header should be empty too.
		''' </summary>
		''' <param name="itemType"></param>
		''' <returns>true, if the header column has to hold the value describing unit; false, if not.</returns>
		Protected Overrides Function IncludeUnitColumn(itemType As ItemType) As Boolean
			Return IsUnitColumnAvailable(itemType)
		End Function

		''' <summary>
		''' Answers, if the provided <paramref name="itemType"></paramref> has a meaningful unit and the export contains the separate column for unit rows.
		''' </summary>
		''' <param name="itemType">The <see cref="ItemType" /> to verify, if a unit column will be used for its units.</param>
		''' <returns><c>true</c> if the unit will be in an own column, <c>false</c> if not.</returns>
		Private Function IsUnitColumnAvailable(itemType As ItemType) As Boolean
			' A unit column needs both separate units and a meaningful unit, so unitless types
			' never get an empty unit column.
			Return SeparateUnit AndAlso HasUnit(itemType)
		End Function

		''' <summary>
		''' Answers, if the provided <paramref name="itemType"></paramref> has a meaningful unit.
		''' </summary>
		''' <param name="itemType">This <see cref="ItemType" /> will be verified, if its unit is available.</param>
		''' <returns><c>true</c> if its unit is available, otherwise <c>false</c>.</returns>
		Private Shared Function HasUnit(itemType As ItemType) As Boolean
			If Not ItemTypeUnitAndValueDefinitionDictionary.Standard.ContainsKey(itemType) Then
				Return False
			End If

			Dim unit As AtomUnit = ItemTypeUnitAndValueDefinitionDictionary.Standard(itemType).Item2

			' Types with no standard definition, or whose unit is StandardUnits.Empty, count as
			' having no unit.
			Return Not StandardUnits.Empty.Equals(unit)
		End Function

		Protected Overrides Function GetUnit(itemType As ItemType,
		                                     measurementItem As MeasurementItem) _
			As Object
			' Units are localized with the UI culture because they are display text, unlike the
			' invariant-culture values.
			Return _unitConverter.Convert(itemType, Nothing, ListFormatFactory.ListFormats, Thread.CurrentThread.CurrentUICulture)
		End Function

		''' <summary>
		''' Sets the number format "@" for the column, if the column will have no values in any number format.
		''' </summary>
		''' <param name="formats"></param>
		''' <param name="itemType"></param>
		Protected Overrides Sub SetFormatForUnitColumn(formats As Collection(Of String),
		                                               itemType As ItemType)
			' "@" is added only when units are separate and the type is not the
			' ItemTypes.StartTime instance; a Nothing collection is left untouched.
			If SeparateUnit AndAlso itemType IsNot ItemTypes.StartTime AndAlso formats IsNot Nothing Then
				formats.Add("@")
			End If
		End Sub

	End Class
End Namespace
