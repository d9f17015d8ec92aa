' Sets up the application once at startup. Init upgrades the user settings from an earlier
' version, then ForceInstanceInitialization marks the class as initialized, registers display and
' export formats in the shared format dictionaries, and sets a shared ROI calculator
' parametrization. One shared flag holds all the state, so repeated Init calls do nothing. Calling
' ForceInstanceInitialization directly skips the settings upgrade and registers the formats again.
' IsInDesignMode lets callers detect a WPF designer host.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media

Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Formats.Rendering
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Units

Imports Talbelia.Devices


Public Class Initializer
  Private Shared ReadOnly Log As New Logger("Talbelia.AccuGold.ViewModel.Initializer")

#Region "Properties"
  ''' <summary>
  ''' This is set at the start of ForceInstanceInitialization, before formats are registered, so if
  ''' registration throws, later Init calls still return early and do not retry.
  ''' </summary>
  Private Shared _isInitialized As Boolean = False
#End Region

#Region "Constructor"
  Public Sub New()
  End Sub
#End Region

  ''' <summary>
  ''' Gets a value indicating if the application is in design mode.
  ''' </summary>
  Public Shared ReadOnly Property IsInDesignMode() As Boolean
    Get
      ' A WPF designer overrides the default metadata of IsInDesignModeProperty to True, so
      ' reading that default on DependencyObject works without needing any element instance.
      Return DesignerProperties.IsInDesignModeProperty.GetMetadata(GetType(DependencyObject)).DefaultValue = True
    End Get
  End Property

  ''' <summary>
  ''' Initializes the <see cref="Initializer"/> if not yet initialized.
  ''' </summary>
  Public Shared Sub Init()
    Try
      '
      ' dont initialize twice
      '
      If _isInitialized Then
        ' Repeated Init calls end here, so the settings upgrade and the format registration run at
        ' most once through this path.
        Log.Trace("Exit: Alreay initialized!")
        Return
      End If

      ' The settings upgrade runs before format registration, and only through Init, never through
      ' a direct ForceInstanceInitialization call.
      UpdateSettings()

      ForceInstanceInitialization()

    Catch ex As Exception
      Throw
    End Try
  End Sub

  Private Shared Sub UpdateSettings()
    ' Upgrade copies values saved by an earlier application version; IsUpdated stops it from
    ' running again while that flag stays True.
    If My.Settings.IsUpdated = False Then
      My.Settings.Upgrade()
      My.Settings.IsUpdated = True
    End If
  End Sub

  ''' <summary>
  ''' Forces that the <see cref="Initializer"/> will be initialized.
  ''' </summary>
  Public Shared Sub ForceInstanceInitialization()

    '
    ' set intialized to true
    '
    _isInitialized = True

    '
    ' do initialization
    '

    InitFormats()
  End Sub

  Private Shared Sub InitFormats()
    SetStandardFormats()
    SetExportFormats()
    ' This replaces the shared parametrization used by the ROI calculator builder, so every later
    ' calculation made through it picks up this configuration.
    ROI.RoiValuesCalculator.RoiAlgorithmCalculatorBuilderStandardParametrization.Parametrization = New CommonTypes.MeasurementCreatorConfiguration()
  End Sub


  Private Shared Sub SetStandardFormats()
    Dim standardFormats As FormatDictionary = StandardFormatFactory.StandardFormats

    ' Two stops at offset 0.5, one colored and one transparent, give a hard edge instead of a
    ' blend, so each gradient period is half colored and half clear.
    Dim brushOrange = New GradientStopCollection()
    brushOrange.Add(New GradientStop(Color.FromArgb(60, 251, 170, 70), 0.0))
    brushOrange.Add(New GradientStop(Color.FromArgb(60, 251, 170, 70), 0.5))
    brushOrange.Add(New GradientStop(Colors.Transparent, 0.5))
    brushOrange.Add(New GradientStop(Colors.Transparent, 1.0))

    Dim gradientBrushOrangeStripes = New LinearGradientBrush(brushOrange)
    gradientBrushOrangeStripes.StartPoint = New Point(0, 0)
    gradientBrushOrangeStripes.EndPoint = New Point(10, 10)
    ' Absolute mapping with Repeat tiles the 0,0 to 10,10 gradient across the whole area, giving
    ' diagonal stripes every 10 units regardless of element size.
    gradientBrushOrangeStripes.MappingMode = BrushMappingMode.Absolute
    gradientBrushOrangeStripes.SpreadMethod = GradientSpreadMethod.Repeat


    ' Alpha 60 of 255 makes the pre-pulse interval fill and outline about 24 percent opaque in the
    ' same orange tone.
    standardFormats.AddOrSet(ItemTypes.PrePulseTimeInterval, New FormatForValueOfTimeInterval() With {
      .FillColor = New SolidColorBrush(Color.FromArgb(60, 251, 170, 70)),
      .StrokeColor = New SolidColorBrush(Color.FromArgb(60, 251, 170, 70))
    })


    Dim brushGray = New GradientStopCollection()
    brushGray.Add(New GradientStop(Color.FromArgb(255, 160, 160, 160), 0.0))
    brushGray.Add(New GradientStop(Color.FromArgb(255, 160, 160, 160), 0.5))
    brushGray.Add(New GradientStop(Colors.Transparent, 0.5))
    brushGray.Add(New GradientStop(Colors.Transparent, 1.0))

    Dim gradientBrushGrayStripes = New LinearGradientBrush(brushGray)
    gradientBrushGrayStripes.StartPoint = New Point(0, 0)
    gradientBrushGrayStripes.EndPoint = New Point(10, 10)
    gradientBrushGrayStripes.MappingMode = BrushMappingMode.Absolute
    gradientBrushGrayStripes.SpreadMethod = GradientSpreadMethod.Repeat
    ' Opacity multiplies the stop alphas, so the fully opaque gray stripes render at 25 percent.
    gradientBrushGrayStripes.Opacity = 0.25

    ' 255 * 0.18 is 45.9, which becomes an alpha of about 46, so both main-signal intervals get a
    ' black fill and outline at roughly 18 percent opacity, each with its own brush instances.
    standardFormats.AddOrSet(ItemTypes.PreMainSignalInterval, New FormatForValueOfTimeInterval() With {
      .FillColor = New SolidColorBrush(Color.FromArgb(255 * 0.18, 0, 0, 0)),
      .StrokeColor = New SolidColorBrush(Color.FromArgb(255 * 0.18, 0, 0, 0)),
      .StrokeThickness = 1.0
    })
    standardFormats.AddOrSet(ItemTypes.PostMainSignalInterval, New FormatForValueOfTimeInterval() With {
      .FillColor = New SolidColorBrush(Color.FromArgb(255 * 0.18, 0, 0, 0)),
      .StrokeColor = New SolidColorBrush(Color.FromArgb(255 * 0.18, 0, 0, 0)),
      .StrokeThickness = 1.0
    })

  End Sub

  Private Shared Sub SetExportFormats()
    Dim exportStandardFormats As FormatDictionary = ExportFormatFactory.StandardFormats

    ' Exported voltages use a fixed kilo prefix with one decimal digit instead of automatic
    ' scaling, so for example 1234 V would be written as 1.2 kV.
    exportStandardFormats.AddOrSet(StandardUnits.Volt, New FormatForValueOfNumeric() With {.ScaleModeFixPrefix = New SIMetricPrefix(MetricPrefix.Kilo), .ScaleMode = ScaleMode.Fixed, .DecimalDigits = 1})
  End Sub


End Class
