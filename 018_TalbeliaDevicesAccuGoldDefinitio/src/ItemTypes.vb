Imports System.Collections.ObjectModel
Imports System.Globalization
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Types

''' <summary>
''' Contains values and properties that represent the different item types.
''' </summary>
Public NotInheritable Class ItemTypes

#Region "Fields"

    ''' <summary>
    ''' Shared field initializers run in declaration order, and all of them run before the Shared
    ''' Sub New body. Every ItemType field below calls LabelResource on this instance, so this
    ''' declaration must stay above all of them. If it were moved lower, it would still be Nothing
    ''' when the first ItemType is built. The resulting exception would then surface as
    ''' TypeInitializationException on every later use of ItemTypes.
    ''' </summary>
    Private Shared ReadOnly _labelsResourceManager As New LabelResourceManager(GetType(ItemTypes))

    ''' <summary>
    ''' These fields are not ReadOnly, but the shown code assigns each one only once, in its own
    ''' Create method, during the shared constructor. Before that assignment each field is Nothing,
    ''' which only matters while the shared constructor is running.
    ''' </summary>
    Private Shared _additionalItemTypes As ReadOnlyCollection(Of ItemType)
    ''' <summary>
    ''' Assigned in CreateStandardItemTypesList, the first builder the shared constructor runs, to a
    ''' 12-entry wrapper around a Collection(Of ItemType) rather than a List. Every later builder
    ''' that appends standard sensor items reads it through StandardSensorItemTypes.
    ''' </summary>
    Private Shared _standardSensorItemTypes As ReadOnlyCollection(Of ItemType)
    ''' <summary>
    ''' Assigned in CreateRoiItemTypesList to 135 entries grouped as 45 triples. CommonItemTypes and
    ''' RoiVirtualMeasurementCopyItemTypes both append it whole, so an entry placed there reaches
    ''' those two lists and, through CommonItemTypes, AllItemTypes as well.
    ''' </summary>
    Private Shared _roiItemTypes As ReadOnlyCollection(Of ItemType)
    ''' <summary>
    ''' Assigned in CreateCommonItemTypesList to 299 entries: 91 added one by one, followed by the
    ''' 73 additional and the 135 ROI entries. CreateAllItemTypes is the only builder that reads it.
    ''' </summary>
    Private Shared _commonItemTypes As ReadOnlyCollection(Of ItemType)
    ''' <summary>
    ''' Assigned in CreateVirtualMeasurementCopyItemTypesList to 92 entries. No builder in this
    ''' class reads it afterwards, so it only serves callers of VirtualMeasurementCopyItemTypes.
    ''' </summary>
    Private Shared _virtualMeasurementCopyItemTypes As ReadOnlyCollection(Of ItemType)
    ''' <summary>
    ''' Assigned by the last call in the shared constructor, to the 219 entries left after ten
    ''' removals. No builder reads it, so nothing inside this class depends on its contents.
    ''' </summary>
    Private Shared _roiVirtualMeasurementCopyItemTypes As ReadOnlyCollection(Of ItemType)
    ''' <summary>
    ''' Assigned in CreateAllItemTypes to 366 entries. Every ItemType field declared in this class
    ''' appears in it exactly once, because each field is added to exactly one of the four lists it
    ''' concatenates.
    ''' </summary>
    Private Shared _allItemTypes As ReadOnlyCollection(Of ItemType)
    ''' <summary>
    ''' Assigned in CreateObsoleteItemTypesList to 53 entries taken from the Standard, Obsolete,
    ''' Calculated and Deprecated regions. It shares no entry with StandardSensorItemTypes,
    ''' CommonItemTypes or ResultSelectionLabelItemTypes, and that is what keeps AllItemTypes free
    ''' of repeats.
    ''' </summary>
    Private Shared _obsoleteItemTypes As ReadOnlyCollection(Of ItemType)
    ''' <summary>
    ''' Assigned in CreateResultSelectionLabelItemTypesList, which reads no other list and adds
    ''' exactly two fields.
    ''' </summary>
    Private Shared _resultSelectionLabelItemTypes As ReadOnlyCollection(Of ItemType)

#End Region

