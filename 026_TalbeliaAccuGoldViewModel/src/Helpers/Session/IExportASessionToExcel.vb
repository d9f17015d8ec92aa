Imports System.Threading.Tasks
Imports Obdedex.BuildingBlocks.ExcelWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles

Namespace Helpers.Session
  ''' <summary>
  ''' Interface for exporting background and measurement sessions to Excel reports
  ''' </summary>
  Public Interface IExportASessionToExcel

#Region "Export into Existing Excel"

    ''' <summary>
    ''' Check whether exporting is allowed
    ''' </summary>
    Function CanExportToExcel() As Boolean

    ''' <summary>
    ''' Synchronous form of the overload with a startCell. It has no doNotSwitchToTargetSheet
    ''' parameter, so that choice exists only on ExportSessionToExcelAsync.
    ''' </summary>
    Sub ExportSessionToExcel(measurements As IEnumerable(Of SingleMeasurement), profile As ViewingProfile, startCell As CellAddressComplete)

    ''' <summary>
    ''' Default background sessions are exported to sheet #1, at row #3 column #3 (cell C3)
    ''' </summary>
    Function ExportSessionToExcelAsync(measurements As IEnumerable(Of SingleMeasurement), profile As ViewingProfile, startCell As CellAddressComplete, doNotSwitchToTargetSheet As Boolean) As Task
#End Region

    ''' <summary>
    ''' With a default cell address - cell $C$3
    ''' This method inherits the responsibility to test the precondition inside. 
    ''' If a valid measurements collection is given with length 0 , then the exception is thrown.
    ''' </summary>
    Sub ExportSessionToExcel(measurements As IEnumerable(Of SingleMeasurement), profile As ViewingProfile)


    ''' <summary>
    ''' With a default cell address - cell $C$3
    ''' </summary>
    Function ExportSessionToExcelAsync(measurements As IEnumerable(Of SingleMeasurement), profile As ViewingProfile) As Task

  End Interface
End Namespace
