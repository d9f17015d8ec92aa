' Supplies item-type identifiers for a measurement profile split into up to three regions of
' interest (ROIs). Every property returns a fixed ItemTypes constant or a table built from
' constants, so the class holds no measurement data. Besides single identifiers for combo mode,
' the pre-main-signal interval, and each ROI's start, end, duration and pulse count, it exposes
' three tables. Each table pairs a ROI-suffixed item type with its plain counterpart. No algorithm
' factories are supplied, so the only instance state is the three private pair sets, which the
' members here only read.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Algorithms.Management
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes
''' <summary>
''' Most properties satisfy IParametrizeAProfileWithRoiVirtualMeasurement, and the base
''' MeasurementCreatorConfiguration receives the two overrides. HasProfileRoiItemType and
''' IsExtendedMeasurementItemType have no Implements clause, so they can be reached only through a
''' reference typed as this class.
''' </summary>
Public Class MeasurementCreatorConfigurationForRegionModeExtraction
    Inherits MeasurementCreatorConfiguration
    Implements IParametrizeAProfileWithRoiVirtualMeasurement

    ''' <summary>
    ''' Each getter returns the same shared constant on every call, so different instances of this
    ''' configuration report identical item types.
    ''' </summary>
    Public ReadOnly Property IsComboModeEnabledItemType As ItemType Implements IParametrizeAProfileWithRoiVirtualMeasurement.IsComboModeEnabledItemType
        Get
            Return ItemTypes.IsComboModeEnabled
        End Get
    End Property

    ''' <summary>
    ''' Not part of the interface mapping, so code holding only an
    ''' IParametrizeAProfileWithRoiVirtualMeasurement reference cannot see this property.
    ''' </summary>
    Public ReadOnly Property HasProfileRoiItemType As ItemType
        Get
            Return ItemTypes.HasProfileRoi
        End Get
    End Property

    ''' <summary>
    ''' The property name and the constant it returns differ: it yields
    ''' ItemTypes.IsExtendedMeasurementMode. Search for that constant when tracing its use.
    ''' </summary>
    Public ReadOnly Property IsExtendedMeasurementItemType As ItemType
        Get
            Return ItemTypes.IsExtendedMeasurementMode
        End Get
    End Property

    ''' <summary>
    ''' Interface member with no counterpart in the three ROI tables, so it is reported on its own
    ''' and never remapped to a plain item type.
    ''' </summary>
    Public ReadOnly Property PreMainSignalIntervalItemType As ItemType Implements IParametrizeAProfileWithRoiVirtualMeasurement.PreMainSignalIntervalItemType
        Get
            Return ItemTypes.PreMainSignalInterval
        End Get
    End Property

    ''' <summary>
    ''' The three start-time properties follow one pattern, differing only in the ROI index of the
    ''' returned constant. Neither start nor end times appear in the mapping tables.
    ''' </summary>
    Public ReadOnly Property StartTimeRoi1ItemType As ItemType Implements IParametrizeAProfileWithRoiVirtualMeasurement.StartTimeRoi1ItemType
        Get
            Return ItemTypes.StartTimeRoi1
        End Get
    End Property

    Public ReadOnly Property StartTimeRoi2ItemType As ItemType Implements IParametrizeAProfileWithRoiVirtualMeasurement.StartTimeRoi2ItemType
        Get
            Return ItemTypes.StartTimeRoi2
        End Get
    End Property

    Public ReadOnly Property StartTimeRoi3ItemType As ItemType Implements IParametrizeAProfileWithRoiVirtualMeasurement.StartTimeRoi3ItemType
        Get
            Return ItemTypes.StartTimeRoi3
        End Get
    End Property

    ''' <summary>
    ''' End times mirror the start times above. Nothing here checks that an end lies after its
    ''' start; the class only names the item types.
    ''' </summary>
    Public ReadOnly Property EndTimeRoi1ItemType As ItemType Implements IParametrizeAProfileWithRoiVirtualMeasurement.EndTimeRoi1ItemType
        Get
            Return ItemTypes.EndTimeRoi1
        End Get
    End Property

    Public ReadOnly Property EndTimeRoi2ItemType As ItemType Implements IParametrizeAProfileWithRoiVirtualMeasurement.EndTimeRoi2ItemType
        Get
            Return ItemTypes.EndTimeRoi2
        End Get
    End Property

    Public ReadOnly Property EndTimeRoi3ItemType As ItemType Implements IParametrizeAProfileWithRoiVirtualMeasurement.EndTimeRoi3ItemType
        Get
            Return ItemTypes.EndTimeRoi3
        End Get
    End Property

    ''' <summary>
    ''' DurationRoi1 is also the first key in _roi1ItemTypesToMap, paired there with
    ''' ItemTypes.Duration. The same item type is therefore both exposed directly and listed for
    ''' mapping.
    ''' </summary>
    Public ReadOnly Property DurationRoi1ItemType As ItemType Implements IParametrizeAProfileWithRoiVirtualMeasurement.DurationRoi1ItemType
        Get
            Return ItemTypes.DurationRoi1
        End Get
    End Property

    Public ReadOnly Property DurationRoi2ItemType As ItemType Implements IParametrizeAProfileWithRoiVirtualMeasurement.DurationRoi2ItemType
        Get
            Return ItemTypes.DurationRoi2
        End Get
    End Property

    Public ReadOnly Property DurationRoi3ItemType As ItemType Implements IParametrizeAProfileWithRoiVirtualMeasurement.DurationRoi3ItemType
        Get
            Return ItemTypes.DurationRoi3
        End Get
    End Property

    ''' <summary>
    ''' The property is named PulseCount, but it returns the TotalPulseCount constants.
    ''' TotalPulseCountRoi1 also appears in the ROI 1 table, paired with ItemTypes.TotalPulseCount.
    ''' </summary>
    Public ReadOnly Property PulseCountRoi1ItemType As ItemType Implements IParametrizeAProfileWithRoiVirtualMeasurement.PulseCountRoi1ItemType
        Get
            Return ItemTypes.TotalPulseCountRoi1
        End Get
    End Property

    Public ReadOnly Property PulseCountRoi2ItemType As ItemType Implements IParametrizeAProfileWithRoiVirtualMeasurement.PulseCountRoi2ItemType
        Get
            Return ItemTypes.TotalPulseCountRoi2
        End Get
    End Property

    Public ReadOnly Property PulseCountRoi3ItemType As ItemType Implements IParametrizeAProfileWithRoiVirtualMeasurement.PulseCountRoi3ItemType
        Get
            Return ItemTypes.TotalPulseCountRoi3
        End Get
    End Property

    ''' <summary>
    ''' Overrides the base list with the shared ItemTypes.RoiVirtualMeasurementCopyItemTypes
    ''' collection, returned as is, rather than anything derived from the three mapping tables.
    ''' </summary>
    Public Overrides ReadOnly Property ItemTypesToCopy As ReadOnlyCollection(Of ItemType)
        Get
            Return ItemTypes.RoiVirtualMeasurementCopyItemTypes
        End Get
    End Property

    ''' <summary>
    ''' Visual Basic runs the instance field initializers right after MyBase.New returns. The three
    ''' pair sets below are therefore filled by the time construction completes.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Each call wraps a fresh ReadOnlyCollection around the shared empty array from Array.Empty.
    ''' Callers iterating it get zero factories, so this configuration contributes no
    ''' algorithm-derived items.
    ''' </summary>
    Public Overrides ReadOnly Property ParametrizedAlgorithms As ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)
        Get
            Return New ReadOnlyCollection(Of MeasurementItemFromAlgorithmFactory)(Array.Empty(Of MeasurementItemFromAlgorithmFactory)())
        End Get
    End Property

    ''' <summary>
    ''' Each tuple holds a ROI 1 item type first and the plain item type second. For example,
    ''' (ItemTypes.DoseRoi1, ItemTypes.Dose) links the ROI 1 dose to the general dose type.
    ''' Forty-three pairs are listed. Because this is a HashSet of value tuples, a pair equal to one
    ''' already present is dropped silently instead of raising an error. Its enumeration order is
    ''' not a documented guarantee, so consumers should not depend on the order of the pairs.
    ''' </summary>
    Private ReadOnly _roi1ItemTypesToMap As New HashSet(Of (ItemType, ItemType)) From {
            (ItemTypes.DurationRoi1, ItemTypes.Duration),
            (ItemTypes.CurrentRateRoi1, ItemTypes.CurrentRate),
            (ItemTypes.CurrentRoi1, ItemTypes.Current),
            (ItemTypes.DoseAreaProductPermAsRoi1, ItemTypes.DoseAreaProductPermAs),
            (ItemTypes.DoseAreaProductPerPulseRoi1, ItemTypes.DoseAreaProductPerPulse),
            (ItemTypes.DoseAreaProductRateRoi1, ItemTypes.DoseAreaProductRate),
            (ItemTypes.DoseAreaProductRoi1, ItemTypes.DoseAreaProduct),
            (ItemTypes.DoseLengthProductPermAsRoi1, ItemTypes.DoseLengthProductPermAs),
            (ItemTypes.DoseLengthProductPerPulseRoi1, ItemTypes.DoseLengthProductPerPulse),
            (ItemTypes.DoseLengthProductRateRoi1, ItemTypes.DoseLengthProductRate),
            (ItemTypes.DoseLengthProductRoi1, ItemTypes.DoseLengthProduct),
            (ItemTypes.DosePermAsRoi1, ItemTypes.DosePermAs),
            (ItemTypes.DosePerPulseRoi1, ItemTypes.DosePerPulse),
            (ItemTypes.CurrentPerPulseRoi1, ItemTypes.CurrentPerPulse),
            (ItemTypes.DoseRateRoi1, ItemTypes.DoseRate),
            (ItemTypes.DoseRatioDDByAgmsRoi1, ItemTypes.DoseRatioDDByAgms),
            (ItemTypes.DoseRatioDDByICRoi1, ItemTypes.DoseRatioDDByIC),
            (ItemTypes.DoseRatioICByAgmsRoi1, ItemTypes.DoseRatioICByAgms),
            (ItemTypes.DoseRoi1, ItemTypes.Dose),
            (ItemTypes.FiltrationRoi1, ItemTypes.Filtration),
            (ItemTypes.HVLRoi1, ItemTypes.HVL),
            (ItemTypes.IlluminanceRateRoi1, ItemTypes.IlluminanceRate),
            (ItemTypes.KiloVoltPeakRoi1, ItemTypes.KiloVoltPeak),
            (ItemTypes.KVAverageRoi1, ItemTypes.KVAverage),
            (ItemTypes.KVFftAveragekVRoi1, ItemTypes.KVFftAveragekV),
            (ItemTypes.KVPPVRoi1, ItemTypes.KVPPV),
            (ItemTypes.LuminanceRateRoi1, ItemTypes.LuminanceRate),
            (ItemTypes.PulseAverageDurationRoi1, ItemTypes.PulseAverageDuration),
            (ItemTypes.PulseRateRoi1, ItemTypes.PulseRate),
            (ItemTypes.TotalPulseCountRoi1, ItemTypes.TotalPulseCount),
            (ItemTypes.PeakAverageRateRoi1, ItemTypes.PeakAverageRate),
            (ItemTypes.CalibrationTitleRoi1, ItemTypes.CalibrationTitle),
            (ItemTypes.PrePulseDetectedRoi1, ItemTypes.PrePulseDetected),
            (ItemTypes.PrePulseDurationRoi1, ItemTypes.PrePulseDuration),
            (ItemTypes.ErrorMessageRoi1, ItemTypes.ErrorMessage),
            (ItemTypes.FiltrationIsTooHighRoi1, ItemTypes.FiltrationIsTooHigh),
            (ItemTypes.FiltrationIsTooLowRoi1, ItemTypes.FiltrationIsTooLow),
            (ItemTypes.IsLowDoseModeRoi1, ItemTypes.IsLowDoseMode),
            (ItemTypes.KVIsTooHighRoi1, ItemTypes.KVIsTooHigh),
            (ItemTypes.KVIsTooLowRoi1, ItemTypes.KVIsTooLow),
            (ItemTypes.KVPIsTooLowRoi1, ItemTypes.KVPIsTooLow),
            (ItemTypes.KVPPVISTooLowRoi1, ItemTypes.KVPPVISTooLow),
            (ItemTypes.RoiIsTooNarrowRoi1, ItemTypes.RoiIsTooNarrow)
        }

    ''' <summary>
    ''' ToList copies the set into a new list on every access, and the ReadOnlyCollection wrapper
    ''' stops callers from adding or removing pairs. Each read therefore costs one 43-element copy
    ''' and gives an independent snapshot.
    ''' </summary>
    Public ReadOnly Property Roi1ItemTypesToMap As ReadOnlyCollection(Of (ItemType, ItemType)) Implements IParametrizeAProfileWithRoiVirtualMeasurement.Roi1ItemTypesToMap
        Get
            Return New ReadOnlyCollection(Of (ItemType, ItemType))(_roi1ItemTypesToMap.ToList)
        End Get
    End Property

    ''' <summary>
    ''' Lists the same plain targets as the ROI 1 set, in the same order, differing only in the Roi2
    ''' suffix of the first element. A target added to or removed from one table and not the others
    ''' makes the ROIs report different item sets.
    ''' </summary>
    Private ReadOnly _roi2ItemTypesToMap As New HashSet(Of (ItemType, ItemType)) From {
            (ItemTypes.DurationRoi2, ItemTypes.Duration),
            (ItemTypes.CurrentRateRoi2, ItemTypes.CurrentRate),
            (ItemTypes.CurrentRoi2, ItemTypes.Current),
            (ItemTypes.DoseAreaProductPermAsRoi2, ItemTypes.DoseAreaProductPermAs),
            (ItemTypes.DoseAreaProductPerPulseRoi2, ItemTypes.DoseAreaProductPerPulse),
            (ItemTypes.DoseAreaProductRateRoi2, ItemTypes.DoseAreaProductRate),
            (ItemTypes.DoseAreaProductRoi2, ItemTypes.DoseAreaProduct),
            (ItemTypes.DoseLengthProductPermAsRoi2, ItemTypes.DoseLengthProductPermAs),
            (ItemTypes.DoseLengthProductPerPulseRoi2, ItemTypes.DoseLengthProductPerPulse),
            (ItemTypes.DoseLengthProductRateRoi2, ItemTypes.DoseLengthProductRate),
            (ItemTypes.DoseLengthProductRoi2, ItemTypes.DoseLengthProduct),
            (ItemTypes.DosePermAsRoi2, ItemTypes.DosePermAs),
            (ItemTypes.DosePerPulseRoi2, ItemTypes.DosePerPulse),
            (ItemTypes.CurrentPerPulseRoi2, ItemTypes.CurrentPerPulse),
            (ItemTypes.DoseRateRoi2, ItemTypes.DoseRate),
            (ItemTypes.DoseRatioDDByAgmsRoi2, ItemTypes.DoseRatioDDByAgms),
            (ItemTypes.DoseRatioDDByICRoi2, ItemTypes.DoseRatioDDByIC),
            (ItemTypes.DoseRatioICByAgmsRoi2, ItemTypes.DoseRatioICByAgms),
            (ItemTypes.DoseRoi2, ItemTypes.Dose),
            (ItemTypes.FiltrationRoi2, ItemTypes.Filtration),
            (ItemTypes.HVLRoi2, ItemTypes.HVL),
            (ItemTypes.IlluminanceRateRoi2, ItemTypes.IlluminanceRate),
            (ItemTypes.KiloVoltPeakRoi2, ItemTypes.KiloVoltPeak),
            (ItemTypes.KVAverageRoi2, ItemTypes.KVAverage),
            (ItemTypes.KVFftAveragekVRoi2, ItemTypes.KVFftAveragekV),
            (ItemTypes.KVPPVRoi2, ItemTypes.KVPPV),
            (ItemTypes.LuminanceRateRoi2, ItemTypes.LuminanceRate),
            (ItemTypes.PulseAverageDurationRoi2, ItemTypes.PulseAverageDuration),
            (ItemTypes.PulseRateRoi2, ItemTypes.PulseRate),
            (ItemTypes.TotalPulseCountRoi2, ItemTypes.TotalPulseCount),
            (ItemTypes.PeakAverageRateRoi2, ItemTypes.PeakAverageRate),
            (ItemTypes.CalibrationTitleRoi2, ItemTypes.CalibrationTitle),
            (ItemTypes.PrePulseDetectedRoi2, ItemTypes.PrePulseDetected),
            (ItemTypes.PrePulseDurationRoi2, ItemTypes.PrePulseDuration),
            (ItemTypes.ErrorMessageRoi2, ItemTypes.ErrorMessage),
            (ItemTypes.FiltrationIsTooHighRoi2, ItemTypes.FiltrationIsTooHigh),
            (ItemTypes.FiltrationIsTooLowRoi2, ItemTypes.FiltrationIsTooLow),
            (ItemTypes.IsLowDoseModeRoi2, ItemTypes.IsLowDoseMode),
            (ItemTypes.KVIsTooHighRoi2, ItemTypes.KVIsTooHigh),
            (ItemTypes.KVIsTooLowRoi2, ItemTypes.KVIsTooLow),
            (ItemTypes.KVPIsTooLowRoi2, ItemTypes.KVPIsTooLow),
            (ItemTypes.KVPPVISTooLowRoi2, ItemTypes.KVPPVISTooLow),
            (ItemTypes.RoiIsTooNarrowRoi2, ItemTypes.RoiIsTooNarrow)
        }

    ''' <summary>
    ''' Builds a snapshot the same way as Roi1ItemTypesToMap, so repeated reads return distinct list
    ''' objects with equal contents.
    ''' </summary>
    Public ReadOnly Property Roi2ItemTypesToMap As ReadOnlyCollection(Of (ItemType, ItemType)) Implements IParametrizeAProfileWithRoiVirtualMeasurement.Roi2ItemTypesToMap
        Get
            Return New ReadOnlyCollection(Of (ItemType, ItemType))(_roi2ItemTypesToMap.ToList)
        End Get
    End Property

    ''' <summary>
    ''' ROI 3 counterpart of the two sets above, again pairing each Roi3 item type with the same
    ''' plain target. For example, TotalPulseCountRoi3 maps to TotalPulseCount, the same target used
    ''' by PulseCountRoi1ItemType's ROI 1 constant in its own table.
    ''' </summary>
    Private ReadOnly _roi3ItemTypesToMap As New HashSet(Of (ItemType, ItemType)) From {
            (ItemTypes.DurationRoi3, ItemTypes.Duration),
            (ItemTypes.CurrentRateRoi3, ItemTypes.CurrentRate),
            (ItemTypes.CurrentRoi3, ItemTypes.Current),
            (ItemTypes.DoseAreaProductPermAsRoi3, ItemTypes.DoseAreaProductPermAs),
            (ItemTypes.DoseAreaProductPerPulseRoi3, ItemTypes.DoseAreaProductPerPulse),
            (ItemTypes.DoseAreaProductRateRoi3, ItemTypes.DoseAreaProductRate),
            (ItemTypes.DoseAreaProductRoi3, ItemTypes.DoseAreaProduct),
            (ItemTypes.DoseLengthProductPermAsRoi3, ItemTypes.DoseLengthProductPermAs),
            (ItemTypes.DoseLengthProductPerPulseRoi3, ItemTypes.DoseLengthProductPerPulse),
            (ItemTypes.DoseLengthProductRateRoi3, ItemTypes.DoseLengthProductRate),
            (ItemTypes.DoseLengthProductRoi3, ItemTypes.DoseLengthProduct),
            (ItemTypes.DosePermAsRoi3, ItemTypes.DosePermAs),
            (ItemTypes.DosePerPulseRoi3, ItemTypes.DosePerPulse),
            (ItemTypes.CurrentPerPulseRoi3, ItemTypes.CurrentPerPulse),
            (ItemTypes.DoseRateRoi3, ItemTypes.DoseRate),
            (ItemTypes.DoseRatioDDByAgmsRoi3, ItemTypes.DoseRatioDDByAgms),
            (ItemTypes.DoseRatioDDByICRoi3, ItemTypes.DoseRatioDDByIC),
            (ItemTypes.DoseRatioICByAgmsRoi3, ItemTypes.DoseRatioICByAgms),
            (ItemTypes.DoseRoi3, ItemTypes.Dose),
            (ItemTypes.FiltrationRoi3, ItemTypes.Filtration),
            (ItemTypes.HVLRoi3, ItemTypes.HVL),
            (ItemTypes.IlluminanceRateRoi3, ItemTypes.IlluminanceRate),
            (ItemTypes.KiloVoltPeakRoi3, ItemTypes.KiloVoltPeak),
            (ItemTypes.KVAverageRoi3, ItemTypes.KVAverage),
            (ItemTypes.KVFftAveragekVRoi3, ItemTypes.KVFftAveragekV),
            (ItemTypes.KVPPVRoi3, ItemTypes.KVPPV),
            (ItemTypes.LuminanceRateRoi3, ItemTypes.LuminanceRate),
            (ItemTypes.PulseAverageDurationRoi3, ItemTypes.PulseAverageDuration),
            (ItemTypes.PulseRateRoi3, ItemTypes.PulseRate),
            (ItemTypes.TotalPulseCountRoi3, ItemTypes.TotalPulseCount),
            (ItemTypes.PeakAverageRateRoi3, ItemTypes.PeakAverageRate),
            (ItemTypes.CalibrationTitleRoi3, ItemTypes.CalibrationTitle),
            (ItemTypes.PrePulseDetectedRoi3, ItemTypes.PrePulseDetected),
            (ItemTypes.PrePulseDurationRoi3, ItemTypes.PrePulseDuration),
            (ItemTypes.ErrorMessageRoi3, ItemTypes.ErrorMessage),
            (ItemTypes.FiltrationIsTooHighRoi3, ItemTypes.FiltrationIsTooHigh),
            (ItemTypes.FiltrationIsTooLowRoi3, ItemTypes.FiltrationIsTooLow),
            (ItemTypes.IsLowDoseModeRoi3, ItemTypes.IsLowDoseMode),
            (ItemTypes.KVIsTooHighRoi3, ItemTypes.KVIsTooHigh),
            (ItemTypes.KVIsTooLowRoi3, ItemTypes.KVIsTooLow),
            (ItemTypes.KVPIsTooLowRoi3, ItemTypes.KVPIsTooLow),
            (ItemTypes.KVPPVISTooLowRoi3, ItemTypes.KVPPVISTooLow),
            (ItemTypes.RoiIsTooNarrowRoi3, ItemTypes.RoiIsTooNarrow)
        }

    ''' <summary>
    ''' Last of the three table accessors. Like the others, it allocates a new read-only list per
    ''' call, so callers that read it repeatedly in a loop may want to cache the result.
    ''' </summary>
    Public ReadOnly Property Roi3ItemTypesToMap As ReadOnlyCollection(Of (ItemType, ItemType)) Implements IParametrizeAProfileWithRoiVirtualMeasurement.Roi3ItemTypesToMap
        Get
            Return New ReadOnlyCollection(Of (ItemType, ItemType))(_roi3ItemTypesToMap.ToList)
        End Get
    End Property
End Class
End Namespace
