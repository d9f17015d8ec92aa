Imports GalaSoft.MvvmLight.Messaging

Imports Obdedex.BuildingBlocks.ExcelWrapper
Imports Obdedex.MeasurementFramework.Types
Imports System.Collections.Generic

Namespace Helpers.Session
	''' <summary>
	''' Exports session to Excel table including a three lines header.
	''' </summary>
	Public Class SessionExporterWithHeader
		Inherits SessionExporterWithoutHeader
#Region "ctors"

		Public Sub New(separateUnit As Boolean, excel As IWrapExcel, messenger As IMessenger)
			MyBase.New(separateUnit, excel, messenger)
		End Sub

		Public Sub New(excelWrapper As IExportToExcel, separateUnit As Boolean, messenger As IMessenger)
			MyBase.New(excelWrapper, separateUnit, messenger)
		End Sub

#End Region

		''' <summary>
		''' Creates the two lines header for the table.
		''' <see cref="SessionExporterWithoutHeader.ValueFormats"></see>
		''' </summary>
		''' <param name="table"></param>
		''' <param name="triples"></param>
		Protected Overrides Sub AddHeader(table As CellCollection, triples As IEnumerable(Of MeasurementItemIdentifierTriple))
			If table Is Nothing Then
				Throw New ArgumentNullException(NameOf(table))
			End If

			If triples Is Nothing Then
				Throw New ArgumentNullException(NameOf(triples))
			End If

			' The formatter is told whether units get their own columns, which shapes the item and
			' sensor rows.
			Dim header = New SessionHeaderStringFormatter(SeparateUnit)
			table.Add(header.BuildItemTypeRow(triples))
			table.Add(header.BuildSensorTypeRow(triples))
			' The unit row is added only when units are not exported in separate columns, so a
			' unit is not shown twice.
			If Not SeparateUnit Then
				table.Add(SessionHeaderStringFormatter.BuildUnitRow(triples))
			End If
		End Sub

	End Class
End Namespace
