Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types

Namespace Algorithms.Management

    ''' <summary>
    ''' Names the item types of a measurement with up to three regions of interest set by its
    ''' profile: where each region starts and ends, how long it lasts, its pulse count, and the
    ''' pairs (region item, standard item) that map one region's values onto the standard items.
    ''' </summary>
    Public Interface IParametrizeAProfileWithRoiVirtualMeasurement
        Inherits IParametrizeAVirtualMeasurement

        ReadOnly Property IsComboModeEnabledItemType As ItemType
        ReadOnly Property PreMainSignalIntervalItemType As ItemType
        ReadOnly Property StartTimeRoi1ItemType As ItemType
        ReadOnly Property StartTimeRoi2ItemType As ItemType
        ReadOnly Property StartTimeRoi3ItemType As ItemType
        ReadOnly Property EndTimeRoi1ItemType As ItemType
        ReadOnly Property EndTimeRoi2ItemType As ItemType
        ReadOnly Property EndTimeRoi3ItemType As ItemType
        ReadOnly Property DurationRoi1ItemType As ItemType
        ReadOnly Property DurationRoi2ItemType As ItemType
        ReadOnly Property DurationRoi3ItemType As ItemType
        ReadOnly Property PulseCountRoi1ItemType As ItemType
        ReadOnly Property PulseCountRoi2ItemType As ItemType
        ReadOnly Property PulseCountRoi3ItemType As ItemType
        ReadOnly Property Roi1ItemTypesToMap As ReadOnlyCollection(Of (ItemType, ItemType))
        ReadOnly Property Roi2ItemTypesToMap As ReadOnlyCollection(Of (ItemType, ItemType))
        ReadOnly Property Roi3ItemTypesToMap As ReadOnlyCollection(Of (ItemType, ItemType))

    End Interface

End Namespace