#Region "Properties - Accessible"

    ''' <summary>
    ''' This returns the same instance on every call, and callers cannot change it. Any read from
    ''' outside the class runs the shared constructor first, so a caller gets either the full list
    ''' or TypeInitializationException, never Nothing.
    ''' </summary>
    Public Shared ReadOnly Property AllItemTypes As ReadOnlyCollection(Of ItemType)
        Get
            ' The order seen here is the AddRange order. Indexes 0 to 11 hold the standard sensor
            ' items, 12 to 310 the common items, 311 to 363 the obsolete items, and 364 and 365
            ' the two result selection labels.
            Return _allItemTypes
        End Get
    End Property

    ''' <summary>
    ''' These are the sensor description items. They are not in CommonItemTypes, but both copy lists
    ''' include them.
    ''' </summary>
    Public Shared ReadOnly Property StandardSensorItemTypes As ReadOnlyCollection(Of ItemType)
        Get
            ' Entries keep their Add order, from CalibrationDate at index 0 to WaveWarningMessage
            ' at index 11. Both copy lists append these twelve right after the additional items.
            Return _standardSensorItemTypes
        End Get
    End Property

    ''' <summary>
    ''' This holds the per-ROI items only. The calculated Roi1 to Roi3 items belong to
    ''' ObsoleteItemTypes, and HasProfileRoi and IsComboModeEnabled belong to CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly Property RoiItemTypes As ReadOnlyCollection(Of ItemType)
        Get
            ' Entries come in triples. For k from 0 to 44, index 3k is a measure's Roi1 item, 3k +
            ' 1 its Roi2 item and 3k + 2 its Roi3 item. For example, indexes 0, 1 and 2 are
            ' CalibrationTitleRoi1 to CalibrationTitleRoi3.
            Return _roiItemTypes
        End Get
    End Property

    ''' <summary>
    ''' This contains every AdditionalItemTypes and RoiItemTypes entry, so anything checked against
    ''' it also matches those two lists.
    ''' </summary>
    Public Shared ReadOnly Property CommonItemTypes As ReadOnlyCollection(Of ItemType)
        Get
            ' Indexes 0 to 90 hold the entries listed by name. Indexes 91 to 163 repeat
            ' AdditionalItemTypes in its own order, and 164 to 298 repeat RoiItemTypes.
            Return _commonItemTypes
        End Get
    End Property

    ''' <summary>
    ''' Every entry here is also in CommonItemTypes and in both copy lists, except the ten that the
    ''' ROI copy list removes.
    ''' </summary>
    Public Shared ReadOnly Property AdditionalItemTypes As ReadOnlyCollection(Of ItemType)
        Get
            ' The 73 entries keep the Add order of CreateAdditionalMeasurementItemTypes. Three
            ' other builders append this collection whole, so an item added here needs no further
            ' edit to appear in CommonItemTypes, AllItemTypes and both copy lists, unless it is
            ' one of the ten the ROI copy list removes.
            Return _additionalItemTypes
        End Get
    End Property

    ''' <summary>
    ''' This includes more than the Obsolete region; see CreateObsoleteItemTypesList for the full
    ''' set.
    ''' </summary>
    Public Shared ReadOnly Property ObsoleteItemTypes As ReadOnlyCollection(Of ItemType)
        Get
            ' Being returned here takes an item out of no other list. HideCalibrationTitle and the
            ' six User items are also returned by VirtualMeasurementCopyItemTypes and
            ' RoiVirtualMeasurementCopyItemTypes.
            Return _obsoleteItemTypes
        End Get
    End Property

    ''' <summary>
    ''' This includes the Additional and StandardSensor items plus the User inputs, and no ROI
    ''' items.
    ''' </summary>
    Public Shared ReadOnly Property VirtualMeasurementCopyItemTypes As ReadOnlyCollection(Of ItemType)
        Get
            ' Index 0 is HideCalibrationTitle, 1 to 6 are the User items, 7 to 79 the additional
            ' items and 80 to 91 the standard sensor items, giving 92 entries.
            Return _virtualMeasurementCopyItemTypes
        End Get
    End Property

    ''' <summary>
    ''' This is the copy set with ROI items added and the ambient, filtration, HVL and TotalDose
    ''' entries removed.
    ''' </summary>
    Public Shared ReadOnly Property RoiVirtualMeasurementCopyItemTypes As ReadOnlyCollection(Of ItemType)
        Get
            ' The removals close the gaps they leave, so entries after a removed item sit at lower
            ' indexes than where they were added. The collection ends with the 135 ROI entries at
            ' indexes 84 to 218.
            Return _roiVirtualMeasurementCopyItemTypes
        End Get
    End Property

    ''' <summary>
    ''' This holds only ResultSelectionLabelCalibration and ResultSelectionLabelKiloVolt.
    ''' </summary>
    Public Shared ReadOnly Property ResultSelectionLabelItemTypes As ReadOnlyCollection(Of ItemType)
        Get
            ' ResultSelectionLabelCalibration is at index 0 and ResultSelectionLabelKiloVolt at
            ' index 1. The same pair closes AllItemTypes at indexes 364 and 365.
            Return _resultSelectionLabelItemTypes
        End Get
    End Property

#End Region

#Region "Properties - Standard"

    ''' <summary>
    ''' The Guid is the item's identity. The label key only chooses display text, which can change
    ''' with culture. This item reads the same label key as EndOfExposureDelay, so both show the
    ''' same text, and only the Guid and the category (Additional here, Flag there) tell them apart.
    ''' </summary>
    Public Shared ReadOnly ActualEndOfExposureDelay As New ItemType(New Guid("5C90B8EF-46FA-4DDC-A669-AD216E158E3E"), _labelsResourceManager.LabelResource("ItemTypeEndOfExposureDelay"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' This field has the Main category, yet it goes into AdditionalItemTypes, not the named part
    ''' of CommonItemTypes. The category argument has no effect on which list an item joins. A
    ''' malformed Guid string in any of these initializers makes New Guid throw FormatException
    ''' during type initialization.
    ''' </summary>
    Public Shared ReadOnly AirPressure As New ItemType(New Guid("5683E234-48AF-9441-A5ED-531556623449"), _labelsResourceManager.LabelResource("ItemTypeAirPressure"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is the first of several items built without a category argument. They take whatever the
    ''' two-argument ItemType constructor assigns, so filtering by StandardItemTypeCategories.Flag
    ''' does not find them, even where they read like flags.
    ''' </summary>
    Public Shared ReadOnly AirPressureIsFromDigitizer As New ItemType(New Guid("4C5F9375-EFCD-8048-92E1-FCFCE2BE362C"), _labelsResourceManager.LabelResource("ItemTypeAirPressureIsFromDigitizer"))
    ''' <summary>
    ''' This is built without a category, like AirPressureIsFromDigitizer above. Both are in
    ''' AdditionalItemTypes, and both are among the ten entries the ROI copy list removes.
    ''' </summary>
    Public Shared ReadOnly AirPressureIsOutOfRange As New ItemType(New Guid("186C7B10-B30E-A148-819C-9E7C7DF6367B"), _labelsResourceManager.LabelResource("ItemTypeAirPressureIsOutOfRange"))
    ''' <summary>
    ''' This has the SensorInfo category but sits in AdditionalItemTypes, not
    ''' StandardSensorItemTypes. So filtering AllItemTypes by category and reading
    ''' StandardSensorItemTypes give different sets.
    ''' </summary>
    Public Shared ReadOnly ApplicationInformalVersion As New ItemType(New Guid("D635CF78-1788-4F43-B080-138D905F48B5"), _labelsResourceManager.LabelResource("ItemTypeApplicationInformalVersion"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' This has the same category and the same list as ApplicationInformalVersion, with a Guid and
    ''' a label key of its own.
    ''' </summary>
    Public Shared ReadOnly ApplicationVersion As New ItemType(New Guid("280EC938-D055-4198-96B2-98DB28E13CA5"), _labelsResourceManager.LabelResource("ItemTypeApplicationVersion"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' This is the first of the 91 entries that CreateCommonItemTypesList adds one at a time, so it
    ''' sits at index 0 of CommonItemTypes and index 12 of AllItemTypes.
    ''' </summary>
    Public Shared ReadOnly Average As New ItemType(New Guid("2C2B1AA9-23B0-42D2-BE7E-48611A38D9F2"), _labelsResourceManager.LabelResource("ItemTypeAverage"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is a Flag placed in CommonItemTypes. FiltrationIsOutOfRange, also a Flag with an
    ''' out-of-range name, goes to AdditionalItemTypes instead.
    ''' </summary>
    Public Shared ReadOnly AveragekVIsOutOfRange As New ItemType(New Guid("1BD6E7BF-1D8F-419F-8DBF-E709A36E6F3C"), _labelsResourceManager.LabelResource("ItemTypeAveragekVIsOutOfRange"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is a Flag in AdditionalItemTypes, so both copy lists carry it.
    ''' </summary>
    Public Shared ReadOnly BackgroundThreshold As New ItemType(New Guid("C91050D6-8030-4F2B-8756-5AC0CD81EA71"), _labelsResourceManager.LabelResource("ItemTypeBackgroundThreshold"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is the first entry of StandardSensorItemTypes, and CalibrationLab and CalibrationReport
    ''' join it there. CalibrationGuid and CalibrationName have the same SensorInfo category but go
    ''' to AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly CalibrationDate As New ItemType(New Guid("A6ED86B7-1FC2-964B-BD17-5329C9F59BD6"), _labelsResourceManager.LabelResource("ItemTypeCalibrationDate"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly CalibrationGuid As New ItemType(New Guid("0C7BEF4B-CA1A-4956-BEF0-B1BEA93C01A0"), _labelsResourceManager.LabelResource("ItemTypeCalibrationGuid"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' This sits in StandardSensorItemTypes at index 1, not in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly CalibrationLab As New ItemType(New Guid("BB15308A-20B9-1544-8E28-3B2B5526BAB6"), _labelsResourceManager.LabelResource("ItemTypeCalibrationLab"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly CalibrationName As New ItemType(New Guid("E02016F5-3033-4A3E-A344-AF37B441AB82"), _labelsResourceManager.LabelResource("ItemTypeCalibrationName"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' This sits in StandardSensorItemTypes at index 2.
    ''' </summary>
    Public Shared ReadOnly CalibrationReport As New ItemType(New Guid("5D78D110-AD27-8C46-8E19-7946938D6850"), _labelsResourceManager.LabelResource("ItemTypeCalibrationReport"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' This uses Main, while CalibrationTitleRoi1 to Roi3 use SensorInfo. This one is in
    ''' AdditionalItemTypes and those three are in RoiItemTypes. So both copy lists carry this
    ''' field, but only the ROI copy list carries the ROI ones.
    ''' </summary>
    Public Shared ReadOnly CalibrationTitle As New ItemType(New Guid("EF429917-8775-42D3-95E2-162D4019A0F5"), _labelsResourceManager.LabelResource("ItemTypeCalibrationTitle"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CanSetEndOfExposureDelay As New ItemType(New Guid("3D2B783A-6222-421F-8A02-AC21799A9C29"), _labelsResourceManager.LabelResource("ItemTypeCanSetEndOfExposureDelay"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This has the Additional category and also sits in AdditionalItemTypes. Many other members of
    ''' that list have other categories.
    ''' </summary>
    Public Shared ReadOnly ConnectionType As New ItemType(New Guid("222F05D9-6D5A-447B-B042-680D01466765"), _labelsResourceManager.LabelResource("ItemTypeConnectionType"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' CorrectionGuid and CorrectionName are both SensorInfo and both in AdditionalItemTypes, at
    ''' indexes 12 and 13.
    ''' </summary>
    Public Shared ReadOnly CorrectionGuid As New ItemType(New Guid("DB4766A9-8B88-4CB9-AD23-EA18406EE3E6"), _labelsResourceManager.LabelResource("ItemTypeCorrectionGuid"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly CorrectionName As New ItemType(New Guid("BB11E21A-3901-44DF-8AE0-D9203A3A58D9"), _labelsResourceManager.LabelResource("ItemTypeCorrectionName"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' This is Main, in CommonItemTypes. CurrentRoi1 to CurrentRoi3 are its counterparts in
    ''' RoiItemTypes.
    ''' </summary>
    Public Shared ReadOnly Current As New ItemType(New Guid("500B087F-3F5E-814A-ACD8-6EF4FE694B6C"), _labelsResourceManager.LabelResource("ItemTypeCurrent"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' Of the Current family, only CurrentPerPulse, CurrentRate and Current have ROI counterparts.
    ''' CurrentRateMax, CurrentRateMin and CurrentRatePerPulse have none.
    ''' </summary>
    Public Shared ReadOnly CurrentPerPulse As New ItemType(New Guid("2000A6D0-0DE9-4680-95A5-0E7361295BFD"), _labelsResourceManager.LabelResource("ItemTypeCurrentPerPulse"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CurrentRate As New ItemType(New Guid("DEEC889B-8F80-AB43-A239-B198FBDC214A"), _labelsResourceManager.LabelResource("ItemTypeCurrentRate"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CurrentRateMax As New ItemType(New Guid("FB20DCE1-E2FB-480A-9E84-32194FCC502C"), _labelsResourceManager.LabelResource("ItemTypeCurrentRateMax"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CurrentRateMin As New ItemType(New Guid("735AB65B-8F6B-4793-87A6-A76046A78669"), _labelsResourceManager.LabelResource("ItemTypeCurrentRateMin"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CurrentRatePerPulse As New ItemType(New Guid("2DB7C223-DB49-4DE1-BF54-1BE6BD9A0455"), _labelsResourceManager.LabelResource("ItemTypeCurrentRatePerPulse"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This has the Wave category. Every Wave item is in CommonItemTypes except IlluminanceWave,
    ''' LuminanceWave and VoltageWave, which are listed as obsolete.
    ''' </summary>
    Public Shared ReadOnly CurrentWave As New ItemType(New Guid("B33A8BB9-8694-FC42-9D65-0FA2DE0B11CF"), _labelsResourceManager.LabelResource("ItemTypeCurrentWave"), StandardItemTypeCategories.Wave)
    ''' <summary>
    ''' This is built with no category, as is DeltaSigmaSignalWorse below. Both still belong to
    ''' StandardSensorItemTypes, which holds Flag, SensorInfo and category-less items side by side.
    ''' </summary>
    Public Shared ReadOnly DeltaSigmaSignalBad As New ItemType(New Guid("6C88DF96-CAE1-F748-A9D6-B771D5F57D54"), _labelsResourceManager.LabelResource("ItemTypeDeltaSigmaSignalBad"))
    Public Shared ReadOnly DeltaSigmaSignalWorse As New ItemType(New Guid("5BF881B2-A800-8C4A-8652-C752D6B4B508"), _labelsResourceManager.LabelResource("ItemTypeDeltaSigmaSignalWorse"))
    ''' <summary>
    ''' This is SensorInfo, in StandardSensorItemTypes at index 5.
    ''' </summary>
    Public Shared ReadOnly Description As New ItemType(New Guid("8E4DF451-1CD5-0B43-A7BA-B0E02FAE3999"), _labelsResourceManager.LabelResource("ItemTypeDescription"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' This is Main, in CommonItemTypes, and DoseRoi1 to DoseRoi3 are its ROI counterparts.
    ''' DosePerTotalDose and TotalDosePerDose are separate fields in other lists.
    ''' </summary>
    Public Shared ReadOnly Dose As New ItemType(New Guid("CDD62C5B-0E82-174C-82BF-632A3D06A4AC"), _labelsResourceManager.LabelResource("ItemTypeDose"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' In the DoseAreaProduct family, the plain, PermAs, PerPulse and Rate fields each have Roi1 to
    ''' Roi3 counterparts. DoseAreaProductRateWave and DoseAreaProductRateHold have none.
    ''' </summary>
    Public Shared ReadOnly DoseAreaProduct As New ItemType(New Guid("45004076-5642-4E4D-AA8F-E249CB7C029F"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProduct"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductPermAs As New ItemType(New Guid("CE27E049-B4BA-4D36-A8EF-DCD5725542A1"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductPermAs"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductPerPulse As New ItemType(New Guid("6F6827E3-5C33-4FAD-916A-3B22E3D531ED"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductPerPulse"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductRate As New ItemType(New Guid("F1A9C604-24FF-4392-B08E-15897113247F"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductRate"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductRateWave As New ItemType(New Guid("7776383F-C3D4-48CC-A577-F8DE4532B610"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductRateWave"), StandardItemTypeCategories.Wave)
    ''' <summary>
    ''' This follows the DoseAreaProduct pattern: the plain, PermAs, PerPulse and Rate fields have
    ''' ROI counterparts, and the RateWave field does not.
    ''' </summary>
    Public Shared ReadOnly DoseLengthProduct As New ItemType(New Guid("CAAE01F1-A741-4251-9BD7-08F1F47A44E8"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProduct"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseLengthProductPermAs As New ItemType(New Guid("A745861F-60EE-4CD8-A258-5C03CCCA282A"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProductPermAs"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseLengthProductPerPulse As New ItemType(New Guid("CAE5BE7B-E64B-4AE5-BAD1-F13F2F7E9E69"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProductPerPulse"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseLengthProductRate As New ItemType(New Guid("3F76D5F1-D177-4F40-8BE6-AC4BA550E523"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProductRate"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseLengthProductRateWave As New ItemType(New Guid("B3379448-D7C9-43E9-81DA-D3B11ADA038A"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProductRateWave"), StandardItemTypeCategories.Wave)
    ''' <summary>
    ''' DosePermAs, DosePerPulse and DoseRate each have Roi1 to Roi3 counterparts in RoiItemTypes.
    ''' </summary>
    Public Shared ReadOnly DosePermAs As New ItemType(New Guid("365B34E7-8759-F54E-9C6E-0DD822414289"), _labelsResourceManager.LabelResource("ItemTypeDosePermAs"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DosePerPulse As New ItemType(New Guid("EBE72E8B-BBA3-B545-8688-93FDA7B733A5"), _labelsResourceManager.LabelResource("ItemTypeDosePerPulse"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main, in CommonItemTypes together with DoseRateMax and DoseRateMin. Those two have
    ''' the Additional category but are added to CommonItemTypes by name.
    ''' </summary>
    Public Shared ReadOnly DoseRate As New ItemType(New Guid("D272C907-CBB0-164F-8CDE-2B9DCB3590BA"), _labelsResourceManager.LabelResource("ItemTypeDoseRate"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' The label key starts with a lowercase "dose" after "ItemType". Keys are passed exactly as
    ''' written, so the resource entry has to match this spelling, and renaming the field must leave
    ''' the key as it is.
    ''' </summary>
    Public Shared ReadOnly DoseRateAndTimeMissingForWaveModeOff As New ItemType(New Guid("FF574354-DC43-4B49-B8A6-A907A13A1AFD"), _labelsResourceManager.LabelResource("ItemTypedoseRateAndTimeMissingForWaveModeOff"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' The Additional category does not put this in AdditionalItemTypes. CreateCommonItemTypesList
    ''' adds it by name, so neither copy list contains it.
    ''' </summary>
    Public Shared ReadOnly DoseRateMax As New ItemType(New Guid("0BA022AE-8432-4B06-8E9D-89EC531C516D"), _labelsResourceManager.LabelResource("ItemTypeDoseRateMax"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' This has the same category and the same list as DoseRateMax.
    ''' </summary>
    Public Shared ReadOnly DoseRateMin As New ItemType(New Guid("38C8C41B-AAC2-4E2A-893B-0CD7CD303780"), _labelsResourceManager.LabelResource("ItemTypeDoseRateMin"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' This is Wave, in CommonItemTypes. DoseRateHold, DoseRateEnd and the ROI dose rate fields are
    ''' separate instances with their own Guids.
    ''' </summary>
    Public Shared ReadOnly DoseRateWave As New ItemType(New Guid("583E2076-0D31-6241-8EFD-92D6ACDEA124"), _labelsResourceManager.LabelResource("ItemTypeDoseRateWave"), StandardItemTypeCategories.Wave)
    ''' <summary>
    ''' This has the Main category but is listed only in ObsoleteItemTypes, along with
    ''' DoseRatioDiodeDose, DoseRatioIonChamberDose and DoseRatioKvDose.
    ''' </summary>
    Public Shared ReadOnly DoseRatio As New ItemType(New Guid("6779BA6C-CB35-1245-A428-661F49820160"), _labelsResourceManager.LabelResource("ItemTypeDoseRatio"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' Unlike the four obsolete DoseRatio fields, this one is in CommonItemTypes and has Roi1 to
    ''' Roi3 counterparts. DoseRatioDDByIC and DoseRatioICByAgms follow the same pattern.
    ''' </summary>
    Public Shared ReadOnly DoseRatioDDByAgms As New ItemType(New Guid("B2BA16D1-C8B1-485E-9E97-84FDCA4CEA4B"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioDDByAgms"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioDDByIC As New ItemType(New Guid("451B3CCD-69FC-4813-89D1-67FF2EC9AEAF"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioDDByIC"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is obsolete, placed only in ObsoleteItemTypes, and it has no ROI counterpart.
    ''' </summary>
    Public Shared ReadOnly DoseRatioDiodeDose As New ItemType(New Guid("893F31A2-421B-FF4D-B09C-88EDB980089B"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioDiodeDose"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioICByAgms As New ItemType(New Guid("F7C1B162-4080-4794-97ED-6736643CCE0D"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioICByAgms"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is obsolete and has no ROI counterpart.
    ''' </summary>
    Public Shared ReadOnly DoseRatioIonChamberDose As New ItemType(New Guid("02FDE66B-F57E-7542-A144-0B8D824FA40D"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioIonChamberDose"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is obsolete, and its key keeps the Kv spelling of the field name.
    ''' </summary>
    Public Shared ReadOnly DoseRatioKvDose As New ItemType(New Guid("E3192D33-9D73-C843-9DC1-0F14E242A907"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioKvDose"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is SensorInfo, in AdditionalItemTypes with other version items such as EngineVersion
    ''' and FirmwareVersion.
    ''' </summary>
    Public Shared ReadOnly DriverVersion As New ItemType(New Guid("27979A0A-AC22-494D-A72E-80A338F80EFF"), _labelsResourceManager.LabelResource("ItemTypeDriverVersion"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' This is Main, in CommonItemTypes, and DurationRoi1 to Roi3 are its ROI counterparts.
    ''' KVDuration, MainSignalDuration, PrePulseDuration and TotalDuration are separate items.
    ''' </summary>
    Public Shared ReadOnly Duration As New ItemType(New Guid("920FE570-2F99-4643-B652-5BFEF582BC82"), _labelsResourceManager.LabelResource("ItemTypeDuration"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is a Flag in CommonItemTypes, so neither copy list contains it.
    ''' </summary>
    Public Shared ReadOnly DynamicPulseThreshold As New ItemType(New Guid("254B88BA-DC2F-4BF3-B752-87A255E267A8"), _labelsResourceManager.LabelResource("ItemTypeDynamicPulseThreshold"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' Inside this class the bare name Empty refers to this field. It is a Main item in
    ''' CommonItemTypes with a Guid and a label of its own.
    ''' </summary>
    Public Shared ReadOnly Empty As New ItemType(New Guid("819D9CF2-5669-4967-A8FE-9B161BB80496"), _labelsResourceManager.LabelResource("ItemTypeEmpty"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This shares its label key with ActualEndOfExposureDelay, so the two cannot be told apart by
    ''' label alone. Both are in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly EndOfExposureDelay As New ItemType(New Guid("B04D0A3C-58BD-431C-927C-AF195DE172E2"), _labelsResourceManager.LabelResource("ItemTypeEndOfExposureDelay"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is SensorInfo, in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly EngineVersion As New ItemType(New Guid("C0B14DC7-FEF8-4DEC-9BF3-D06241C522AE"), _labelsResourceManager.LabelResource("ItemTypeEngineVersion"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' This has no category and sits in AdditionalItemTypes, while ErrorMessageRoi1 to Roi3 are in
    ''' RoiItemTypes. So the plain copy list holds only this one, and the ROI copy list holds all
    ''' four.
    ''' </summary>
    Public Shared ReadOnly ErrorMessage As New ItemType(New Guid("6B042857-0F86-4BFB-BE5C-6A54E76ECDBD"), _labelsResourceManager.LabelResource("ItemTypeErrorMessage"))
    ''' <summary>
    ''' This is a Flag in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly ExtraAl As New ItemType(New Guid("FA972577-45CB-4276-AF1F-06EEB052B0F1"), _labelsResourceManager.LabelResource("ItemTypeExtraAl"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is Main, in AdditionalItemTypes, and the ROI copy list removes it again. FiltrationRoi1
    ''' to Roi3 are different instances, so that removal leaves them in place.
    ''' </summary>
    Public Shared ReadOnly Filtration As New ItemType(New Guid("41FC6B6D-2EB8-8D4B-BC68-570FE440871D"), _labelsResourceManager.LabelResource("ItemTypeFiltration"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is a Flag in AdditionalItemTypes, and it is one of the ten entries removed from the ROI
    ''' copy list.
    ''' </summary>
    Public Shared ReadOnly FiltrationIsOutOfRange As New ItemType(New Guid("6A038D65-357D-4F79-A483-5D765F27E903"), _labelsResourceManager.LabelResource("ItemTypeFiltrationIsOutOfRange"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' Label keys do not follow field names here: there is no "Is" and no "Too" in the key. The
    ''' same pattern appears in the ROI versions, in IsLowDoseMode, IsOutOfRange and the kV limit
    ''' flags. When renaming a field, keep its key.
    ''' </summary>
    Public Shared ReadOnly FiltrationIsTooHigh As New ItemType(New Guid("2F942D98-4933-4F67-AC15-E9BE5152CD9F"), _labelsResourceManager.LabelResource("ItemTypeFiltrationHigh"))
    ''' <summary>
    ''' This has no category, and its key is ItemTypeFiltrationLow. Like FiltrationIsTooHigh it sits
    ''' in CommonItemTypes, so neither copy list contains it.
    ''' </summary>
    Public Shared ReadOnly FiltrationIsTooLow As New ItemType(New Guid("F62F5314-7D29-45DA-BAD3-8944F0F283A9"), _labelsResourceManager.LabelResource("ItemTypeFiltrationLow"))
    ''' <summary>
    ''' This is SensorInfo, in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly FirmwareVersion As New ItemType(New Guid("C9F3D0C2-2A76-3C47-A027-87285AB0F571"), _labelsResourceManager.LabelResource("ItemTypeFirmwareVersion"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' Guid parsing ignores case, so this lowercase string gives the same value an uppercase one
    ''' would. The same is true for IsWaveModeEnabled and MainSignalInterval.
    ''' </summary>
    Public Shared ReadOnly FullResolutionWaveAutoDownloadEnabled As New ItemType(New Guid("1c5478fe-b26c-4acc-83e9-edef0801311e"), _labelsResourceManager.LabelResource("ItemTypeFullResolutionWaveAutoDownloadEnabled"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is a Flag in CommonItemTypes, next to FullResolutionWaveAutoDownloadEnabled.
    ''' </summary>
    Public Shared ReadOnly FullResolutionWaveIsMissing As New ItemType(New Guid("C379EC8F-7888-4181-AFEF-637C84B8390B"), _labelsResourceManager.LabelResource("ItemTypeFullResolutionWaveIsMissing"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This has the Additional category but is added to CommonItemTypes by name, not through
    ''' AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly FullWidthHalfMax As New ItemType(New Guid("A048B510-45CD-43EB-85D0-3133709ABF4D"), _labelsResourceManager.LabelResource("ItemTypeFullWidthHalfMax"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' This is Wave, in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly FWHMInterval As New ItemType(New Guid("F0875F80-69F0-482C-9445-0031540EE2DD"), _labelsResourceManager.LabelResource("ItemTypeFWHMInterval"), StandardItemTypeCategories.Wave)
    ''' <summary>
    ''' This is Main, in CommonItemTypes, and has no ROI counterpart.
    ''' </summary>
    Public Shared ReadOnly FWHMRate As New ItemType(New Guid("E7CDDE48-5C6C-4520-A742-9DC811C631CD"), _labelsResourceManager.LabelResource("ItemTypeFWHMRate"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This has the Additional category and also sits in AdditionalItemTypes, next to
    ''' FirmwareVersion.
    ''' </summary>
    Public Shared ReadOnly HardwareVersion As New ItemType(New Guid("95618F21-ED24-46A8-8820-530E5E5C6AB3"), _labelsResourceManager.LabelResource("ItemTypeHardwareVersion"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' This is SensorInfo. It is listed in ObsoleteItemTypes and also added by name as the first
    ''' entry of both copy lists. No other list holds it.
    ''' </summary>
    Public Shared ReadOnly HideCalibrationTitle As New ItemType(New Guid("08D9A25F-2C36-41FE-B790-5C783CB87F56"), _labelsResourceManager.LabelResource("ItemTypeHideCalibrationTitle"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' This is Main, in AdditionalItemTypes, and it is removed from the ROI copy list. HVLRoi1 to
    ''' Roi3 are separate instances and remain in that list.
    ''' </summary>
    Public Shared ReadOnly HVL As New ItemType(New Guid("61A10190-7CA2-6745-B2C6-AED316F38620"), _labelsResourceManager.LabelResource("ItemTypeHVL"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is listed as obsolete, while IlluminanceRate from the same family stays in
    ''' CommonItemTypes and has ROI counterparts.
    ''' </summary>
    Public Shared ReadOnly IlluminanceIntegral As New ItemType(New Guid("323DEC7E-3D05-5744-8C5D-E1F646123C07"), _labelsResourceManager.LabelResource("ItemTypeIlluminanceIntegral"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main, in CommonItemTypes, and IlluminanceRateRoi1 to Roi3 are its ROI counterparts.
    ''' </summary>
    Public Shared ReadOnly IlluminanceRate As New ItemType(New Guid("B35AE67F-68B2-FA4D-A6F0-E15D8DF71BC2"), _labelsResourceManager.LabelResource("ItemTypeIlluminanceRate"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This has the Wave category and is listed as obsolete.
    ''' </summary>
    Public Shared ReadOnly IlluminanceWave As New ItemType(New Guid("62D39489-E5FF-7043-A4AE-1176D2ACD108"), _labelsResourceManager.LabelResource("ItemTypeIlluminanceWave"), StandardItemTypeCategories.Wave)
    ''' <summary>
    ''' This has the Additional category and sits in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly ImageVersion As New ItemType(New Guid("8719993F-F3EE-4CAF-9F7F-C5080C5ABBEF"), _labelsResourceManager.LabelResource("ItemTypeImageVersion"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' This is a Flag in AdditionalItemTypes. UseDapAsIcForQuickStart is a separate Flag in the
    ''' same list.
    ''' </summary>
    Public Shared ReadOnly IsDAPModeEnabled As New ItemType(New Guid("22200E13-D00F-4ACB-801B-C4C824E0F3AE"), _labelsResourceManager.LabelResource("ItemTypeIsDAPModeEnabled"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is a Flag in AdditionalItemTypes, listed there with IsICEnabled and IsMAEnabled.
    ''' </summary>
    Public Shared ReadOnly IsDDEnabled As New ItemType(New Guid("24A38349-0748-4EA5-8CB8-6708AD68BF9B"), _labelsResourceManager.LabelResource("ItemTypeIsDDEnabled"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is a Flag in CommonItemTypes, so neither copy list contains it.
    ''' </summary>
    Public Shared ReadOnly IsDynamicStopTriggerEnabled As New ItemType(New Guid("F2A40883-B184-45DB-9283-927D0F86FCA8"), _labelsResourceManager.LabelResource("ItemTypeIsDynamicStopTriggerEnabled"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is a Flag in CommonItemTypes. Of the two copy lists, only the ROI one includes it,
    ''' through its own Add call.
    ''' </summary>
    Public Shared ReadOnly IsExtendedMeasurementMode As New ItemType(New Guid("F2C8E5B1-6C3A-4B8A-98F4-5E0A7D2C9E13"), _labelsResourceManager.LabelResource("ItemTypeIsExtendedMeasurementMode"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is a Flag in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly IsFreeRun As New ItemType(New Guid("65715807-93AF-4A6B-8B3A-F087D7AC886B"), _labelsResourceManager.LabelResource("ItemTypeIsFreeRun"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is a Flag in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly IsICEnabled As New ItemType(New Guid("F3BAC07A-B9BD-4773-817A-8B250CBB74E4"), _labelsResourceManager.LabelResource("ItemTypeIsICEnabled"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is a Flag in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly IsLongerThanWaveBuffer As New ItemType(New Guid("E096FF2A-1AFC-40C8-A6AE-5B27D3D164EA"), _labelsResourceManager.LabelResource("ItemTypeIsLongerThanWaveBuffer"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' The label key leaves out the "Is" prefix, and the Roi1 to Roi3 versions follow the same
    ''' pattern.
    ''' </summary>
    Public Shared ReadOnly IsLowDoseMode As New ItemType(New Guid("FF9EBBB3-BB96-43B5-8DF6-25632180F3F7"), _labelsResourceManager.LabelResource("ItemTypeLowDoseMode"))
    ''' <summary>
    ''' This is a Flag in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly IsMAEnabled As New ItemType(New Guid("08634815-76AD-4404-BE6B-4C96D8ACBBB8"), _labelsResourceManager.LabelResource("ItemTypeIsMAEnabled"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This has no category, and its key is ItemTypeOutOfRange. It is in CommonItemTypes, while the
    ''' AirPressure, Filtration and Temperature out-of-range items are in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly IsOutOfRange As New ItemType(New Guid("A19FC5B9-E735-4AA1-97B3-27F20A6E5D49"), _labelsResourceManager.LabelResource("ItemTypeOutOfRange"))
    ''' <summary>
    ''' This is a Flag in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly IsPulsed As New ItemType(New Guid("62D56088-5D33-46BA-8950-1DB56BF7DCD6"), _labelsResourceManager.LabelResource("ItemTypeIsPulsed"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is a Flag in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly IsSlowRiseWaveModeEnabled As New ItemType(New Guid("449CA571-AEEE-40FB-9F14-6580930F9D6A"), _labelsResourceManager.LabelResource("ItemTypeIsSlowRiseWaveModeEnabled"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is a Flag in AdditionalItemTypes, so both copy lists contain it.
    ''' </summary>
    Public Shared ReadOnly IsWaveModeEnabled As New ItemType(New Guid("5fe5b89f-c3df-4875-b942-464c2e820ff6"), _labelsResourceManager.LabelResource("ItemTypeIsWaveModeEnabled"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is a Flag in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly IsWaveTooNoisyForPulseDetection As New ItemType(New Guid("EF450720-F40D-49FE-8A62-A7C5E04B5A69"), _labelsResourceManager.LabelResource("ItemTypeIsWaveTooNoisyForPulseDetection"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' The field is named KiloVoltPeak, but it reads the kVFftkVp key. The Roi1 to Roi3 versions
    ''' follow the same key pattern.
    ''' </summary>
    Public Shared ReadOnly KiloVoltPeak As New ItemType(New Guid("7ED3DD99-D3D1-D344-84EC-67F93F807AF4"), _labelsResourceManager.LabelResource("ItemTypekVFftkVp"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This key starts with a lowercase kV, while KVDuration, KVMaximum and KVMinimum use an
    ''' uppercase KV in theirs. Each key string has to match its resource entry as written.
    ''' </summary>
    Public Shared ReadOnly KVAverage As New ItemType(New Guid("39A64BC3-C02A-1D40-A86E-601D1ACB4961"), _labelsResourceManager.LabelResource("ItemTypekVAverage"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This has the Additional category and is added to CommonItemTypes by name. Its key uses an
    ''' uppercase KV.
    ''' </summary>
    Public Shared ReadOnly KVDuration As New ItemType(New Guid("F66ED1B0-D346-4983-8860-0A32933FE2E6"), _labelsResourceManager.LabelResource("ItemTypeKVDuration"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' This is Main, in CommonItemTypes, and KVFftAveragekVRoi1 to Roi3 are its ROI counterparts.
    ''' </summary>
    Public Shared ReadOnly KVFftAveragekV As New ItemType(New Guid("58FD1FAF-E495-2D45-BBE9-B7A213460DF8"), _labelsResourceManager.LabelResource("ItemTypekVFftAveragekV"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This has no category and sits in AdditionalItemTypes, like KVFftTooManyDropOuts and
    ''' KVIterationsReachedMaxLimit.
    ''' </summary>
    Public Shared ReadOnly KVFftInsufficientPoints As New ItemType(New Guid("8E07C12C-789A-0D4E-A582-BE77FA7DEEFE"), _labelsResourceManager.LabelResource("ItemTypekVFftInsufficientPoints"))
    ''' <summary>
    ''' This is Main, in CommonItemTypes, and has no ROI counterpart.
    ''' </summary>
    Public Shared ReadOnly KVFftPeakRippleFrequency As New ItemType(New Guid("A06BD1CC-17CB-074C-8DC0-C242A839056D"), _labelsResourceManager.LabelResource("ItemTypekVFftPeakRippleFrequency"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' The key repeats the field's spelling letter for letter. The resource entry must use that
    ''' same spelling, whatever the field is called.
    ''' </summary>
    Public Shared ReadOnly KVFftPulseRepitionFrequency As New ItemType(New Guid("34818F18-14EA-D64D-B5FA-B7D3D6A28238"), _labelsResourceManager.LabelResource("ItemTypekVFftPulseRepitionFrequency"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main, in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly KVFftRMSkVNoise As New ItemType(New Guid("DD75E439-2E27-D848-816F-B389C27F1FAA"), _labelsResourceManager.LabelResource("ItemTypekVFftRMSkVNoise"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This has the Flag category and is placed in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly KVFftTimeCompressionFactor As New ItemType(New Guid("BB6B17BA-E7E0-1A47-B662-59F60837E7E1"), _labelsResourceManager.LabelResource("ItemTypekVFftTimeCompressionFactor"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This has no category and sits in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly KVFftTooManyDropOuts As New ItemType(New Guid("E00BF4FB-DCBB-9E40-B957-BD11A3CA6CFC"), _labelsResourceManager.LabelResource("ItemTypekVFftTooManyDropOuts"))
    ''' <summary>
    ''' This has no category. Its key ItemTypeKvHigh uses a mixed-case Kv, which differs from both
    ''' the KV of the field name and the kV used by other keys.
    ''' </summary>
    Public Shared ReadOnly KVIsTooHigh As New ItemType(New Guid("0E3DC68F-48DF-4A32-A535-7100A343A998"), _labelsResourceManager.LabelResource("ItemTypeKvHigh"))
    ''' <summary>
    ''' The key is ItemTypeKvLow, the same pattern as KVIsTooHigh. Both are in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly KVIsTooLow As New ItemType(New Guid("6F7F4B14-8C40-4C90-9FC4-9CA1A17F336C"), _labelsResourceManager.LabelResource("ItemTypeKvLow"))
    ''' <summary>
    ''' This has no category. The key uses a lowercase kV, while the field name uses KV.
    ''' </summary>
    Public Shared ReadOnly KVIterationsReachedMaxLimit As New ItemType(New Guid("E94BCAC0-AFBB-1142-B936-28B7B4408A39"), _labelsResourceManager.LabelResource("ItemTypekVIterationsReachedMaxLimit"))
    ''' <summary>
    ''' This has the Additional category and is added to CommonItemTypes by name. KVMinimum below is
    ''' the same.
    ''' </summary>
    Public Shared ReadOnly KVMaximum As New ItemType(New Guid("1EE2001A-091F-4979-8906-A0F881DBC7E8"), _labelsResourceManager.LabelResource("ItemTypeKVMaximum"), StandardItemTypeCategories.Additional)
    Public Shared ReadOnly KVMinimum As New ItemType(New Guid("5F5AC0B8-62E5-42E7-9EF8-4A6103B818CD"), _labelsResourceManager.LabelResource("ItemTypeKVMinimum"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' The key is ItemTypeKvpLow, with no Is and no Too. CommonItemTypes holds it.
    ''' </summary>
    Public Shared ReadOnly KVPIsTooLow As New ItemType(New Guid("0E5CFC0D-705E-4E07-A566-5D02BA002177"), _labelsResourceManager.LabelResource("ItemTypeKvpLow"))
    ''' <summary>
    ''' This is Main, in CommonItemTypes, and KVPPVRoi1 to Roi3 are its ROI counterparts.
    ''' </summary>
    Public Shared ReadOnly KVPPV As New ItemType(New Guid("158CE6AF-E0E2-ED42-9400-552A68794F42"), _labelsResourceManager.LabelResource("ItemTypekVPPV"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' Visual Basic names ignore letter case, so a reference written as KVPPVIsTooLow still
    ''' resolves to this field. The key is ItemTypeKvpPpvLow.
    ''' </summary>
    Public Shared ReadOnly KVPPVISTooLow As New ItemType(New Guid("7A607EA3-584C-47BF-9CD1-6132B2DC5E40"), _labelsResourceManager.LabelResource("ItemTypeKvpPpvLow"))
    ''' <summary>
    ''' This is Main, in CommonItemTypes, and has no ROI counterpart.
    ''' </summary>
    Public Shared ReadOnly KVSecond As New ItemType(New Guid("7830F7A4-3E2E-40EC-B434-518B268D23F9"), _labelsResourceManager.LabelResource("ItemTypekVSecond"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This has no category and is listed only as obsolete.
    ''' </summary>
    Public Shared ReadOnly KVSpectrum As New ItemType(New Guid("28995512-88EB-854F-A4D5-B187440081A6"), _labelsResourceManager.LabelResource("ItemTypekVSpectrum"))
    ''' <summary>
    ''' This is Wave, in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly KVWave As New ItemType(New Guid("502BCE1F-1681-B941-8CDF-2595CE2664F7"), _labelsResourceManager.LabelResource("ItemTypekVWave"), StandardItemTypeCategories.Wave)
    ''' <summary>
    ''' LibraryProfileId, LibraryProfileLabel and LibraryProfileLabelLong all use the Additional
    ''' category, and all three sit in AdditionalItemTypes in that order.
    ''' </summary>
    Public Shared ReadOnly LibraryProfileId As New ItemType(New Guid("831CD3BF-005D-4722-92FF-BA841D9910AD"), _labelsResourceManager.LabelResource("ItemTypeLibraryProfileId"), StandardItemTypeCategories.Additional)
    Public Shared ReadOnly LibraryProfileLabel As New ItemType(New Guid("26BE85FD-D434-4F86-8E75-D43A9DBB93A8"), _labelsResourceManager.LabelResource("ItemTypeLibraryProfileLabel"), StandardItemTypeCategories.Additional)
    Public Shared ReadOnly LibraryProfileLabelLong As New ItemType(New Guid("26ED2D3E-6860-4D2D-B1F4-FC9BC058F7BC"), _labelsResourceManager.LabelResource("ItemTypeLibraryProfileLabelLong"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' This is listed as obsolete, while LuminanceRate stays in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly LuminanceIntegral As New ItemType(New Guid("68EA8A57-ACCF-9649-A5EC-ACBBC110D342"), _labelsResourceManager.LabelResource("ItemTypeLuminanceIntegral"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main, in CommonItemTypes, and LuminanceRateRoi1 to Roi3 are its ROI counterparts.
    ''' </summary>
    Public Shared ReadOnly LuminanceRate As New ItemType(New Guid("D9BF77A2-73E5-9242-A0C4-67AEFF2EF8C1"), _labelsResourceManager.LabelResource("ItemTypeLuminanceRate"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Wave and listed as obsolete.
    ''' </summary>
    Public Shared ReadOnly LuminanceWave As New ItemType(New Guid("2A9C9A54-E97C-5943-8194-57D19353F6E4"), _labelsResourceManager.LabelResource("ItemTypeLuminanceWave"), StandardItemTypeCategories.Wave)
    ''' <summary>
    ''' This is Main, in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly MainSignalDuration As New ItemType(New Guid("995C76EB-8E4E-410C-9CEF-8B8060310EC6"), _labelsResourceManager.LabelResource("ItemTypeMainSignalDuration"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Wave, in CommonItemTypes. PreMainSignalInterval and PostMainSignalInterval are the
    ''' other two main-signal interval items.
    ''' </summary>
    Public Shared ReadOnly MainSignalInterval As New ItemType(New Guid("1ea54f4e-8c2d-4403-9b1c-097e4320dfc9"), _labelsResourceManager.LabelResource("ItemTypeMainSignalInterval"), StandardItemTypeCategories.Wave)
    ''' <summary>
    ''' This has the Additional category but is placed in CommonItemTypes by name, as Minimum is.
    ''' </summary>
    Public Shared ReadOnly Maximum As New ItemType(New Guid("15A22503-776D-4367-844B-2976A0D95D3B"), _labelsResourceManager.LabelResource("ItemTypeMaximum"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' This is a Flag in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly MeasurementMode As New ItemType(New Guid("22E8642F-F07D-44C5-908F-10BD8D97F2C2"), _labelsResourceManager.LabelResource("ItemTypeMeasurementMode"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This has the Additional category and sits in AdditionalItemTypes, next to
    ''' MeasurementProfileName.
    ''' </summary>
    Public Shared ReadOnly MeasurementProfileFilePath As New ItemType(New Guid("5512D7DC-D5E3-4E39-B85B-365ED3B83340"), _labelsResourceManager.LabelResource("ItemTypeMeasurementProfileFilePath"), StandardItemTypeCategories.Additional)
    Public Shared ReadOnly MeasurementProfileName As New ItemType(New Guid("1C61532A-27D6-4852-AE4A-C5184B3195B9"), _labelsResourceManager.LabelResource("ItemTypeMeasurementProfileName"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' This is a Flag in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly MeasurementStack As New ItemType(New Guid("D13F0A4B-BA40-4A6F-B4FB-7225C59021F9"), _labelsResourceManager.LabelResource("ItemTypeMeasurementStack"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This has no category and sits in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly MeasurementTooShort As New ItemType(New Guid("273E2B37-39EC-4C44-A032-F19400655A04"), _labelsResourceManager.LabelResource("ItemTypeMeasurementTooShort"))
    Public Shared ReadOnly Minimum As New ItemType(New Guid("1AC7C927-4645-4C33-973F-938894840D64"), _labelsResourceManager.LabelResource("ItemTypeMinimum"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' This has the Main category, yet it is placed in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly Modality As New ItemType(New Guid("C9316C71-D074-4F32-905E-2EE7475E1604"), _labelsResourceManager.LabelResource("ItemTypeModality"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is a Flag in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly NoPaddle As New ItemType(New Guid("4FA6E409-8E34-40FF-94A4-282DEF1CDD45"), _labelsResourceManager.LabelResource("ItemTypeNoPaddle"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' Every Nugget field is in AdditionalItemTypes. They are added in a row, from
    ''' NuggetControllerVersion to NuggetWifiVersion.
    ''' </summary>
    Public Shared ReadOnly NuggetControllerVersion As New ItemType(New Guid("F205C0B5-A7AA-43C4-8945-410E6B8C8C9C"), _labelsResourceManager.LabelResource("ItemTypeNuggetControllerVersion"), StandardItemTypeCategories.Flag)
    Public Shared ReadOnly NuggetName As New ItemType(New Guid("98859CFD-6BE2-4A28-9AB3-D4F120D08A15"), _labelsResourceManager.LabelResource("ItemTypeNuggetName"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is the only Nugget item with the Hardware category. The other Nugget items are Flag.
    ''' </summary>
    Public Shared ReadOnly NuggetRawId As New ItemType(New Guid("C24D864B-2D0A-443D-9B40-FFABF3A056D6"), _labelsResourceManager.LabelResource("ItemTypeNuggetRawId"), StandardItemTypeCategories.Hardware)
    ''' <summary>
    ''' This is a Flag in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly NuggetVersion As New ItemType(New Guid("BF419515-29AA-428C-9F16-947816DC82F7"), _labelsResourceManager.LabelResource("ItemTypeNuggetVersion"), StandardItemTypeCategories.Flag)
    Public Shared ReadOnly NuggetWifiMac As New ItemType(New Guid("F4FCDDF1-F237-4226-AA4B-BC5EA1B801FE"), _labelsResourceManager.LabelResource("ItemTypeNuggetWifiMac"), StandardItemTypeCategories.Flag)
    Public Shared ReadOnly NuggetWifiVersion As New ItemType(New Guid("95BC170C-BE4B-4A21-B88D-A1AAABB16873"), _labelsResourceManager.LabelResource("ItemTypeNuggetWifiVersion"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' OverallCurrentRate and the three Overall fields after it are Main and in CommonItemTypes,
    ''' and none has ROI counterparts.
    ''' </summary>
    Public Shared ReadOnly OverallCurrentRate As New ItemType(New Guid("B2DC3748-4484-48B8-93EB-D584AE8618CA"), _labelsResourceManager.LabelResource("ItemTypeOverallCurrentRate"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly OverallDoseAreaProductRate As New ItemType(New Guid("EFDE6945-85F4-4B4B-8495-7C1FBCCD672B"), _labelsResourceManager.LabelResource("ItemTypeOverallDoseAreaProductRate"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly OverallDoseLengthProductRate As New ItemType(New Guid("BE58DEA0-783B-4011-ADDC-DF2392521F38"), _labelsResourceManager.LabelResource("ItemTypeOverallDoseLengthProductRate"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly OverallDoseRate As New ItemType(New Guid("97912B53-99BF-4733-829D-514150F62446"), _labelsResourceManager.LabelResource("ItemTypeOverallDoseRate"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This has no category and sits in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly PartialMeasurement As New ItemType(New Guid("70D6D61F-C55D-4E9C-801D-66A9F4F83E62"), _labelsResourceManager.LabelResource("ItemTypePartialMeasurement"))
    ''' <summary>
    ''' This is Main, in CommonItemTypes, with ROI counterparts. PeakAverage, from the calculated
    ''' region, is a separate item and is listed as obsolete.
    ''' </summary>
    Public Shared ReadOnly PeakAverageRate As New ItemType(New Guid("E54F3DF4-FE13-4017-8F37-6C036FCC7089"), _labelsResourceManager.LabelResource("ItemTypePeakAverageRate"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Wave, in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly PostMainSignalInterval As New ItemType(New Guid("659CDFF4-1AAE-43E4-B959-27D33CB93E89"), _labelsResourceManager.LabelResource("ItemTypePostMainSignalInterval"), StandardItemTypeCategories.Wave)
    Public Shared ReadOnly PreMainSignalInterval As New ItemType(New Guid("ABAB6334-0C7E-47D1-8B06-17E90CFC2C53"), _labelsResourceManager.LabelResource("ItemTypePreMainSignalInterval"), StandardItemTypeCategories.Wave)
    ''' <summary>
    ''' This is Main, in CommonItemTypes, and PrePulseDetectedRoi1 to Roi3 are its ROI counterparts.
    ''' </summary>
    Public Shared ReadOnly PrePulseDetected As New ItemType(New Guid("B12DD18B-2146-4B4F-88F6-0C182EC0F22E"), _labelsResourceManager.LabelResource("ItemTypePrePulseDetected"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is a Flag in CommonItemTypes and has no ROI counterpart.
    ''' </summary>
    Public Shared ReadOnly PrePulseDetectionEnabled As New ItemType(New Guid("64D1615F-B633-4875-904E-05912912B679"), _labelsResourceManager.LabelResource("ItemTypePrePulseDetectionEnabled"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is Main, in CommonItemTypes, with ROI counterparts.
    ''' </summary>
    Public Shared ReadOnly PrePulseDuration As New ItemType(New Guid("77F4DBB0-1759-4EEC-B0A0-99E2C0261C24"), _labelsResourceManager.LabelResource("ItemTypePrePulseDuration"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Wave, in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly PrePulseTimeInterval As New ItemType(New Guid("EBCA1AEB-0E84-4E98-A39D-464157C4579F"), _labelsResourceManager.LabelResource("ItemTypePrePulseTimeInterval"), StandardItemTypeCategories.Wave)
    ''' <summary>
    ''' This has the Additional category and sits in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly ProfileLibraryVersion As New ItemType(New Guid("7E0A0959-851F-409E-AD23-D19554601525"), _labelsResourceManager.LabelResource("ItemTypeProfileLibraryVersion"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' Of PulseAverage, PulseAverageDuration and PulseAverageMax, only PulseAverageDuration has
    ''' Roi1 to Roi3 counterparts. All three are in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly PulseAverage As New ItemType(New Guid("78F2BA06-E766-4FB5-A80D-A902F74B4A07"), _labelsResourceManager.LabelResource("ItemTypePulseAverage"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PulseAverageDuration As New ItemType(New Guid("77AE3EDB-698F-C245-A3F2-D783CD23878C"), _labelsResourceManager.LabelResource("ItemTypePulseAverageDuration"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PulseAverageMax As New ItemType(New Guid("9BCD437D-945D-4B51-9057-915320AEA5B2"), _labelsResourceManager.LabelResource("ItemTypePulseAverageMax"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This has the Additional category and is placed in CommonItemTypes by name. TotalPulseCount
    ''' is a separate Main item that does have ROI counterparts.
    ''' </summary>
    Public Shared ReadOnly PulseCount As New ItemType(New Guid("DFA49ECF-2B88-4F45-9A68-3759AA396374"), _labelsResourceManager.LabelResource("ItemTypePulseCount"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' This has no category and is listed only as obsolete.
    ''' </summary>
    Public Shared ReadOnly PulseList As New ItemType(New Guid("47F4DEA8-303E-1342-8F23-237FD6A0EE9E"), _labelsResourceManager.LabelResource("ItemTypePulseList"))
    ''' <summary>
    ''' This is Main, in CommonItemTypes, and PulseRateRoi1 to Roi3 are its ROI counterparts.
    ''' </summary>
    Public Shared ReadOnly PulseRate As New ItemType(New Guid("A4959C67-81B6-FD4D-AF76-505A5D7129AA"), _labelsResourceManager.LabelResource("ItemTypePulseRate"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' The label key ends in "File", not "FileName". Keep the key unchanged if the field is
    ''' renamed.
    ''' </summary>
    Public Shared ReadOnly RawDataFileName As New ItemType(New Guid("99785447-942A-4BDD-8BFE-5525FE33C2E2"), _labelsResourceManager.LabelResource("ItemTypeRawDataFile"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' RawReanalyzeIsEnabled has the Additional category, while RawReplayIsEnabled uses Flag. All
    ''' four Raw fields sit together in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly RawReanalyzeIsEnabled As New ItemType(New Guid("3AEE6ADD-6773-490F-8752-6EB091E6447A"), _labelsResourceManager.LabelResource("ItemTypeRawReanalyzeIsEnabled"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' This has the Additional category and sits in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly RawReplayFile As New ItemType(New Guid("8785B77D-B750-4080-B5A3-F8758E41EA1C"), _labelsResourceManager.LabelResource("ItemTypeRawReplayFile"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' This is a Flag in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly RawReplayIsEnabled As New ItemType(New Guid("DA0C1E40-4839-4036-BCFB-63E33A183275"), _labelsResourceManager.LabelResource("ItemTypeRawReplayIsEnabled"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' These two are reached only through ResultSelectionLabelItemTypes and AllItemTypes.
    ''' </summary>
    Public Shared ReadOnly ResultSelectionLabelCalibration As New ItemType(New Guid("283A6DA5-24AB-420F-A2E4-77A715DBC8F8"), _labelsResourceManager.LabelResource("ItemTypeResultSelectionLabelCalibration"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' This has the Additional category, yet it is not in AdditionalItemTypes. Its key ends in kV,
    ''' not KiloVolt.
    ''' </summary>
    Public Shared ReadOnly ResultSelectionLabelKiloVolt As New ItemType(New Guid("9045EBE0-BB8B-490D-BC53-C4113434638B"), _labelsResourceManager.LabelResource("ItemTypeResultSelectionLabelkV"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' This has no category, and its key is ItemTypeRoiTooNarrow. It is placed in CommonItemTypes,
    ''' and its ROI counterparts use keys of the form ItemTypeRoiTooNarrowRoi1.
    ''' </summary>
    Public Shared ReadOnly RoiIsTooNarrow As New ItemType(New Guid("C26144A0-44EB-4856-8E50-7FBCB933CCAC"), _labelsResourceManager.LabelResource("ItemTypeRoiTooNarrow"))
    ''' <summary>
    ''' This is SensorInfo, in StandardSensorItemTypes.
    ''' </summary>
    Public Shared ReadOnly SensorID As New ItemType(New Guid("068A25AA-0F15-F047-824D-0819D3CFE515"), _labelsResourceManager.LabelResource("ItemTypeSensorID"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' This is a Flag in StandardSensorItemTypes.
    ''' </summary>
    Public Shared ReadOnly SensorIsPresent As New ItemType(New Guid("63F61E22-4DA2-451A-AEA2-0549E485EC96"), _labelsResourceManager.LabelResource("ItemTypeSensorIsPresent"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is SensorInfo, in StandardSensorItemTypes.
    ''' </summary>
    Public Shared ReadOnly Serial As New ItemType(New Guid("0B79DCDA-9FE4-444A-B035-85B9E554F15C"), _labelsResourceManager.LabelResource("ItemTypeSerial"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' Its key keeps both Is and Too, unlike the keys of FiltrationIsTooLow and KVIsTooLow. It is a
    ''' Flag in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly SignalIsTooLow As New ItemType(New Guid("95788F8B-33CF-4B38-A83E-774B6F994B43"), _labelsResourceManager.LabelResource("ItemTypeSignalIsTooLow"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This has no category and sits in AdditionalItemTypes. StartTimeRoi1 to Roi3 use Main and sit
    ''' in RoiItemTypes.
    ''' </summary>
    Public Shared ReadOnly StartTime As New ItemType(New Guid("D058EA29-4AD6-E24F-B5C8-D53BC1EEB0C7"), _labelsResourceManager.LabelResource("ItemTypeStartTime"))
    ''' <summary>
    ''' This is a Flag in StandardSensorItemTypes.
    ''' </summary>
    Public Shared ReadOnly SuppressWave As New ItemType(New Guid("8B28666A-CB78-42C3-B31B-91FEF6A0131D"), _labelsResourceManager.LabelResource("ItemTypeSuppressWave"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is Main, in AdditionalItemTypes. The ROI copy list removes it together with its two
    ''' category-less companions below.
    ''' </summary>
    Public Shared ReadOnly Temperature As New ItemType(New Guid("CD1EF0A7-F259-1A46-BF52-377792A3538F"), _labelsResourceManager.LabelResource("ItemTypeTemperature"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This has no category. It sits in AdditionalItemTypes and is removed from the ROI copy list.
    ''' </summary>
    Public Shared ReadOnly TemperatureIsFromDigitizer As New ItemType(New Guid("F6C051A5-7F3E-A142-8927-1FDA334F1DAC"), _labelsResourceManager.LabelResource("ItemTypeTemperatureIsFromDigitizer"))
    ''' <summary>
    ''' This has the same placement as TemperatureIsFromDigitizer.
    ''' </summary>
    Public Shared ReadOnly TemperatureIsOutOfRange As New ItemType(New Guid("9473B6AF-0EB9-0C43-8F3D-80AF7B8E38BC"), _labelsResourceManager.LabelResource("ItemTypeTemperatureIsOutOfRange"))
    ''' <summary>
    ''' This is Main, in AdditionalItemTypes, and it is the last of the ten removed from the ROI
    ''' copy list. TotalDosePerDose and DosePerTotalDose are separate items in other lists.
    ''' </summary>
    Public Shared ReadOnly TotalDose As New ItemType(New Guid("2FE90829-779F-4210-9C3A-1DF05E579BB4"), _labelsResourceManager.LabelResource("ItemTypeTotalDose"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main, in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly TotalDosePerDose As New ItemType(New Guid("8AFC7B31-C60A-4977-B7FF-9F85637C27A1"), _labelsResourceManager.LabelResource("ItemTypeTotalDosePerDose"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main, in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly TotalDuration As New ItemType(New Guid("4DA1302C-BA69-4E25-B136-1656298E6D40"), _labelsResourceManager.LabelResource("ItemTypeTotalDuration"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main, in CommonItemTypes. TotalPulseCountRoi1 to Roi3 form the last ROI triple.
    ''' </summary>
    Public Shared ReadOnly TotalPulseCount As New ItemType(New Guid("AD04985A-8143-42EF-8F6A-A67A033F6ACF"), _labelsResourceManager.LabelResource("ItemTypeTotalPulseCount"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main, in AdditionalItemTypes, next to TriggerSensor.
    ''' </summary>
    Public Shared ReadOnly TriggerLevel As New ItemType(New Guid("80F41B53-515A-4201-9307-D99C0B3AB740"), _labelsResourceManager.LabelResource("ItemTypeTriggerLevel"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly TriggerSensor As New ItemType(New Guid("EF372879-3E95-45ED-969A-AA3221120D9D"), _labelsResourceManager.LabelResource("ItemTypeTriggerSensor"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is a Flag and is listed only as obsolete. TriggerLevel and TriggerSensor are not
    ''' obsolete.
    ''' </summary>
    Public Shared ReadOnly TriggerSource As New ItemType(New Guid("49ACDB48-0CAB-4052-8913-C8F74FDB6375"), _labelsResourceManager.LabelResource("ItemTypeTriggerSource"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' TubeAnode and TubeFilter are Main, and both sit in AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly TubeAnode As New ItemType(New Guid("3115CA4C-157A-4F8B-B6E6-FB0055CF58C3"), _labelsResourceManager.LabelResource("ItemTypeTubeAnode"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly TubeFilter As New ItemType(New Guid("441B1EAB-0F1E-46C3-B147-A497887D659C"), _labelsResourceManager.LabelResource("ItemTypeTubeFilter"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' Inside this class the bare name Type refers to this field, so System.Type must be qualified
    ''' here. The field is SensorInfo, in StandardSensorItemTypes.
    ''' </summary>
    Public Shared ReadOnly Type As New ItemType(New Guid("D80F0913-B6CD-D24B-94A5-3F428B37D98F"), _labelsResourceManager.LabelResource("ItemTypeType"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' This is a Flag in AdditionalItemTypes, like UseDlpAsIcForQuickStart below.
    ''' </summary>
    Public Shared ReadOnly UseDapAsIcForQuickStart As New ItemType(New Guid("48CB8F2B-0BE0-40F3-9809-CD44E64CBD94"), _labelsResourceManager.LabelResource("ItemTypeUseDapAsIcForQuickStart"), StandardItemTypeCategories.Flag)
    Public Shared ReadOnly UseDlpAsIcForQuickStart As New ItemType(New Guid("510DC943-315E-4C2C-97D6-4820F163EE01"), _labelsResourceManager.LabelResource("ItemTypeUseDlpAsIcForQuickStart"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' The label key is plural while the field name is singular. Keep the key unchanged if the
    ''' field is renamed.
    ''' </summary>
    Public Shared ReadOnly UserComment As New ItemType(New Guid("EF45C027-5D95-5A46-900B-3DAC5295D8EC"), _labelsResourceManager.LabelResource("ItemTypeUserComments"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' UserDuration and the five User fields after it are obsolete and also in both copy lists.
    ''' UserComment is not obsolete and reaches the copy lists through AdditionalItemTypes.
    ''' </summary>
    Public Shared ReadOnly UserDuration As New ItemType(New Guid("0FFF4BB8-077A-A74A-AE13-A48F49CC9ABD"), _labelsResourceManager.LabelResource("ItemTypeUserDuration"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main, obsolete, and in both copy lists.
    ''' </summary>
    Public Shared ReadOnly UserkV As New ItemType(New Guid("A5A727E6-16FD-0C46-A8CE-C31744CD8259"), _labelsResourceManager.LabelResource("ItemTypeUserkV"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly UserLocation As New ItemType(New Guid("0F1F1CF0-8075-514B-BC6F-7898B07AD202"), _labelsResourceManager.LabelResource("ItemTypeUserLocation"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' UsermA and UsermAs differ by a final letter, so they are distinct names. Both are obsolete,
    ''' and both are in the copy lists.
    ''' </summary>
    Public Shared ReadOnly UsermA As New ItemType(New Guid("451F2A68-DA03-214A-A27B-5F8A7EBD5402"), _labelsResourceManager.LabelResource("ItemTypeUsermA"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly UsermAs As New ItemType(New Guid("8819D0D2-4E21-3C48-BE8E-0BB6E0D24778"), _labelsResourceManager.LabelResource("ItemTypeUsermAs"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main and obsolete. It is the last User item added to each copy list.
    ''' </summary>
    Public Shared ReadOnly UserSDD As New ItemType(New Guid("565A9286-A978-FD42-948C-790AF13D65A7"), _labelsResourceManager.LabelResource("ItemTypeUserSDD"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main and listed as obsolete, with VoltageIntegral and VoltageWave.
    ''' </summary>
    Public Shared ReadOnly Voltage As New ItemType(New Guid("4C5CF18A-AAF6-7C42-A852-99B7C934BA39"), _labelsResourceManager.LabelResource("ItemTypeVoltage"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main and obsolete.
    ''' </summary>
    Public Shared ReadOnly VoltageIntegral As New ItemType(New Guid("3BF27488-7FAE-494C-9C7F-FF31DAA13165"), _labelsResourceManager.LabelResource("ItemTypeVoltageIntegral"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Wave and obsolete.
    ''' </summary>
    Public Shared ReadOnly VoltageWave As New ItemType(New Guid("20577D25-7688-2D42-A3AE-F9BFE317247D"), _labelsResourceManager.LabelResource("ItemTypeVoltageWave"), StandardItemTypeCategories.Wave)
    ''' <summary>
    ''' This is a Flag in CommonItemTypes. Its key keeps the Was prefix, while IsLowDoseMode's key
    ''' drops Is.
    ''' </summary>
    Public Shared ReadOnly WasLowDoseModeUsed As New ItemType(New Guid("496B9CCC-7695-4D17-A7CA-899F18D9DC13"), _labelsResourceManager.LabelResource("ItemTypeWasLowDoseModeUsed"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is a Flag and the last entry of AdditionalItemTypes, at index 72.
    ''' </summary>
    Public Shared ReadOnly WaveBandwidthFilterHertz As New ItemType(New Guid("4812D859-E49A-4963-B94B-EF4DBDA222CC"), _labelsResourceManager.LabelResource("ItemTypeWaveBandwidthFilterHertz"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This is a Flag and the last entry of StandardSensorItemTypes, at index 11.
    ''' </summary>
    Public Shared ReadOnly WaveWarningMessage As New ItemType(New Guid("889E02E0-10C4-4550-BEF8-BFA58776C45D"), _labelsResourceManager.LabelResource("ItemTypeWaveWarningMessage"), StandardItemTypeCategories.Flag)

#End Region

#Region "Properties - Obsolete"
    ''' <summary>
    ''' These five are in ObsoleteItemTypes, but that list takes many more fields from other
    ''' regions.
    ''' </summary>
    Public Shared ReadOnly DoseAreaProductRateHold As New ItemType(New Guid("F5F1EB31-0664-4201-AF26-DD0BF2031786"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductRateHold"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main and obsolete. DoseRateEnd and DoseRate are separate instances.
    ''' </summary>
    Public Shared ReadOnly DoseRateHold As New ItemType(New Guid("D07F5955-5E96-4C18-BCE8-822C0566A4E0"), _labelsResourceManager.LabelResource("ItemTypeDoseRateHold"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main and obsolete. Filtration and FiltrationEnd are separate instances.
    ''' </summary>
    Public Shared ReadOnly FiltrationHold As New ItemType(New Guid("AFFA5535-55FF-445A-AC2B-B35C8B3875C8"), _labelsResourceManager.LabelResource("ItemTypeFiltrationHold"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main and obsolete.
    ''' </summary>
    Public Shared ReadOnly HVLHold As New ItemType(New Guid("A97E4148-3A8C-4241-9C07-011F7EB3B920"), _labelsResourceManager.LabelResource("ItemTypeHVLHold"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main and obsolete. KVAverage and KVAverageEnd are separate instances.
    ''' </summary>
    Public Shared ReadOnly KVAverageHold As New ItemType(New Guid("1BDA6424-DDA1-447A-861B-AF3209B00CBD"), _labelsResourceManager.LabelResource("ItemTypeKVAverageHold"), StandardItemTypeCategories.Main)
#End Region

#Region "Properties - Roi"

    ''' <summary>
    ''' The CalibrationTitle ROI items use SensorInfo, while the other ROI values use Main. The ROI
    ''' flag and error items below are built with no category.
    ''' </summary>
    Public Shared ReadOnly CalibrationTitleRoi1 As New ItemType(New Guid("EBC15EA1-9014-447A-936E-D4C804F99E69"), _labelsResourceManager.LabelResource("ItemTypeCalibrationTitleRoi1"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' Fields in this region are declared in the same sequence that CreateRoiItemTypesList adds
    ''' them. The two exceptions are HasProfileRoi and IsComboModeEnabled, which are declared here
    ''' but go to CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly CalibrationTitleRoi2 As New ItemType(New Guid("BCE115DA-910C-4AED-8D02-C2E93C2D0A74"), _labelsResourceManager.LabelResource("ItemTypeCalibrationTitleRoi2"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly CalibrationTitleRoi3 As New ItemType(New Guid("F6D9A77A-AD9C-4A8C-ABA6-19964381B05B"), _labelsResourceManager.LabelResource("ItemTypeCalibrationTitleRoi3"), StandardItemTypeCategories.SensorInfo)
    ''' <summary>
    ''' CurrentPerPulse, CurrentRate and Current each have a Roi1 to Roi3 triple, and the other
    ''' Current fields have none.
    ''' </summary>
    Public Shared ReadOnly CurrentPerPulseRoi1 As New ItemType(New Guid("B35A470F-A914-466C-A078-86C611291663"), _labelsResourceManager.LabelResource("ItemTypeCurrentPerPulseRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CurrentPerPulseRoi2 As New ItemType(New Guid("86ED5432-17CB-4C21-A981-53E5A4525238"), _labelsResourceManager.LabelResource("ItemTypeCurrentPerPulseRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CurrentPerPulseRoi3 As New ItemType(New Guid("A13D79CD-03B5-41A5-B42E-B53CA783F135"), _labelsResourceManager.LabelResource("ItemTypeCurrentPerPulseRoi3"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CurrentRateRoi1 As New ItemType(New Guid("432436EC-3961-468A-9AF6-82E494F3E8B2"), _labelsResourceManager.LabelResource("ItemTypeCurrentRateRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CurrentRateRoi2 As New ItemType(New Guid("A97D3F48-A2C6-432C-802E-A245B5B72A3D"), _labelsResourceManager.LabelResource("ItemTypeCurrentRateRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CurrentRateRoi3 As New ItemType(New Guid("62F14E69-CD1B-42D0-93D4-3E0E4DFDFE27"), _labelsResourceManager.LabelResource("ItemTypeCurrentRateRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' These keys follow the field names with the Roi suffix appended, such as ItemTypeCurrentRoi1.
    ''' </summary>
    Public Shared ReadOnly CurrentRoi1 As New ItemType(New Guid("A1FBE0B2-1E9E-4C89-B3C2-E902730FF074"), _labelsResourceManager.LabelResource("ItemTypeCurrentRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CurrentRoi2 As New ItemType(New Guid("98524BD4-FE51-4762-8762-4A87B1EEFA78"), _labelsResourceManager.LabelResource("ItemTypeCurrentRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CurrentRoi3 As New ItemType(New Guid("74EC4650-C1E7-4D9D-90D3-E5E3648BE0FD"), _labelsResourceManager.LabelResource("ItemTypeCurrentRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' The four DoseAreaProduct triples come in the order PermAs, PerPulse, Rate and plain.
    ''' CreateRoiItemTypesList adds them in that same order.
    ''' </summary>
    Public Shared ReadOnly DoseAreaProductPermAsRoi1 As New ItemType(New Guid("0ECFC7A1-233B-4A0A-9E15-A5441706AEEE"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductPermAsRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductPermAsRoi2 As New ItemType(New Guid("4731D6F4-47CB-461F-8A4B-4B3F04C58E42"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductPermAsRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductPermAsRoi3 As New ItemType(New Guid("77A1EDAD-FFFA-4A61-A8BD-CA0334907180"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductPermAsRoi3"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductPerPulseRoi1 As New ItemType(New Guid("E2419B9E-5237-48EF-A4BD-E43988DE8960"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductPerPulseRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductPerPulseRoi2 As New ItemType(New Guid("6DB8AD2A-9404-4A0D-8DF8-8B8366EA2D5A"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductPerPulseRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductPerPulseRoi3 As New ItemType(New Guid("27FEADD3-2F54-4C3C-93D5-75DB5BE13C31"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductPerPulseRoi3"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductRateRoi1 As New ItemType(New Guid("EBBC432F-BB71-48C9-AD70-26BE102E2E9A"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductRateRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductRateRoi2 As New ItemType(New Guid("61FAAD56-5BAB-43BC-9CE1-B5E792DE81BF"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductRateRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductRateRoi3 As New ItemType(New Guid("70E09806-742B-4E09-87D8-A39F96EE963D"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductRateRoi3"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductRoi1 As New ItemType(New Guid("505CBFF2-F35B-44EC-9700-B2A7116AE12A"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductRoi2 As New ItemType(New Guid("CCA8F036-9DCA-4240-97CF-3EA318D97DC3"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductRoi3 As New ItemType(New Guid("320E73E9-4484-43ED-8E4B-A463139E6534"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' The four DoseLengthProduct triples mirror the DoseAreaProduct ones, in the same order.
    ''' </summary>
    Public Shared ReadOnly DoseLengthProductPermAsRoi1 As New ItemType(New Guid("46506081-32D8-496A-A86C-CD0D92BF3725"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProductPermAsRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseLengthProductPermAsRoi2 As New ItemType(New Guid("FB162B01-32B9-4EB8-AC8E-3F8DEECB4A18"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProductPermAsRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseLengthProductPermAsRoi3 As New ItemType(New Guid("85AB1CFA-6557-4C10-8666-7922E0C26129"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProductPermAsRoi3"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseLengthProductPerPulseRoi1 As New ItemType(New Guid("193E88AA-18AE-401F-AFD7-E886ED15E612"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProductPerPulseRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseLengthProductPerPulseRoi2 As New ItemType(New Guid("7E4E63B2-4F16-41F0-84FB-A6CF56E77B6F"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProductPerPulseRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseLengthProductPerPulseRoi3 As New ItemType(New Guid("41725477-13D3-44C1-9838-998E9ADD6A0E"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProductPerPulseRoi3"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseLengthProductRateRoi1 As New ItemType(New Guid("EA74B4C0-3D5E-4A6C-84C7-CB1FB5BF19A7"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProductRateRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseLengthProductRateRoi2 As New ItemType(New Guid("F7F71A7F-D2C6-4F25-BD76-84E74FDB3750"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProductRateRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseLengthProductRateRoi3 As New ItemType(New Guid("AF6D3933-450E-4320-B945-B99D116F5834"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProductRateRoi3"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseLengthProductRoi1 As New ItemType(New Guid("E3F9F770-A34A-4B1B-BF18-9597E58734E0"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProductRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseLengthProductRoi2 As New ItemType(New Guid("B0D56111-7EC9-4227-A010-6661647F2D16"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProductRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseLengthProductRoi3 As New ItemType(New Guid("A3700298-3F79-4B1D-9004-22C6330EFFDE"), _labelsResourceManager.LabelResource("ItemTypeDoseLengthProductRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' DosePermAs, DosePerPulse, DoseRate, the three kept DoseRatio fields and plain Dose each get
    ''' a triple, in that order.
    ''' </summary>
    Public Shared ReadOnly DosePermAsRoi1 As New ItemType(New Guid("A206C31E-9D2E-41F8-9892-73598C866E49"), _labelsResourceManager.LabelResource("ItemTypeDosePermAsRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DosePermAsRoi2 As New ItemType(New Guid("CEF312E7-BFDF-45CE-866E-3D522921A803"), _labelsResourceManager.LabelResource("ItemTypeDosePermAsRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DosePermAsRoi3 As New ItemType(New Guid("239D9BA6-D1C7-4B38-A1AE-646CAEC47C8C"), _labelsResourceManager.LabelResource("ItemTypeDosePermAsRoi3"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DosePerPulseRoi1 As New ItemType(New Guid("8AF186EC-EFA4-40D3-9E6D-C63339DD3F7F"), _labelsResourceManager.LabelResource("ItemTypeDosePerPulseRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DosePerPulseRoi2 As New ItemType(New Guid("E1A69AAB-608C-4F8C-A860-BF05B0483E85"), _labelsResourceManager.LabelResource("ItemTypeDosePerPulseRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DosePerPulseRoi3 As New ItemType(New Guid("768255AC-22AE-4AED-8083-227563DE2E25"), _labelsResourceManager.LabelResource("ItemTypeDosePerPulseRoi3"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRateRoi1 As New ItemType(New Guid("65F2AB8E-4D7B-4584-BB38-83701833D1FC"), _labelsResourceManager.LabelResource("ItemTypeDoseRateRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRateRoi2 As New ItemType(New Guid("0924E072-3A83-49EC-BF9A-B4BCD66AE21C"), _labelsResourceManager.LabelResource("ItemTypeDoseRateRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRateRoi3 As New ItemType(New Guid("024D1277-B6DB-4E7B-ADC9-C94F074A25FC"), _labelsResourceManager.LabelResource("ItemTypeDoseRateRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' Only three DoseRatio fields have ROI triples, the ones kept in CommonItemTypes. The four
    ''' obsolete DoseRatio fields have none.
    ''' </summary>
    Public Shared ReadOnly DoseRatioDDByAgmsRoi1 As New ItemType(New Guid("C1E093F6-A258-4766-9ACD-D79004664560"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioDDByAgmsRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioDDByAgmsRoi2 As New ItemType(New Guid("BF98BFED-BF69-4E76-964E-3DB3164AAD35"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioDDByAgmsRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioDDByAgmsRoi3 As New ItemType(New Guid("35C1EBB8-1971-4DCA-9A20-4DE25FC8B020"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioDDByAgmsRoi3"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioDDByICRoi1 As New ItemType(New Guid("4D862DD9-6E84-4CED-9F78-7A293300DA80"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioDDByICRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioDDByICRoi2 As New ItemType(New Guid("73FB34FD-454F-46EA-AE69-20187C363C96"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioDDByICRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioDDByICRoi3 As New ItemType(New Guid("8DF68757-1199-4ED6-A351-8EAEF73CD340"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioDDByICRoi3"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioICByAgmsRoi1 As New ItemType(New Guid("B7A446BA-D09E-4C47-B24C-5D6EE56B941D"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioICByAgmsRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioICByAgmsRoi2 As New ItemType(New Guid("9F0A7601-8F72-49D5-B2CB-FD335F78CB19"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioICByAgmsRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioICByAgmsRoi3 As New ItemType(New Guid("B3EEE914-BF58-4067-828A-EFAFF12CDCB5"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioICByAgmsRoi3"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRoi1 As New ItemType(New Guid("EC322392-EF6C-4C6A-BDEC-B022CFCF9E50"), _labelsResourceManager.LabelResource("ItemTypeDoseRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRoi2 As New ItemType(New Guid("8770095F-C303-4141-9F9B-DD229365A4EC"), _labelsResourceManager.LabelResource("ItemTypeDoseRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRoi3 As New ItemType(New Guid("F8BEB16B-223D-41F0-A4E8-359A34F91A90"), _labelsResourceManager.LabelResource("ItemTypeDoseRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' These are Main, and DurationRoi1 to Roi3 pair with Duration in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly DurationRoi1 As New ItemType(New Guid("CBD7AA94-1F26-4602-9564-DC1D24DA96F8"), _labelsResourceManager.LabelResource("ItemTypeDurationRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DurationRoi2 As New ItemType(New Guid("010C152B-2006-421F-BD14-1D08EBA68CE3"), _labelsResourceManager.LabelResource("ItemTypeDurationRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DurationRoi3 As New ItemType(New Guid("6F1B3525-7CB8-4CB9-8255-BA1CD2E64D23"), _labelsResourceManager.LabelResource("ItemTypeDurationRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' There is no EndTime field without a ROI suffix, while StartTimeRoi1 to Roi3 do pair with
    ''' StartTime.
    ''' </summary>
    Public Shared ReadOnly EndTimeRoi1 As New ItemType(New Guid("3618EA6D-D6AC-4F12-AE55-111C9A96471C"), _labelsResourceManager.LabelResource("ItemTypeEndTimeRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly EndTimeRoi2 As New ItemType(New Guid("1FCE7C67-040F-4A3E-9CE8-D579667FB796"), _labelsResourceManager.LabelResource("ItemTypeEndTimeRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly EndTimeRoi3 As New ItemType(New Guid("0E9FD52D-8F1D-43CE-A5D4-B022D0EEA02B"), _labelsResourceManager.LabelResource("ItemTypeEndTimeRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' Like ErrorMessage, these are built with no category.
    ''' </summary>
    Public Shared ReadOnly ErrorMessageRoi1 As New ItemType(New Guid("C6021F00-B945-4929-A0E8-A6C4B69753AC"), _labelsResourceManager.LabelResource("ItemTypeErrorMessageRoi1"))
    ''' <summary>
    ''' This has no category, like ErrorMessageRoi1 and ErrorMessage.
    ''' </summary>
    Public Shared ReadOnly ErrorMessageRoi2 As New ItemType(New Guid("9ED0F901-C525-4A15-865D-5F26DAF01F09"), _labelsResourceManager.LabelResource("ItemTypeErrorMessageRoi2"))
    Public Shared ReadOnly ErrorMessageRoi3 As New ItemType(New Guid("83F2DD87-51CE-4C3A-8104-51C0D6D8B741"), _labelsResourceManager.LabelResource("ItemTypeErrorMessageRoi3"))
    ''' <summary>
    ''' These have no category. Their keys follow the FiltrationHigh pattern of the non-ROI field,
    ''' with the Roi suffix added.
    ''' </summary>
    Public Shared ReadOnly FiltrationIsTooHighRoi1 As New ItemType(New Guid("0C0A38CB-E195-48AD-8087-138E8808F33E"), _labelsResourceManager.LabelResource("ItemTypeFiltrationHighRoi1"))
    Public Shared ReadOnly FiltrationIsTooHighRoi2 As New ItemType(New Guid("93B88082-A87E-45DF-8D60-91B4E1EE8B8D"), _labelsResourceManager.LabelResource("ItemTypeFiltrationHighRoi2"))
    Public Shared ReadOnly FiltrationIsTooHighRoi3 As New ItemType(New Guid("6FD6570C-8FEF-4A92-97A4-84D2D9CE5571"), _labelsResourceManager.LabelResource("ItemTypeFiltrationHighRoi3"))
    ''' <summary>
    ''' These have no category, and their keys are ItemTypeFiltrationLowRoi1 to Roi3.
    ''' </summary>
    Public Shared ReadOnly FiltrationIsTooLowRoi1 As New ItemType(New Guid("6C21496D-B31C-4AD7-8950-CF3E43E93DBD"), _labelsResourceManager.LabelResource("ItemTypeFiltrationLowRoi1"))
    Public Shared ReadOnly FiltrationIsTooLowRoi2 As New ItemType(New Guid("483B2049-2F63-4752-B0AC-7BDD13B1A310"), _labelsResourceManager.LabelResource("ItemTypeFiltrationLowRoi2"))
    Public Shared ReadOnly FiltrationIsTooLowRoi3 As New ItemType(New Guid("66CB1929-04D0-437C-A3C9-EF18649B3EAD"), _labelsResourceManager.LabelResource("ItemTypeFiltrationLowRoi3"))
    ''' <summary>
    ''' These are Main. FiltrationRoi1 to Roi3 stay in the ROI copy list even though Filtration
    ''' itself is removed there.
    ''' </summary>
    Public Shared ReadOnly FiltrationRoi1 As New ItemType(New Guid("EC6A6E7F-A3D2-4937-9B77-FE8B97AA409F"), _labelsResourceManager.LabelResource("ItemTypeFiltrationRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly FiltrationRoi2 As New ItemType(New Guid("0BE9ECD2-D210-442D-A4D5-A0D70B2C5980"), _labelsResourceManager.LabelResource("ItemTypeFiltrationRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly FiltrationRoi3 As New ItemType(New Guid("4906FA5B-DB0F-49DE-B665-36610B37F836"), _labelsResourceManager.LabelResource("ItemTypeFiltrationRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is declared among the ROI fields, but it is added to CommonItemTypes directly, not to
    ''' RoiItemTypes. For that reason the ROI copy list does not contain it.
    ''' </summary>
    Public Shared ReadOnly HasProfileRoi As New ItemType(New Guid("937A7B78-BD4C-472D-AD33-7F9CC89C667A"), _labelsResourceManager.LabelResource("ItemTypeHasProfileRoi"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' These are Main, and they stay in the ROI copy list while HVL is removed.
    ''' </summary>
    Public Shared ReadOnly HVLRoi1 As New ItemType(New Guid("F8EA77A8-C6E4-4F0B-AEB6-76B16EE3ACA0"), _labelsResourceManager.LabelResource("ItemTypeHVLRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly HVLRoi2 As New ItemType(New Guid("9105A3B9-D53C-44E0-9337-DC3CFE06AF9D"), _labelsResourceManager.LabelResource("ItemTypeHVLRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly HVLRoi3 As New ItemType(New Guid("1AF1761B-5D0B-4C68-9A5E-407F8A490BEA"), _labelsResourceManager.LabelResource("ItemTypeHVLRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' These are Main, the counterparts of IlluminanceRate.
    ''' </summary>
    Public Shared ReadOnly IlluminanceRateRoi1 As New ItemType(New Guid("BD30A038-D241-4102-89F5-0F695844B1FB"), _labelsResourceManager.LabelResource("ItemTypeIlluminanceRateRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly IlluminanceRateRoi2 As New ItemType(New Guid("BB98BF68-C5E2-47DB-A437-D81F53628D19"), _labelsResourceManager.LabelResource("ItemTypeIlluminanceRateRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly IlluminanceRateRoi3 As New ItemType(New Guid("F19CDC45-42EA-4514-8AC5-177902C5FCAA"), _labelsResourceManager.LabelResource("ItemTypeIlluminanceRateRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is declared among the ROI fields, but it lives in CommonItemTypes. The ROI copy list
    ''' adds it with its own Add because it does not arrive there through RoiItemTypes.
    ''' </summary>
    Public Shared ReadOnly IsComboModeEnabled As New ItemType(New Guid("E2577504-EDAE-4E90-B098-0DEE20AA8058"), _labelsResourceManager.LabelResource("ItemTypeIsComboModeEnabled"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' These have no category, matching IsLowDoseMode. Their keys are ItemTypeLowDoseModeRoi1 to
    ''' Roi3.
    ''' </summary>
    Public Shared ReadOnly IsLowDoseModeRoi1 As New ItemType(New Guid("39129A1A-4855-4B24-A0A9-F7C4148AEF9C"), _labelsResourceManager.LabelResource("ItemTypeLowDoseModeRoi1"))
    Public Shared ReadOnly IsLowDoseModeRoi2 As New ItemType(New Guid("53FD6319-95B9-481E-8801-F576ABD73436"), _labelsResourceManager.LabelResource("ItemTypeLowDoseModeRoi2"))
    Public Shared ReadOnly IsLowDoseModeRoi3 As New ItemType(New Guid("C8ABF4E4-0B19-4316-BCF2-7900A1C88DF3"), _labelsResourceManager.LabelResource("ItemTypeLowDoseModeRoi3"))
    ''' <summary>
    ''' These are Main, and their keys are ItemTypekVFftkVpRoi1 to Roi3.
    ''' </summary>
    Public Shared ReadOnly KiloVoltPeakRoi1 As New ItemType(New Guid("7F455881-6265-49DF-8045-27F096728BEA"), _labelsResourceManager.LabelResource("ItemTypekVFftkVpRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KiloVoltPeakRoi2 As New ItemType(New Guid("DC261785-B343-4F01-8F87-579609430EDA"), _labelsResourceManager.LabelResource("ItemTypekVFftkVpRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KiloVoltPeakRoi3 As New ItemType(New Guid("1FAB1432-A071-4A10-BA94-116955921C73"), _labelsResourceManager.LabelResource("ItemTypekVFftkVpRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' These are Main, and their keys use a lowercase kV like the KVAverage key.
    ''' </summary>
    Public Shared ReadOnly KVAverageRoi1 As New ItemType(New Guid("7AA39516-1702-4CED-A0F1-4AFBF7D812FD"), _labelsResourceManager.LabelResource("ItemTypekVAverageRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVAverageRoi2 As New ItemType(New Guid("6158AFC7-D01F-46E6-840B-AFCED835843B"), _labelsResourceManager.LabelResource("ItemTypekVAverageRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVAverageRoi3 As New ItemType(New Guid("B78FAFBE-5F70-4389-8A49-841A5D8ECCEB"), _labelsResourceManager.LabelResource("ItemTypekVAverageRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' These are Main, the counterparts of KVFftAveragekV.
    ''' </summary>
    Public Shared ReadOnly KVFftAveragekVRoi1 As New ItemType(New Guid("48BE0E42-88D8-46A5-A003-646C99F63B6A"), _labelsResourceManager.LabelResource("ItemTypekVFftAveragekVRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVFftAveragekVRoi2 As New ItemType(New Guid("F7E5FD52-2904-4F08-A82A-AFD4170E9205"), _labelsResourceManager.LabelResource("ItemTypekVFftAveragekVRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVFftAveragekVRoi3 As New ItemType(New Guid("E1E31A19-85B3-412C-B437-EF411E592C4D"), _labelsResourceManager.LabelResource("ItemTypekVFftAveragekVRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' These have no category, and their keys are ItemTypeKvHighRoi1 to Roi3.
    ''' </summary>
    Public Shared ReadOnly KVIsTooHighRoi1 As New ItemType(New Guid("9245F8E4-35C9-4FF3-A3F7-822FE8AEFE5A"), _labelsResourceManager.LabelResource("ItemTypeKvHighRoi1"))
    Public Shared ReadOnly KVIsTooHighRoi2 As New ItemType(New Guid("0D8B0177-70FF-4C77-B3BB-3EC863CE9849"), _labelsResourceManager.LabelResource("ItemTypeKvHighRoi2"))
    Public Shared ReadOnly KVIsTooHighRoi3 As New ItemType(New Guid("6435F1A7-5B67-4A9C-A130-7EE1F74D6473"), _labelsResourceManager.LabelResource("ItemTypeKvHighRoi3"))
    ''' <summary>
    ''' These have no category, and their keys are ItemTypeKvLowRoi1 to Roi3.
    ''' </summary>
    Public Shared ReadOnly KVIsTooLowRoi1 As New ItemType(New Guid("0A70EFAF-24FE-4BAB-8779-E3F1B008AF19"), _labelsResourceManager.LabelResource("ItemTypeKvLowRoi1"))
    Public Shared ReadOnly KVIsTooLowRoi2 As New ItemType(New Guid("E638C56D-85F3-4C59-919C-97EE7A840CB3"), _labelsResourceManager.LabelResource("ItemTypeKvLowRoi2"))
    Public Shared ReadOnly KVIsTooLowRoi3 As New ItemType(New Guid("A3DA49AD-9C29-444C-814C-13EBEFDCAD88"), _labelsResourceManager.LabelResource("ItemTypeKvLowRoi3"))
    ''' <summary>
    ''' These have no category, and their keys are ItemTypeKvpLowRoi1 to Roi3.
    ''' </summary>
    Public Shared ReadOnly KVPIsTooLowRoi1 As New ItemType(New Guid("6327966D-C068-4566-BFEB-29340F2BAC9E"), _labelsResourceManager.LabelResource("ItemTypeKvpLowRoi1"))
    Public Shared ReadOnly KVPIsTooLowRoi2 As New ItemType(New Guid("40EC8DCE-5C41-4917-88EC-563DFE072EC6"), _labelsResourceManager.LabelResource("ItemTypeKvpLowRoi2"))
    Public Shared ReadOnly KVPIsTooLowRoi3 As New ItemType(New Guid("AC8B9B3D-5869-404B-A015-C62A2EBD5A2C"), _labelsResourceManager.LabelResource("ItemTypeKvpLowRoi3"))
    ''' <summary>
    ''' These have no category, and their keys are ItemTypeKvpPpvLowRoi1 to Roi3. As with
    ''' KVPPVISTooLow, a reference written in any letter case resolves to these fields.
    ''' </summary>
    Public Shared ReadOnly KVPPVISTooLowRoi1 As New ItemType(New Guid("550371B6-95A9-4EB2-9A61-0638492FC48C"), _labelsResourceManager.LabelResource("ItemTypeKvpPpvLowRoi1"))
    Public Shared ReadOnly KVPPVISTooLowRoi2 As New ItemType(New Guid("DA7FFF6F-0615-491C-97FF-68F4725FBBD0"), _labelsResourceManager.LabelResource("ItemTypeKvpPpvLowRoi2"))
    Public Shared ReadOnly KVPPVISTooLowRoi3 As New ItemType(New Guid("339B92FA-EB4B-4183-BF08-8FFFEAA5112F"), _labelsResourceManager.LabelResource("ItemTypeKvpPpvLowRoi3"))
    ''' <summary>
    ''' These are Main, the counterparts of KVPPV.
    ''' </summary>
    Public Shared ReadOnly KVPPVRoi1 As New ItemType(New Guid("3BAFE25C-A539-460F-AB80-79117D7243EA"), _labelsResourceManager.LabelResource("ItemTypekVPPVRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVPPVRoi2 As New ItemType(New Guid("3CA01E65-76AA-43F4-B4B4-BD89C768CE2D"), _labelsResourceManager.LabelResource("ItemTypekVPPVRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVPPVRoi3 As New ItemType(New Guid("18BEBA13-D6EC-421F-927F-8BEAC7A79482"), _labelsResourceManager.LabelResource("ItemTypekVPPVRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' These are Main, the counterparts of LuminanceRate.
    ''' </summary>
    Public Shared ReadOnly LuminanceRateRoi1 As New ItemType(New Guid("BDDE7837-A011-4275-8663-E6A7572071D7"), _labelsResourceManager.LabelResource("ItemTypeLuminanceRateRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly LuminanceRateRoi2 As New ItemType(New Guid("4AE7C5BD-08F2-4BBD-B252-060E09487284"), _labelsResourceManager.LabelResource("ItemTypeLuminanceRateRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly LuminanceRateRoi3 As New ItemType(New Guid("8EE484EF-D037-4794-A84C-5F973A7FB745"), _labelsResourceManager.LabelResource("ItemTypeLuminanceRateRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' These are Main, the counterparts of PeakAverageRate, not of the obsolete PeakAverage.
    ''' </summary>
    Public Shared ReadOnly PeakAverageRateRoi1 As New ItemType(New Guid("638C300F-0BEB-4AA8-9745-0D2E1C403664"), _labelsResourceManager.LabelResource("ItemTypePeakAverageRateRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PeakAverageRateRoi2 As New ItemType(New Guid("E5DF8265-1282-4411-B07C-21A56495A870"), _labelsResourceManager.LabelResource("ItemTypePeakAverageRateRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PeakAverageRateRoi3 As New ItemType(New Guid("0FBEA518-BEF8-4367-A8DF-2634A43ECC0D"), _labelsResourceManager.LabelResource("ItemTypePeakAverageRateRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' These are Main, the counterparts of PrePulseDetected.
    ''' </summary>
    Public Shared ReadOnly PrePulseDetectedRoi1 As New ItemType(New Guid("08A3E84E-C3AD-4B5A-BEBF-8E512F368649"), _labelsResourceManager.LabelResource("ItemTypePrePulseDetectedRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PrePulseDetectedRoi2 As New ItemType(New Guid("9E47D3A3-E9AE-4F5E-8173-546CBFFC7426"), _labelsResourceManager.LabelResource("ItemTypePrePulseDetectedRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PrePulseDetectedRoi3 As New ItemType(New Guid("AFE6C59D-E149-4183-B02E-7EFA37E81E8C"), _labelsResourceManager.LabelResource("ItemTypePrePulseDetectedRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' These are Main, the counterparts of PrePulseDuration.
    ''' </summary>
    Public Shared ReadOnly PrePulseDurationRoi1 As New ItemType(New Guid("EB39D229-EB6B-47FF-AE1B-ECEF992E295F"), _labelsResourceManager.LabelResource("ItemTypePrePulseDurationRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PrePulseDurationRoi2 As New ItemType(New Guid("C1A6DA3B-A637-42F7-BA6E-BF115874996B"), _labelsResourceManager.LabelResource("ItemTypePrePulseDurationRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PrePulseDurationRoi3 As New ItemType(New Guid("8558A586-1CC3-44D2-A6C8-97CF523ED18B"), _labelsResourceManager.LabelResource("ItemTypePrePulseDurationRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' These are Main, the counterparts of PulseAverageDuration. PulseAverage and PulseAverageMax
    ''' have none.
    ''' </summary>
    Public Shared ReadOnly PulseAverageDurationRoi1 As New ItemType(New Guid("67055E2F-E888-4FD9-8780-BEB139EF0104"), _labelsResourceManager.LabelResource("ItemTypePulseAverageDurationRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PulseAverageDurationRoi2 As New ItemType(New Guid("97387FDF-444A-4151-8ED6-267855163024"), _labelsResourceManager.LabelResource("ItemTypePulseAverageDurationRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PulseAverageDurationRoi3 As New ItemType(New Guid("2D6872EB-CACD-4764-9BA2-1E97A0174BDF"), _labelsResourceManager.LabelResource("ItemTypePulseAverageDurationRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' These are Main, the counterparts of PulseRate.
    ''' </summary>
    Public Shared ReadOnly PulseRateRoi1 As New ItemType(New Guid("E6AAFBA6-1D55-461D-96BF-1D2F2D69F038"), _labelsResourceManager.LabelResource("ItemTypePulseRateRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PulseRateRoi2 As New ItemType(New Guid("20A80EAB-BBE8-4593-8701-5362C87F754F"), _labelsResourceManager.LabelResource("ItemTypePulseRateRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PulseRateRoi3 As New ItemType(New Guid("D648DD19-FE36-4996-94CB-C630456A4076"), _labelsResourceManager.LabelResource("ItemTypePulseRateRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' These have no category, and their keys are ItemTypeRoiTooNarrowRoi1 to Roi3.
    ''' </summary>
    Public Shared ReadOnly RoiIsTooNarrowRoi1 As New ItemType(New Guid("5A321E94-1CDB-412C-81EA-D0E7591F859D"), _labelsResourceManager.LabelResource("ItemTypeRoiTooNarrowRoi1"))
    Public Shared ReadOnly RoiIsTooNarrowRoi2 As New ItemType(New Guid("348E6051-BB5C-4ED1-AA06-F803E12179BA"), _labelsResourceManager.LabelResource("ItemTypeRoiTooNarrowRoi2"))
    Public Shared ReadOnly RoiIsTooNarrowRoi3 As New ItemType(New Guid("764CFB45-16FC-4D0F-A808-7751BF8F1277"), _labelsResourceManager.LabelResource("ItemTypeRoiTooNarrowRoi3"))
    ''' <summary>
    ''' These are Main, although StartTime itself has no category.
    ''' </summary>
    Public Shared ReadOnly StartTimeRoi1 As New ItemType(New Guid("40D02066-6AC2-4E6A-86AB-4544A8D21AED"), _labelsResourceManager.LabelResource("ItemTypeStartTimeRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly StartTimeRoi2 As New ItemType(New Guid("B2572836-35BB-459B-95B5-F9EBCC8948A4"), _labelsResourceManager.LabelResource("ItemTypeStartTimeRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly StartTimeRoi3 As New ItemType(New Guid("AB7D936F-25E6-4773-86DD-8C00FC2923DE"), _labelsResourceManager.LabelResource("ItemTypeStartTimeRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' These are Main and form the last triple added to RoiItemTypes, at indexes 132 to 134.
    ''' </summary>
    Public Shared ReadOnly TotalPulseCountRoi1 As New ItemType(New Guid("2AE9F232-16CD-4B93-8EA1-4D7D7CA1659D"), _labelsResourceManager.LabelResource("ItemTypeTotalPulseCountRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly TotalPulseCountRoi2 As New ItemType(New Guid("3C1DCF14-B53C-44D5-8DC2-62BA7A542B6E"), _labelsResourceManager.LabelResource("ItemTypeTotalPulseCountRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly TotalPulseCountRoi3 As New ItemType(New Guid("E4FD0705-12C7-4286-8E7B-8B71CD366164"), _labelsResourceManager.LabelResource("ItemTypeTotalPulseCountRoi3"), StandardItemTypeCategories.Main)
#End Region

#Region "Properties - Calculated"

    ''' <summary>
    ''' Every field in this region is added to ObsoleteItemTypes, including the Roi1 to Roi3
    ''' variants. None of them are in RoiItemTypes or CommonItemTypes, so the ROI copy list never
    ''' includes them.
    ''' </summary>
    Public Shared ReadOnly PeakAverage As New ItemType(New Guid("177D277B-78B0-4958-AFE7-2473E2162E3B"), _labelsResourceManager.LabelResource("ItemTypePeakAverage"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is Main and obsolete. These calculated fields reach AllItemTypes only through
    ''' ObsoleteItemTypes.
    ''' </summary>
    Public Shared ReadOnly PulseRepetitionPeriod As New ItemType(New Guid("31805327-3D14-48C6-8BAD-5609D43E24D0"), _labelsResourceManager.LabelResource("ItemTypePulseRepetitionPeriod"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' DoseRateEnd, HVLEnd, FiltrationEnd, DoseAreaProductRateEnd and KVAverageEnd are added to
    ''' ObsoleteItemTypes in a different order, with KVAverageEnd placed before
    ''' DoseAreaProductRateEnd.
    ''' </summary>
    Public Shared ReadOnly DoseRateEnd As New ItemType(New Guid("A7DB1BD7-5993-455C-809C-FC5F27760851"), _labelsResourceManager.LabelResource("ItemTypeDoseRateEnd"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly HVLEnd As New ItemType(New Guid("C2519933-9FFD-4128-BF64-F0DD0E1F82B1"), _labelsResourceManager.LabelResource("ItemTypeHVLEnd"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly FiltrationEnd As New ItemType(New Guid("B2808F5E-84F7-4FD4-BEEA-9E0E66DE7795"), _labelsResourceManager.LabelResource("ItemTypeFiltrationEnd"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductRateEnd As New ItemType(New Guid("489CD5EA-9F9C-4727-B69D-0DB365824D70"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductRateEnd"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVAverageEnd As New ItemType(New Guid("297A803F-115A-402B-A30B-527671A0569B"), _labelsResourceManager.LabelResource("ItemTypeKVAverageEnd"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' The plain field and its three ROI variants are added one after another in ObsoleteItemTypes.
    ''' </summary>
    Public Shared ReadOnly KVFftZeroToPeakRipple As New ItemType(New Guid("6568390B-F474-E646-87E8-33E9EC3DEE8A"), _labelsResourceManager.LabelResource("ItemTypekVFftZeroToPeakRipple"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVFftZeroToPeakRippleRoi1 As New ItemType(New Guid("27E06578-5E07-4563-8BE4-70F27221C2B1"), _labelsResourceManager.LabelResource("ItemTypekVFftZeroToPeakRippleRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVFftZeroToPeakRippleRoi2 As New ItemType(New Guid("B3035223-6414-43A4-B3C4-6703202CE828"), _labelsResourceManager.LabelResource("ItemTypekVFftZeroToPeakRippleRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVFftZeroToPeakRippleRoi3 As New ItemType(New Guid("3AA89DC5-D623-4BA9-AE24-B372B496643E"), _labelsResourceManager.LabelResource("ItemTypekVFftZeroToPeakRippleRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This follows the same pattern, a plain field followed by Roi1 to Roi3.
    ''' </summary>
    Public Shared ReadOnly PulsePeakFrequency As New ItemType(New Guid("282A939D-2F8C-4E0F-8DD1-34BE28537210"), _labelsResourceManager.LabelResource("ItemTypePulsePeakFrequency"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PulsePeakFrequencyRoi1 As New ItemType(New Guid("7F067D93-8D05-4016-B542-A3C0C4781582"), _labelsResourceManager.LabelResource("ItemTypePulsePeakFrequencyRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PulsePeakFrequencyRoi2 As New ItemType(New Guid("75FDBD9E-AF77-431F-9D70-B94011DFCD2E"), _labelsResourceManager.LabelResource("ItemTypePulsePeakFrequencyRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PulsePeakFrequencyRoi3 As New ItemType(New Guid("B2097F10-E0C0-4BB1-8E5B-123B0DE0D3EC"), _labelsResourceManager.LabelResource("ItemTypePulsePeakFrequencyRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This follows the same pattern, a plain field followed by Roi1 to Roi3.
    ''' </summary>
    Public Shared ReadOnly NoiseVoltage As New ItemType(New Guid("CB9E74A5-4B85-4921-BA79-53C8F6703CC4"), _labelsResourceManager.LabelResource("ItemTypeNoiseVoltage"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly NoiseVoltageRoi1 As New ItemType(New Guid("93E8FE2C-7C23-4DEB-B90F-7F946E3926E2"), _labelsResourceManager.LabelResource("ItemTypeNoiseVoltageRoi1"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly NoiseVoltageRoi2 As New ItemType(New Guid("D9B700E2-1701-4093-A775-3C66A08933AB"), _labelsResourceManager.LabelResource("ItemTypeNoiseVoltageRoi2"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly NoiseVoltageRoi3 As New ItemType(New Guid("708BE122-3810-452F-93C2-5FC0427A4997"), _labelsResourceManager.LabelResource("ItemTypeNoiseVoltageRoi3"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' The key is spelled ItemTypePulseDutyCycle, while the field is named PulseDutyCylce. Code
    ''' elsewhere must use the field's spelling, and the resource entry must use the key's spelling.
    ''' </summary>
    Public Shared ReadOnly PulseDutyCylce As New ItemType(New Guid("E9CEC9F8-01C6-4DE7-AF88-BF5C9CC82AB0"), _labelsResourceManager.LabelResource("ItemTypePulseDutyCycle"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is obsolete. TotalDosePerDose in CommonItemTypes is a separate item.
    ''' </summary>
    Public Shared ReadOnly DosePerTotalDose As New ItemType(New Guid("63DDE758-5977-4445-9054-B06C92D2070E"), _labelsResourceManager.LabelResource("ItemTypeDosePerTotalDose"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is obsolete. DoseRatioDDByAgms, with the two names reversed, stays in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly DoseRatioAgmsByDD As New ItemType(New Guid("A6A9CD01-67E5-49F3-837E-63A3F309C07F"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioAgmsByDD"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is obsolete. DoseRatioICByAgms, with the two names reversed, stays in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly DoseRatioAgmsByIC As New ItemType(New Guid("07BCD00A-4438-4ADA-8440-8C2307EA226C"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioAgmsByIC"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is obsolete. DoseRatioDDByIC, with the two names reversed, stays in CommonItemTypes.
    ''' </summary>
    Public Shared ReadOnly DoseRatioICByDD As New ItemType(New Guid("3CE66424-D574-47AB-98A2-DCB4A52BDD31"), _labelsResourceManager.LabelResource("ItemTypeDoseRatioICByDD"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' This is obsolete, like the field below that names the same two parts in reverse order.
    ''' </summary>
    Public Shared ReadOnly DoseAreaProductRatioDapChamberByDapCheck As New ItemType(New Guid("DCC8748D-FB30-4A21-8445-1A28B9082171"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductRatioDapChamberByDapCheck"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseAreaProductRatioDapCheckByDapChamber As New ItemType(New Guid("A9A857FA-45A2-4E8C-94DF-30185992F9C6"), _labelsResourceManager.LabelResource("ItemTypeDoseAreaProductRatioDapCheckByDapChamber"), StandardItemTypeCategories.Main)
#End Region

#Region "Properties - Deprecated"
    ''' <summary>
    ''' This is the only deprecated field. It is listed in ObsoleteItemTypes, and its label key has
    ''' no "Deprecated" prefix.
    ''' </summary>
    Public Shared ReadOnly DeprecatedManualProfileFileName As New ItemType(New Guid("1319453A-6237-425A-8A63-6BBE25E9D2EC"), _labelsResourceManager.LabelResource("ItemTypeManualProfileFileName"), StandardItemTypeCategories.Additional)
#End Region

#Region "Constructor"

    ''' <summary>
    ''' The private constructor, together with NotInheritable, means no instance is ever created.
    ''' Everything is reached through Shared members.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' By the time this body runs, every ReadOnly ItemType field is already set, because field
    ''' initializers come first. The calls below must keep their relative order, because later
    ''' builders read earlier lists through the public properties. A list that has not been built
    ''' yet reads as Nothing, and passing Nothing to AddRange throws ArgumentNullException. Any
    ''' exception here makes every later access to ItemTypes throw TypeInitializationException.
    ''' </summary>
    Shared Sub New()
        'NOTICE: The order of evaluation for static fields is based on declaration order. Therefore, dependent fields need to be declared after Standard fields.

        Call CreateStandardItemTypesList()

        ' This must come before CreateCommonItemTypesList and both virtual measurement copy
        ' builders, because all three AddRange AdditionalItemTypes.
        Call CreateAdditionalMeasurementItemTypes()

        ' This must come before CreateCommonItemTypesList and
        ' CreateRoiVirtualMeasurementCopyItemTypesList, because both AddRange RoiItemTypes.
        Call CreateRoiItemTypesList()

        ' This needs AdditionalItemTypes and RoiItemTypes to be built already, and it must come
        ' before CreateAllItemTypes, which reads CommonItemTypes.
        Call CreateCommonItemTypesList()

        ' This list depends on no other list, so it may move anywhere as long as it stays ahead of
        ' CreateAllItemTypes.
        Call CreateObsoleteItemTypesList()

        ' This list depends on no other list, but CreateAllItemTypes reads it, so it must come
        ' before that call.
        Call CreateResultSelectionLabelItemTypesList()

        ' This reads four lists built by the calls above. If it moved earlier, one of those lists
        ' would still be Nothing and AddRange would throw.
        Call CreateAllItemTypes()

        ' This reads AdditionalItemTypes and StandardSensorItemTypes, and no list built after it.
        Call CreateVirtualMeasurementCopyItemTypesList()

        ' This must run last, because it reads the AdditionalItemTypes, StandardSensorItemTypes
        ' and RoiItemTypes lists. Its removals act only on its own local list, so the three source
        ' lists keep all their entries.
        Call CreateRoiVirtualMeasurementCopyItemTypesList()

    End Sub

    ''' <summary>
    ''' Membership in the obsolete list is decided here, not by the "Properties - Obsolete" region.
    ''' This list also takes the DoseRatio variants, HideCalibrationTitle, the User inputs, the
    ''' Voltage items, every calculated field and the deprecated profile file name. Obsolete items
    ''' are still full ItemType fields and still appear in AllItemTypes.
    ''' </summary>
    Private Shared Sub CreateObsoleteItemTypesList()
        ' A new List is built on each call, but the shared constructor makes exactly one call, so
        ' _obsoleteItemTypes is assigned once.
        Dim obsoleteItemTypesList As New List(Of ItemType)

        ' The first seven entries mix the Hold fields with four DoseRatio fields. The order here
        ' does not matter to any builder in this class.
        obsoleteItemTypesList.Add(DoseAreaProductRateHold)
        obsoleteItemTypesList.Add(DoseRateHold)
        ' DoseRatio and the three entries after it are declared in the Standard region. The
        ' DoseRatio fields not listed here are in CommonItemTypes.
        obsoleteItemTypesList.Add(DoseRatio)
        obsoleteItemTypesList.Add(DoseRatioDiodeDose)
        obsoleteItemTypesList.Add(DoseRatioIonChamberDose)
        obsoleteItemTypesList.Add(DoseRatioKvDose)
        obsoleteItemTypesList.Add(FiltrationHold)
        ' HideCalibrationTitle and the User items below are also copied by both virtual
        ' measurement copy lists. Taking them out of this list would not remove them there.
        obsoleteItemTypesList.Add(HideCalibrationTitle)
        obsoleteItemTypesList.Add(HVLHold)
        ' IlluminanceIntegral and IlluminanceWave are listed here, while IlluminanceRate from the
        ' same family is in CommonItemTypes.
        obsoleteItemTypesList.Add(IlluminanceIntegral)
        obsoleteItemTypesList.Add(IlluminanceWave)
        obsoleteItemTypesList.Add(KVAverageHold)
        ' KVSpectrum has no category, and this list is its only placement.
        obsoleteItemTypesList.Add(KVSpectrum)
        obsoleteItemTypesList.Add(LuminanceIntegral)
        obsoleteItemTypesList.Add(LuminanceWave)
        ' PulseList also has no category, and this list is its only placement.
        obsoleteItemTypesList.Add(PulseList)
        ' TriggerSource is the only Flag-category entry in this list.
        obsoleteItemTypesList.Add(TriggerSource)
        ' The six User entries start here. UserComment is not among them; it sits in
        ' AdditionalItemTypes.
        obsoleteItemTypesList.Add(UserDuration)
        obsoleteItemTypesList.Add(UserkV)
        obsoleteItemTypesList.Add(UserLocation)
        obsoleteItemTypesList.Add(UsermA)
        obsoleteItemTypesList.Add(UsermAs)
        obsoleteItemTypesList.Add(UserSDD)
        ' Voltage, VoltageIntegral and VoltageWave are placed only in this list.
        obsoleteItemTypesList.Add(Voltage)
        obsoleteItemTypesList.Add(VoltageIntegral)
        obsoleteItemTypesList.Add(VoltageWave)
        ' From this point down, every member of "Properties - Calculated" is added, including the
        ' Roi1 to Roi3 variants.
        obsoleteItemTypesList.Add(PeakAverage)
        obsoleteItemTypesList.Add(PulseRepetitionPeriod)
        ' The End fields, like the Hold fields near the top, have plain counterparts in other
        ' lists. Those counterparts are separate instances and are not affected by this list.
        obsoleteItemTypesList.Add(DoseRateEnd)
        obsoleteItemTypesList.Add(HVLEnd)
        obsoleteItemTypesList.Add(FiltrationEnd)
        obsoleteItemTypesList.Add(KVAverageEnd)
        obsoleteItemTypesList.Add(DoseAreaProductRateEnd)
        obsoleteItemTypesList.Add(KVFftZeroToPeakRipple)
        ' These Roi1 to Roi3 variants are not in RoiItemTypes, so this list is their only route
        ' into AllItemTypes.
        obsoleteItemTypesList.Add(KVFftZeroToPeakRippleRoi1)
        obsoleteItemTypesList.Add(KVFftZeroToPeakRippleRoi2)
        obsoleteItemTypesList.Add(KVFftZeroToPeakRippleRoi3)
        obsoleteItemTypesList.Add(PulsePeakFrequency)
        obsoleteItemTypesList.Add(PulsePeakFrequencyRoi1)
        obsoleteItemTypesList.Add(PulsePeakFrequencyRoi2)
        obsoleteItemTypesList.Add(PulsePeakFrequencyRoi3)
        obsoleteItemTypesList.Add(NoiseVoltage)
        obsoleteItemTypesList.Add(NoiseVoltageRoi1)
        obsoleteItemTypesList.Add(NoiseVoltageRoi2)
        obsoleteItemTypesList.Add(NoiseVoltageRoi3)
        ' This is added under its field spelling, while its label key uses a different one.
        obsoleteItemTypesList.Add(PulseDutyCylce)
        obsoleteItemTypesList.Add(DosePerTotalDose)
        ' These three DoseRatio entries reverse the names of the three DoseRatio fields kept in
        ' CommonItemTypes.
        obsoleteItemTypesList.Add(DoseRatioAgmsByDD)
        obsoleteItemTypesList.Add(DoseRatioAgmsByIC)
        obsoleteItemTypesList.Add(DoseRatioICByDD)
        ' Each of the two DoseAreaProductRatio fields names the same two parts as the other, in
        ' reverse order, and both are placed only here.
        obsoleteItemTypesList.Add(DoseAreaProductRatioDapChamberByDapCheck)
        obsoleteItemTypesList.Add(DoseAreaProductRatioDapCheckByDapChamber)
        ' This is the last entry, at index 52 of this list and index 363 of AllItemTypes.
        obsoleteItemTypesList.Add(DeprecatedManualProfileFileName)

        ' ReadOnlyCollection wraps the list instead of copying it. The contents stay fixed only
        ' because the local list cannot be reached once this method returns. The same holds for
        ' every builder in this class. The count here is 53.
        _obsoleteItemTypes = New ReadOnlyCollection(Of ItemType)(obsoleteItemTypesList)

    End Sub

    ''' <summary>
    ''' This concatenates four lists without removing duplicates: StandardSensor, Common, Obsolete
    ''' and ResultSelectionLabel. Common already contains every Additional and ROI item, so those
    ''' two must not be appended again here. The four sources as written share no member, so each
    ''' ItemType appears once. An item added to two of them would be listed twice. The order of the
    ''' result follows the AddRange order. With today's lists the total is 12 + 299 + 53 + 2 = 366.
    ''' </summary>
    Private Shared Sub CreateAllItemTypes()
        ' The list starts empty. AddRange appends each source in order and does not check whether
        ' an item is already present.
        Dim allItemTypesList As New List(Of ItemType)

        ' The standard sensor items fill indexes 0 to 11.
        allItemTypesList.AddRange(StandardSensorItemTypes)
        ' The common items fill indexes 12 to 310. This single call brings in the additional and
        ' ROI items, which is why this builder never appends those two lists itself.
        allItemTypesList.AddRange(CommonItemTypes)
        ' The obsolete items fill indexes 311 to 363.
        allItemTypesList.AddRange(ObsoleteItemTypes)
        ' The two result selection labels fill indexes 364 and 365, the last two entries.
        allItemTypesList.AddRange(ResultSelectionLabelItemTypes)

        ' After this line AllItemTypes is fixed. Later builders do not change it.
        _allItemTypes = New ReadOnlyCollection(Of ItemType)(allItemTypesList)
    End Sub

    ''' <summary>
    ''' This list mixes categories: Main, SensorInfo, Flag, Hardware, Additional and items with no
    ''' category. Being in this list, not the category, is what places an item here. Every entry
    ''' also reaches CommonItemTypes, AllItemTypes and both copy lists. The exception is the ROI
    ''' copy list, which later removes the ambient, filtration, HVL and TotalDose entries. The count
    ''' is 73.
    ''' </summary>
    Private Shared Sub CreateAdditionalMeasurementItemTypes()
        ' The list is filled only by Add calls, so this builder reads no other list. Only its
        ' position ahead of its three readers matters.
        Dim additionalItemTypesList As New List(Of ItemType)

        ' This entry is at index 0, and EndOfExposureDelay follows at index 16.
        additionalItemTypesList.Add(ActualEndOfExposureDelay)
        ' AirPressure and its two flags, together with the temperature, filtration, HVL and
        ' TotalDose entries, are the ten that the ROI copy list removes again.
        additionalItemTypesList.Add(AirPressure)
        additionalItemTypesList.Add(AirPressureIsFromDigitizer)
        additionalItemTypesList.Add(AirPressureIsOutOfRange)
        ' SensorInfo items added here are not in StandardSensorItemTypes. These Add calls alone
        ' decide which list an item joins.
        additionalItemTypesList.Add(ApplicationInformalVersion)
        additionalItemTypesList.Add(ApplicationVersion)
        additionalItemTypesList.Add(BackgroundThreshold)
        additionalItemTypesList.Add(CalibrationGuid)
        additionalItemTypesList.Add(CalibrationName)
        ' CalibrationTitle enters through this list, while its ROI variants enter through
        ' RoiItemTypes.
        additionalItemTypesList.Add(CalibrationTitle)
        additionalItemTypesList.Add(CanSetEndOfExposureDelay)
        additionalItemTypesList.Add(ConnectionType)
        additionalItemTypesList.Add(CorrectionGuid)
        additionalItemTypesList.Add(CorrectionName)
        additionalItemTypesList.Add(DoseRateAndTimeMissingForWaveModeOff)
        additionalItemTypesList.Add(DriverVersion)
        additionalItemTypesList.Add(EndOfExposureDelay)
        additionalItemTypesList.Add(EngineVersion)
        ' ErrorMessage has no category, and the ROI copy list keeps it.
        additionalItemTypesList.Add(ErrorMessage)
        additionalItemTypesList.Add(ExtraAl)
        ' Filtration and FiltrationIsOutOfRange enter here, and both are removed from the ROI copy
        ' list later.
        additionalItemTypesList.Add(Filtration)
        additionalItemTypesList.Add(FiltrationIsOutOfRange)
        additionalItemTypesList.Add(FirmwareVersion)
        additionalItemTypesList.Add(HardwareVersion)
        ' HVL is at index 24, and it is removed from the ROI copy list as well.
        additionalItemTypesList.Add(HVL)
        additionalItemTypesList.Add(ImageVersion)
        additionalItemTypesList.Add(IsDAPModeEnabled)
        additionalItemTypesList.Add(IsDDEnabled)
        additionalItemTypesList.Add(IsICEnabled)
        additionalItemTypesList.Add(IsLongerThanWaveBuffer)
        additionalItemTypesList.Add(IsMAEnabled)
        additionalItemTypesList.Add(IsSlowRiseWaveModeEnabled)
        ' Flags such as this one share the list with version and profile items, because the list
        ' is not split by category.
        additionalItemTypesList.Add(IsWaveModeEnabled)
        additionalItemTypesList.Add(KVFftInsufficientPoints)
        additionalItemTypesList.Add(KVFftTooManyDropOuts)
        additionalItemTypesList.Add(KVIterationsReachedMaxLimit)
        additionalItemTypesList.Add(LibraryProfileId)
        additionalItemTypesList.Add(LibraryProfileLabel)
        additionalItemTypesList.Add(LibraryProfileLabelLong)
        ' MeasurementMode and the four Measurement fields after it form a run at indexes 39 to 43.
        additionalItemTypesList.Add(MeasurementMode)
        additionalItemTypesList.Add(MeasurementProfileFilePath)
        additionalItemTypesList.Add(MeasurementProfileName)
        additionalItemTypesList.Add(MeasurementStack)
        additionalItemTypesList.Add(MeasurementTooShort)
        additionalItemTypesList.Add(Modality)
        additionalItemTypesList.Add(NoPaddle)
        additionalItemTypesList.Add(NuggetControllerVersion)
        additionalItemTypesList.Add(NuggetName)
        ' NuggetRawId, the only Hardware-category item, sits in the middle of the run of
        ' Flag-category Nugget items.
        additionalItemTypesList.Add(NuggetRawId)
        additionalItemTypesList.Add(NuggetVersion)
        additionalItemTypesList.Add(NuggetWifiMac)
        additionalItemTypesList.Add(NuggetWifiVersion)
        additionalItemTypesList.Add(PartialMeasurement)
        additionalItemTypesList.Add(ProfileLibraryVersion)
        ' RawDataFileName and the three Raw fields after it occupy indexes 54 to 57.
        additionalItemTypesList.Add(RawDataFileName)
        additionalItemTypesList.Add(RawReanalyzeIsEnabled)
        additionalItemTypesList.Add(RawReplayFile)
        additionalItemTypesList.Add(RawReplayIsEnabled)
        additionalItemTypesList.Add(SignalIsTooLow)
        ' StartTime, at index 59, is the only start time item without a ROI suffix.
        additionalItemTypesList.Add(StartTime)
        ' Temperature and its two companions, at indexes 60 to 62, are all removed from the ROI
        ' copy list.
        additionalItemTypesList.Add(Temperature)
        additionalItemTypesList.Add(TemperatureIsFromDigitizer)
        additionalItemTypesList.Add(TemperatureIsOutOfRange)
        ' TotalDose, at index 63, is the tenth item removed from the ROI copy list.
        additionalItemTypesList.Add(TotalDose)
        additionalItemTypesList.Add(TotalDuration)
        additionalItemTypesList.Add(TriggerLevel)
        additionalItemTypesList.Add(TriggerSensor)
        additionalItemTypesList.Add(TubeAnode)
        additionalItemTypesList.Add(TubeFilter)
        additionalItemTypesList.Add(UseDapAsIcForQuickStart)
        additionalItemTypesList.Add(UseDlpAsIcForQuickStart)
        ' UserComment is the only User field in this list. The other six are obsolete and reach
        ' the copy lists by name.
        additionalItemTypesList.Add(UserComment)
        ' This is the last entry, at index 72, so the list holds 73 items.
        additionalItemTypesList.Add(WaveBandwidthFilterHertz)

        ' The list is wrapped without copying. CommonItemTypes and both copy lists read it through
        ' AdditionalItemTypes.
        _additionalItemTypes = New ReadOnlyCollection(Of ItemType)(additionalItemTypesList)

    End Sub

    ''' <summary>
    ''' Each measure gets three entries, for Roi1, Roi2 and Roi3, added in that order: 45 measures
    ''' times 3 gives 135 entries. A new per-ROI measure needs three fields and three Adds here. It
    ''' then reaches CommonItemTypes, AllItemTypes and RoiVirtualMeasurementCopyItemTypes without
    ''' any further change.
    ''' </summary>
    Private Shared Sub CreateRoiItemTypesList()
        ' The list is filled only by Add calls, so this builder reads no other list.
        Dim roiItemTypesList As New List(Of ItemType)

        ' This triple fills indexes 0 to 2. Each later measure takes the next three indexes in
        ' Roi1, Roi2, Roi3 order.
        roiItemTypesList.Add(CalibrationTitleRoi1)
        roiItemTypesList.Add(CalibrationTitleRoi2)
        roiItemTypesList.Add(CalibrationTitleRoi3)
        roiItemTypesList.Add(CurrentPerPulseRoi1)
        roiItemTypesList.Add(CurrentPerPulseRoi2)
        roiItemTypesList.Add(CurrentPerPulseRoi3)
        roiItemTypesList.Add(CurrentRateRoi1)
        roiItemTypesList.Add(CurrentRateRoi2)
        roiItemTypesList.Add(CurrentRateRoi3)
        roiItemTypesList.Add(CurrentRoi1)
        roiItemTypesList.Add(CurrentRoi2)
        roiItemTypesList.Add(CurrentRoi3)
        roiItemTypesList.Add(DoseAreaProductPermAsRoi1)
        roiItemTypesList.Add(DoseAreaProductPermAsRoi2)
        roiItemTypesList.Add(DoseAreaProductPermAsRoi3)
        roiItemTypesList.Add(DoseAreaProductPerPulseRoi1)
        roiItemTypesList.Add(DoseAreaProductPerPulseRoi2)
        roiItemTypesList.Add(DoseAreaProductPerPulseRoi3)
        ' The DoseAreaProductRate triple sits at indexes 18 to 20.
        roiItemTypesList.Add(DoseAreaProductRateRoi1)
        roiItemTypesList.Add(DoseAreaProductRateRoi2)
        roiItemTypesList.Add(DoseAreaProductRateRoi3)
        roiItemTypesList.Add(DoseAreaProductRoi1)
        roiItemTypesList.Add(DoseAreaProductRoi2)
        roiItemTypesList.Add(DoseAreaProductRoi3)
        roiItemTypesList.Add(DoseLengthProductPermAsRoi1)
        roiItemTypesList.Add(DoseLengthProductPermAsRoi2)
        roiItemTypesList.Add(DoseLengthProductPermAsRoi3)
        roiItemTypesList.Add(DoseLengthProductPerPulseRoi1)
        roiItemTypesList.Add(DoseLengthProductPerPulseRoi2)
        roiItemTypesList.Add(DoseLengthProductPerPulseRoi3)
        roiItemTypesList.Add(DoseLengthProductRateRoi1)
        roiItemTypesList.Add(DoseLengthProductRateRoi2)
        roiItemTypesList.Add(DoseLengthProductRateRoi3)
        roiItemTypesList.Add(DoseLengthProductRoi1)
        roiItemTypesList.Add(DoseLengthProductRoi2)
        roiItemTypesList.Add(DoseLengthProductRoi3)
        roiItemTypesList.Add(DosePermAsRoi1)
        roiItemTypesList.Add(DosePermAsRoi2)
        roiItemTypesList.Add(DosePermAsRoi3)
        roiItemTypesList.Add(DosePerPulseRoi1)
        roiItemTypesList.Add(DosePerPulseRoi2)
        roiItemTypesList.Add(DosePerPulseRoi3)
        ' DoseRateRoi1 is at index 42, the first index of its triple.
        roiItemTypesList.Add(DoseRateRoi1)
        roiItemTypesList.Add(DoseRateRoi2)
        roiItemTypesList.Add(DoseRateRoi3)
        roiItemTypesList.Add(DoseRatioDDByAgmsRoi1)
        roiItemTypesList.Add(DoseRatioDDByAgmsRoi2)
        roiItemTypesList.Add(DoseRatioDDByAgmsRoi3)
        roiItemTypesList.Add(DoseRatioDDByICRoi1)
        roiItemTypesList.Add(DoseRatioDDByICRoi2)
        roiItemTypesList.Add(DoseRatioDDByICRoi3)
        roiItemTypesList.Add(DoseRatioICByAgmsRoi1)
        roiItemTypesList.Add(DoseRatioICByAgmsRoi2)
        roiItemTypesList.Add(DoseRatioICByAgmsRoi3)
        roiItemTypesList.Add(DoseRoi1)
        roiItemTypesList.Add(DoseRoi2)
        roiItemTypesList.Add(DoseRoi3)
        roiItemTypesList.Add(DurationRoi1)
        roiItemTypesList.Add(DurationRoi2)
        roiItemTypesList.Add(DurationRoi3)
        ' The EndTime triple sits at indexes 60 to 62, and there is no plain EndTime field.
        roiItemTypesList.Add(EndTimeRoi1)
        roiItemTypesList.Add(EndTimeRoi2)
        roiItemTypesList.Add(EndTimeRoi3)
        ' The ErrorMessage triple has no category, and it stays in the ROI copy list.
        roiItemTypesList.Add(ErrorMessageRoi1)
        roiItemTypesList.Add(ErrorMessageRoi2)
        roiItemTypesList.Add(ErrorMessageRoi3)
        roiItemTypesList.Add(FiltrationIsTooHighRoi1)
        roiItemTypesList.Add(FiltrationIsTooHighRoi2)
        roiItemTypesList.Add(FiltrationIsTooHighRoi3)
        roiItemTypesList.Add(FiltrationIsTooLowRoi1)
        roiItemTypesList.Add(FiltrationIsTooLowRoi2)
        roiItemTypesList.Add(FiltrationIsTooLowRoi3)
        ' The Filtration triple sits at indexes 72 to 74. These entries survive the removals in
        ' the ROI copy list.
        roiItemTypesList.Add(FiltrationRoi1)
        roiItemTypesList.Add(FiltrationRoi2)
        roiItemTypesList.Add(FiltrationRoi3)
        ' The HVL triple sits at indexes 75 to 77, and it is also kept in the ROI copy list.
        roiItemTypesList.Add(HVLRoi1)
        roiItemTypesList.Add(HVLRoi2)
        roiItemTypesList.Add(HVLRoi3)
        roiItemTypesList.Add(IlluminanceRateRoi1)
        roiItemTypesList.Add(IlluminanceRateRoi2)
        roiItemTypesList.Add(IlluminanceRateRoi3)
        ' The IsLowDoseMode triple sits at indexes 81 to 83. HasProfileRoi and IsComboModeEnabled
        ' are declared between IlluminanceRateRoi3 and IsLowDoseModeRoi1, but they are not added
        ' here.
        roiItemTypesList.Add(IsLowDoseModeRoi1)
        roiItemTypesList.Add(IsLowDoseModeRoi2)
        roiItemTypesList.Add(IsLowDoseModeRoi3)
        ' The KiloVoltPeak triple sits at indexes 84 to 86.
        roiItemTypesList.Add(KiloVoltPeakRoi1)
        roiItemTypesList.Add(KiloVoltPeakRoi2)
        roiItemTypesList.Add(KiloVoltPeakRoi3)
        roiItemTypesList.Add(KVAverageRoi1)
        roiItemTypesList.Add(KVAverageRoi2)
        roiItemTypesList.Add(KVAverageRoi3)
        roiItemTypesList.Add(KVFftAveragekVRoi1)
        roiItemTypesList.Add(KVFftAveragekVRoi2)
        roiItemTypesList.Add(KVFftAveragekVRoi3)
        roiItemTypesList.Add(KVIsTooHighRoi1)
        roiItemTypesList.Add(KVIsTooHighRoi2)
        roiItemTypesList.Add(KVIsTooHighRoi3)
        roiItemTypesList.Add(KVIsTooLowRoi1)
        roiItemTypesList.Add(KVIsTooLowRoi2)
        roiItemTypesList.Add(KVIsTooLowRoi3)
        ' The KVPIsTooLow triple sits at indexes 99 to 101.
        roiItemTypesList.Add(KVPIsTooLowRoi1)
        roiItemTypesList.Add(KVPIsTooLowRoi2)
        roiItemTypesList.Add(KVPIsTooLowRoi3)
        roiItemTypesList.Add(KVPPVISTooLowRoi1)
        roiItemTypesList.Add(KVPPVISTooLowRoi2)
        roiItemTypesList.Add(KVPPVISTooLowRoi3)
        roiItemTypesList.Add(KVPPVRoi1)
        roiItemTypesList.Add(KVPPVRoi2)
        roiItemTypesList.Add(KVPPVRoi3)
        roiItemTypesList.Add(LuminanceRateRoi1)
        roiItemTypesList.Add(LuminanceRateRoi2)
        roiItemTypesList.Add(LuminanceRateRoi3)
        roiItemTypesList.Add(PeakAverageRateRoi1)
        roiItemTypesList.Add(PeakAverageRateRoi2)
        roiItemTypesList.Add(PeakAverageRateRoi3)
        roiItemTypesList.Add(PrePulseDetectedRoi1)
        roiItemTypesList.Add(PrePulseDetectedRoi2)
        roiItemTypesList.Add(PrePulseDetectedRoi3)
        roiItemTypesList.Add(PrePulseDurationRoi1)
        roiItemTypesList.Add(PrePulseDurationRoi2)
        roiItemTypesList.Add(PrePulseDurationRoi3)
        roiItemTypesList.Add(PulseAverageDurationRoi1)
        roiItemTypesList.Add(PulseAverageDurationRoi2)
        roiItemTypesList.Add(PulseAverageDurationRoi3)
        roiItemTypesList.Add(PulseRateRoi1)
        roiItemTypesList.Add(PulseRateRoi2)
        roiItemTypesList.Add(PulseRateRoi3)
        ' The RoiIsTooNarrow triple sits at indexes 126 to 128.
        roiItemTypesList.Add(RoiIsTooNarrowRoi1)
        roiItemTypesList.Add(RoiIsTooNarrowRoi2)
        roiItemTypesList.Add(RoiIsTooNarrowRoi3)
        roiItemTypesList.Add(StartTimeRoi1)
        roiItemTypesList.Add(StartTimeRoi2)
        roiItemTypesList.Add(StartTimeRoi3)
        ' This last triple sits at indexes 132 to 134, giving 135 entries.
        roiItemTypesList.Add(TotalPulseCountRoi1)
        roiItemTypesList.Add(TotalPulseCountRoi2)
        roiItemTypesList.Add(TotalPulseCountRoi3)

        ' The list is wrapped without copying. CommonItemTypes and the ROI copy list read it
        ' through RoiItemTypes.
        _roiItemTypes = New ReadOnlyCollection(Of ItemType)(roiItemTypesList)

    End Sub

    ''' <summary>
    ''' The explicit entries come first, and then AdditionalItemTypes and RoiItemTypes are appended
    ''' whole. This list is therefore a superset of both, and it must be built after them.
    ''' AllItemTypes reaches the Additional and ROI items only through this list. The count is 91 +
    ''' 73 + 135 = 299.
    ''' </summary>
    Private Shared Sub CreateCommonItemTypesList()
        ' The 91 entries added by name use indexes 0 to 90. The AddRange calls at the end append
        ' without checking for repeats, so an item that was also in AdditionalItemTypes or
        ' RoiItemTypes would appear twice.
        Dim commonItemTypesList As New List(Of ItemType)

        ' This entry is at index 0 here and at index 12 of AllItemTypes.
        commonItemTypesList.Add(Average)
        commonItemTypesList.Add(AveragekVIsOutOfRange)
        commonItemTypesList.Add(Current)
        commonItemTypesList.Add(CurrentPerPulse)
        commonItemTypesList.Add(CurrentRate)
        commonItemTypesList.Add(CurrentRateMax)
        commonItemTypesList.Add(CurrentRateMin)
        commonItemTypesList.Add(CurrentRatePerPulse)
        commonItemTypesList.Add(CurrentWave)
        commonItemTypesList.Add(Dose)
        commonItemTypesList.Add(DoseAreaProduct)
        commonItemTypesList.Add(DoseAreaProductPermAs)
        commonItemTypesList.Add(DoseAreaProductPerPulse)
        commonItemTypesList.Add(DoseAreaProductRate)
        commonItemTypesList.Add(DoseAreaProductRateWave)
        commonItemTypesList.Add(DoseLengthProduct)
        commonItemTypesList.Add(DoseLengthProductPermAs)
        commonItemTypesList.Add(DoseLengthProductPerPulse)
        commonItemTypesList.Add(DoseLengthProductRate)
        commonItemTypesList.Add(DoseLengthProductRateWave)
        commonItemTypesList.Add(DosePermAs)
        commonItemTypesList.Add(DosePerPulse)
        commonItemTypesList.Add(DoseRate)
        ' DoseRateMax has the Additional category but joins this list by name.
        commonItemTypesList.Add(DoseRateMax)
        commonItemTypesList.Add(DoseRateMin)
        commonItemTypesList.Add(DoseRateWave)
        commonItemTypesList.Add(DoseRatioDDByAgms)
        commonItemTypesList.Add(DoseRatioDDByIC)
        commonItemTypesList.Add(DoseRatioICByAgms)
        commonItemTypesList.Add(Duration)
        commonItemTypesList.Add(DynamicPulseThreshold)
        commonItemTypesList.Add(Empty)
        ' FiltrationIsTooHigh and FiltrationIsTooLow go here, not into AdditionalItemTypes with
        ' Filtration.
        commonItemTypesList.Add(FiltrationIsTooHigh)
        commonItemTypesList.Add(FiltrationIsTooLow)
        commonItemTypesList.Add(FullResolutionWaveAutoDownloadEnabled)
        commonItemTypesList.Add(FullResolutionWaveIsMissing)
        commonItemTypesList.Add(FullWidthHalfMax)
        commonItemTypesList.Add(FWHMInterval)
        commonItemTypesList.Add(FWHMRate)
        ' HasProfileRoi, declared in the ROI region, is added here by name.
        commonItemTypesList.Add(HasProfileRoi)
        commonItemTypesList.Add(IlluminanceRate)
        ' IsComboModeEnabled, also declared in the ROI region, is added here. The ROI copy list
        ' adds it again separately.
        commonItemTypesList.Add(IsComboModeEnabled)
        commonItemTypesList.Add(IsDynamicStopTriggerEnabled)
        ' IsExtendedMeasurementMode goes here. The ROI copy list adds it by name, and the plain
        ' copy list does not include it.
        commonItemTypesList.Add(IsExtendedMeasurementMode)
        commonItemTypesList.Add(IsFreeRun)
        commonItemTypesList.Add(IsLowDoseMode)
        commonItemTypesList.Add(IsOutOfRange)
        commonItemTypesList.Add(IsPulsed)
        commonItemTypesList.Add(IsWaveTooNoisyForPulseDetection)
        ' KiloVoltPeak goes here, while its ROI triple arrives through RoiItemTypes at the end of
        ' this method.
        commonItemTypesList.Add(KiloVoltPeak)
        commonItemTypesList.Add(KVAverage)
        commonItemTypesList.Add(KVDuration)
        commonItemTypesList.Add(KVFftAveragekV)
        commonItemTypesList.Add(KVFftPeakRippleFrequency)
        commonItemTypesList.Add(KVFftPulseRepitionFrequency)
        commonItemTypesList.Add(KVFftRMSkVNoise)
        commonItemTypesList.Add(KVFftTimeCompressionFactor)
        commonItemTypesList.Add(KVIsTooHigh)
        commonItemTypesList.Add(KVIsTooLow)
        ' KVMaximum and KVMinimum have the Additional category but are added here by name.
        commonItemTypesList.Add(KVMaximum)
        commonItemTypesList.Add(KVMinimum)
        commonItemTypesList.Add(KVPIsTooLow)
        commonItemTypesList.Add(KVPPV)
        commonItemTypesList.Add(KVPPVISTooLow)
        commonItemTypesList.Add(KVSecond)
        commonItemTypesList.Add(KVWave)
        commonItemTypesList.Add(LuminanceRate)
        commonItemTypesList.Add(MainSignalDuration)
        commonItemTypesList.Add(MainSignalInterval)
        ' Maximum and Minimum, also of the Additional category, join by name.
        commonItemTypesList.Add(Maximum)
        commonItemTypesList.Add(Minimum)
        commonItemTypesList.Add(OverallCurrentRate)
        commonItemTypesList.Add(OverallDoseAreaProductRate)
        commonItemTypesList.Add(OverallDoseLengthProductRate)
        commonItemTypesList.Add(OverallDoseRate)
        commonItemTypesList.Add(PeakAverageRate)
        commonItemTypesList.Add(PostMainSignalInterval)
        commonItemTypesList.Add(PreMainSignalInterval)
        commonItemTypesList.Add(PrePulseDetected)
        commonItemTypesList.Add(PrePulseDetectionEnabled)
        commonItemTypesList.Add(PrePulseDuration)
        commonItemTypesList.Add(PrePulseTimeInterval)
        commonItemTypesList.Add(PulseAverage)
        commonItemTypesList.Add(PulseAverageDuration)
        commonItemTypesList.Add(PulseAverageMax)
        ' PulseCount, of the Additional category, joins by name.
        commonItemTypesList.Add(PulseCount)
        commonItemTypesList.Add(PulseRate)
        ' RoiIsTooNarrow is the plain item here, and its ROI triple arrives with RoiItemTypes.
        commonItemTypesList.Add(RoiIsTooNarrow)
        commonItemTypesList.Add(TotalDosePerDose)
        commonItemTypesList.Add(TotalPulseCount)
        ' This is the last entry added by name, at index 90.
        commonItemTypesList.Add(WasLowDoseModeUsed)
        ' This needs CreateAdditionalMeasurementItemTypes to have run already. Otherwise
        ' AdditionalItemTypes is Nothing and AddRange throws.
        commonItemTypesList.AddRange(AdditionalItemTypes)
        ' This needs CreateRoiItemTypesList to have run already, for the same reason.
        commonItemTypesList.AddRange(RoiItemTypes)

        ' The list is wrapped without copying, and AllItemTypes reads it through CommonItemTypes.
        _commonItemTypes = New ReadOnlyCollection(Of ItemType)(commonItemTypesList)
    End Sub

    ''' <summary>
    ''' This runs first. Collection(Of ItemType) is enough here because ReadOnlyCollection only
    ''' needs an IList to wrap. This list is not part of CommonItemTypes, so AllItemTypes and both
    ''' copy lists append it separately. The count is 12.
    ''' </summary>
    Private Shared Sub CreateStandardItemTypesList()

        ' Collection(Of T).Add appends at the end, so the entries keep the order of the calls
        ' below.
        Dim standardSensorItemTypeList As New Collection(Of ItemType)

        ' This entry is at index 0, and at index 0 of AllItemTypes too.
        standardSensorItemTypeList.Add(CalibrationDate)
        standardSensorItemTypeList.Add(CalibrationLab)
        standardSensorItemTypeList.Add(CalibrationReport)
        ' DeltaSigmaSignalBad and DeltaSigmaSignalWorse are the two entries here with no category.
        standardSensorItemTypeList.Add(DeltaSigmaSignalBad)
        standardSensorItemTypeList.Add(DeltaSigmaSignalWorse)
        standardSensorItemTypeList.Add(Description)
        ' SensorID is at index 6.
        standardSensorItemTypeList.Add(SensorID)
        standardSensorItemTypeList.Add(SensorIsPresent)
        standardSensorItemTypeList.Add(Serial)
        standardSensorItemTypeList.Add(SuppressWave)
        ' The name Type here resolves to the ItemTypes field, not to System.Type.
        standardSensorItemTypeList.Add(Type)
        ' This is the last entry, at index 11.
        standardSensorItemTypeList.Add(WaveWarningMessage)

        ' This is the first list wrapped during type initialization. Later builders read it
        ' through StandardSensorItemTypes.
        _standardSensorItemTypes = New ReadOnlyCollection(Of ItemType)(standardSensorItemTypeList)

    End Sub

    ''' <summary>
    ''' This list holds only two entries, and neither is in CommonItemTypes. AllItemTypes adds them
    ''' separately, and neither copy list includes them.
    ''' </summary>
    Private Shared Sub CreateResultSelectionLabelItemTypesList()
        ' This builds a two-entry list. Among the builders, only CreateAllItemTypes reads it
        ' afterwards.
        Dim resultSelectionLabelItemTypesList As New List(Of ItemType)

        ' This entry is at index 0.
        resultSelectionLabelItemTypesList.Add(ResultSelectionLabelCalibration)
        ' This entry is at index 1. ResultSelectionLabelKiloVolt has the Additional category but
        ' is not in AdditionalItemTypes.
        resultSelectionLabelItemTypesList.Add(ResultSelectionLabelKiloVolt)

        ' The list is wrapped without copying, and the local list cannot be reached afterwards.
        _resultSelectionLabelItemTypes = New ReadOnlyCollection(Of ItemType)(resultSelectionLabelItemTypesList)

    End Sub

    ''' <summary>
    ''' HideCalibrationTitle and the User inputs come from the obsolete set, and the Additional and
    ''' StandardSensor items are appended whole. ROI items, IsComboModeEnabled and
    ''' IsExtendedMeasurementMode are not part of this list. The count is 7 + 73 + 12 = 92.
    ''' </summary>
    Private Shared Sub CreateVirtualMeasurementCopyItemTypesList()

        ' The result has 92 entries: seven added by name, then the 73 additional items and the 12
        ' standard sensor items.
        Dim virtualMeasurementCopyItemTypesList As New List(Of ItemType)

        ' HideCalibrationTitle and the six User items are listed in ObsoleteItemTypes as well.
        ' Being obsolete does not keep them out of this copy list.
        virtualMeasurementCopyItemTypesList.Add(HideCalibrationTitle)
        ' UserDuration starts the run of six User items at indexes 1 to 6.
        virtualMeasurementCopyItemTypesList.Add(UserDuration)
        virtualMeasurementCopyItemTypesList.Add(UserkV)
        virtualMeasurementCopyItemTypesList.Add(UserLocation)
        virtualMeasurementCopyItemTypesList.Add(UsermA)
        virtualMeasurementCopyItemTypesList.Add(UsermAs)
        virtualMeasurementCopyItemTypesList.Add(UserSDD)
        ' This reads AdditionalItemTypes and StandardSensorItemTypes through their properties, so
        ' both must already be built.
        virtualMeasurementCopyItemTypesList.AddRange(AdditionalItemTypes)
        ' The standard sensor items land at indexes 80 to 91.
        virtualMeasurementCopyItemTypesList.AddRange(StandardSensorItemTypes)

        ' The list is wrapped without copying, and it is not used again inside this class.
        _virtualMeasurementCopyItemTypes = New ReadOnlyCollection(Of ItemType)(virtualMeasurementCopyItemTypesList)

    End Sub

    ''' <summary>
    ''' This differs from the plain copy list in two ways. It adds IsComboModeEnabled,
    ''' IsExtendedMeasurementMode and every RoiItemTypes entry. Then it drops ten entries that came
    ''' in with AdditionalItemTypes. The local variable name differs from the property name, and
    ''' only the assignment at the end ties them together.
    ''' </summary>
    Private Shared Sub CreateRoiVirtualMeasurementCopyItemTypesList()

        ' The list grows to 229 entries through the Add and AddRange calls, and then shrinks to
        ' 219.
        Dim complexVirtualMeasurementCopyItemTypesList As New List(Of ItemType)

        ' HideCalibrationTitle is at index 0, as in the plain copy list.
        complexVirtualMeasurementCopyItemTypesList.Add(HideCalibrationTitle)
        ' These two come from the explicit part of CommonItemTypes, and this method does not
        ' append that list. So they have to be added one at a time.
        complexVirtualMeasurementCopyItemTypesList.Add(IsComboModeEnabled)
        ' IsComboModeEnabled at index 1 and IsExtendedMeasurementMode at index 2 push every later
        ' entry two places further than in the plain copy list.
        complexVirtualMeasurementCopyItemTypesList.Add(IsExtendedMeasurementMode)
        ' The six User items sit at indexes 3 to 8.
        complexVirtualMeasurementCopyItemTypesList.Add(UserDuration)
        complexVirtualMeasurementCopyItemTypesList.Add(UserkV)
        complexVirtualMeasurementCopyItemTypesList.Add(UserLocation)
        complexVirtualMeasurementCopyItemTypesList.Add(UsermA)
        complexVirtualMeasurementCopyItemTypesList.Add(UsermAs)
        complexVirtualMeasurementCopyItemTypesList.Add(UserSDD)
        ' This reads AdditionalItemTypes, StandardSensorItemTypes and, on the next line,
        ' RoiItemTypes, so all three builders must have run already.
        complexVirtualMeasurementCopyItemTypesList.AddRange(AdditionalItemTypes)
        ' Before the removals, the standard sensor items sit at indexes 82 to 93.
        complexVirtualMeasurementCopyItemTypesList.AddRange(StandardSensorItemTypes)
        ' The removals below must follow this and the other AddRange calls. If they ran first they
        ' would drop nothing, and the entries would then arrive with AdditionalItemTypes.
        complexVirtualMeasurementCopyItemTypesList.AddRange(RoiItemTypes)

        '!!! Remove Ambient, Temp and Filtration
        With complexVirtualMeasurementCopyItemTypesList
            ' List.Remove drops only the first match, and returns False without throwing when
            ' nothing matches. Each of these ten items enters this list once, through
            ' AdditionalItemTypes, so a single call removes it completely. If an item were ever
            ' added twice, one copy would survive. The items passed here are the same instances
            ' that were added, so the match does not depend on how ItemType compares Guids. With
            ' today's lists the count goes from 229 to 219: 9 single Adds, plus 73 additional, 12
            ' standard and 135 ROI items, minus these 10.
            .Remove(AirPressure)
            ' AirPressureIsFromDigitizer and AirPressureIsOutOfRange are built with no category.
            ' Remove matches the instance, so the missing category makes no difference.
            .Remove(AirPressureIsFromDigitizer)
            .Remove(AirPressureIsOutOfRange)
            ' Only the plain Filtration instance is removed, and FiltrationRoi1 to Roi3 stay.
            .Remove(Filtration)
            ' FiltrationIsTooHigh and FiltrationIsTooLow were never in this list, because they
            ' come from CommonItemTypes.
            .Remove(FiltrationIsOutOfRange)
            ' HVLRoi1 to Roi3 stay in the list.
            .Remove(HVL)
            ' Temperature and its two companions all came in through AdditionalItemTypes.
            .Remove(Temperature)
            .Remove(TemperatureIsFromDigitizer)
            .Remove(TemperatureIsOutOfRange)
            ' This is the tenth removal. TotalDosePerDose was never in this list.
            .Remove(TotalDose)
        End With

        ' Once this line runs, the filtered list is fixed. The removals above do not affect
        ' AdditionalItemTypes itself.
        _roiVirtualMeasurementCopyItemTypes = New ReadOnlyCollection(Of ItemType)(complexVirtualMeasurementCopyItemTypesList)

    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' This sets Culture through the type name, so Culture is a Shared member of
    ''' LabelResourceManager. The change therefore applies to every LabelResourceManager in the
    ''' AppDomain, not only to the one this class holds. The first call to this method also triggers
    ''' the ItemTypes shared constructor. That means every LabelResource call for the fields above
    ''' has already been made before the new culture is assigned.
    ''' </summary>
    Public Shared Sub SetCulture(culture As CultureInfo)
        ' The culture passed in, including Nothing, is handed on unchanged, and this method adds
        ' no check of its own.
        LabelResourceManager.Culture = culture
    End Sub
#End Region

End Class
