Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.BuildingBlocks.ExcelWrapper

Namespace Helpers.Session
	''' <summary>
	''' Factory class for to create <see cref="IExportASessionToExcel"></see>-instances on demand.
	''' </summary>
	Public Class SessionExporterFactory : Implements ICreateSessionExporters

#Region "Feilds"

		Private _isDisposed As Boolean
		Private _excel As Excel

#End Region

#Region "Properties"

		''' <summary>
		''' The <see cref="Excel"/> object has a knowledge about the underlying operating system. So, the best way is to create it once
		''' and use it for as many as possible following tasks.
		''' </summary>
		Private ReadOnly Property Excel As IWrapExcel
			Get
				'Stay as creational as possible to the discover or instantiate issue.
				If _excel Is Nothing Then
					'initialize with system default language and default culture culture
					_excel = New Excel(New NewExcelInstanceFactory(""))
				End If

				' The Excel wrapper is created on first use and reused by every exporter this
				' factory creates.
				Return _excel
			End Get

		End Property

		Protected ReadOnly Property MessengerInstance As IMessenger

#End Region

#Region "ctor"

		Public Sub New(messenger As IMessenger)
			MessengerInstance = messenger
		End Sub
#End Region

		''' <summary>
		''' Creates a <see cref="SessionExporterWithHeader"/>-instance.
		''' </summary>
		''' <returns></returns>
		Public Function CreateExporterWithHeader(separateUnit As Boolean) As IExportASessionToExcel _
			Implements ICreateSessionExporters.CreateExporterWithHeader

			' Exporters share the factory's Excel wrapper, so they must not be used after the
			' factory has been disposed.
			Return New SessionExporterWithHeader(separateUnit, Excel, MessengerInstance)
		End Function

#Region "IDisposable Support"

		''' <summary>
		''' Dispose the Excel object.
		''' </summary>
		Protected Overridable Sub Dispose(disposing As Boolean)
			If Not _isDisposed Then
				If disposing Then
					If _excel IsNot Nothing Then
						_excel.Dispose()
					End If
					_excel = Nothing
				End If
			End If
			' The flag is set on every call, so a second Dispose call does nothing.
			_isDisposed = True
		End Sub

		''' <summary>
		''' Calls the Dispose(bool disposing)- Method.
		''' </summary>
		Public Sub Dispose() Implements IDisposable.Dispose
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

#End Region
	End Class
End Namespace
