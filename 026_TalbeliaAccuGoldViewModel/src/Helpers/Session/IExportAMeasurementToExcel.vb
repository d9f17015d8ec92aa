Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles

Namespace Helpers.Session

  ''' <summary>
  ''' Exports one measurement with its viewing profile per call; whole sessions go through
  ''' IExportASessionToExcel.
  ''' </summary>
  Public Interface IExportAMeasurementToExcel

    ''' <summary>
    ''' It should be new Excel for each measurement,  caring about Excel templates
    ''' </summary>
    Sub ExportToNewExcel(measurement As SingleMeasurement, profile As ViewingProfile)

    ''' <summary>
    ''' It should be an instance Excel existing
    ''' </summary>
    Sub ExportToRunningExcel(measurement As SingleMeasurement, profile As ViewingProfile)

  End Interface
End Namespace
