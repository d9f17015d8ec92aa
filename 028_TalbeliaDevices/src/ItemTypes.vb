' Defines a fixed catalogue of ItemType values and groups them into read-only lists. Each value is
' built from a hard-coded Guid, a label looked up by resource key and, for most, a
' StandardItemTypeCategories value. All the work happens during type initialization: the shared
' field initializers create the item types in declaration order. The shared constructor then fills
' the standard sensor, common and obsolete lists, joins those three into the full list, and last
' builds the virtual-measurement copy list from the standard list plus chosen common entries.
' Callers can only read the shared fields and the five list properties, and the private list
' fields are assigned only from the shared constructor.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Types


''' <summary>
''' Holds only shared members. NotInheritable plus the private constructor mean no instance or
''' subclass can be made, so every member is reached through the type name. All shared members are
''' initialized as one unit. A failure in any field initializer or list builder, such as a malformed
''' Guid literal, surfaces as a TypeInitializationException on the first access to any member, and
''' later accesses fail the same way.
''' </summary>
Public NotInheritable Class ItemTypes

#Region "Private fields"

    ''' <summary>
    ''' resource managers, which manages the resources according the current culture
    ''' </summary>
    Private Shared ReadOnly LabelsResourceManager As New LabelResourceManager(GetType(ItemTypes))

    ''' <summary>
    ''' Holds the eleven sensor-specific entries built by CreateStandardItemTypesList. Both
    ''' CreateAllItemTypes and CreateVirtualMeasurementCopyItemTypesList read it, so it has to be
    ''' filled before either of them runs.
    ''' </summary>
    Private Shared _standardSensorItemTypes As ReadOnlyCollection(Of ItemType)

    ''' <summary>
    ''' Holds the 119 entries built by CreateCommonItemTypesList. None of them is also in the
    ''' standard or obsolete list, which keeps the combined list free of repeats.
    ''' </summary>
    Private Shared _commonItemTypes As ReadOnlyCollection(Of ItemType)

    ''' <summary>
    ''' copy only this itemtypes from a virtual device to a full (measuring) device
    ''' </summary>
    Private Shared _virtualMeasurementCopyItemTypes As ReadOnlyCollection(Of ItemType)

    ''' <summary>
    ''' Concatenation of the standard (11), common (119) and obsolete (1) lists in that order,
    ''' giving 131 entries. Every public ItemType field of this class appears in it exactly once.
    ''' </summary>
    Private Shared _allItemTypes As ReadOnlyCollection(Of ItemType)

    ''' <summary>
    ''' List of itemtypes which are not used anymore
    ''' </summary>
    Private Shared _obsoleteItemTypes As ReadOnlyCollection(Of ItemType)

#End Region

#Region "Public Fields"

    ''' <summary>
    ''' These initializers read LabelsResourceManager, which works only because that field is
    ''' declared above them. VB runs shared field initializers in textual order, so moving it below
    ''' the item types would leave it Nothing here and make type initialization fail.
    ''' </summary>
    Public Shared ReadOnly StartTime As ItemType = New ItemType(New Guid("D058EA29-4AD6-E24F-B5C8-D53BC1EEB0C7"), LabelsResourceManager.LabelResource("ItemTypeStartTime"))
    ''' <summary>
    ''' The third argument puts the type into a StandardItemTypeCategories group. The groups used in
    ''' this class are Main, Additional, Wave, Flag and SensorInfo.
    ''' </summary>
    Public Shared ReadOnly Duration As ItemType = New ItemType(New Guid("920FE570-2F99-4643-B652-5BFEF582BC82"), LabelsResourceManager.LabelResource("ItemTypeDuration"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly Dose As ItemType = New ItemType(New Guid("CDD62C5B-0E82-174C-82BF-632A3D06A4AC"), LabelsResourceManager.LabelResource("ItemTypeDose"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly TotalDose As ItemType = New ItemType(New Guid("2FE90829-779F-4210-9C3A-1DF05E579BB4"), LabelsResourceManager.LabelResource("ItemTypeTotalDose"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly TotalDosePerDose As ItemType = New ItemType(New Guid("8AFC7B31-C60A-4977-B7FF-9F85637C27A1"), LabelsResourceManager.LabelResource("ItemTypeTotalDosePerDose"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DosePerTotalDose As ItemType = New ItemType(New Guid("63DDE758-5977-4445-9054-B06C92D2070E"), LabelsResourceManager.LabelResource("ItemTypeDosePerTotalDose"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRate As ItemType = New ItemType(New Guid("D272C907-CBB0-164F-8CDE-2B9DCB3590BA"), LabelsResourceManager.LabelResource("ItemTypeDoseRate"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' The Min/Max companions of dose rate, the kV Minimum/Maximum pair and the generic
    ''' Minimum/Maximum are all Additional, as are PulseCount and KVDuration. CurrentRateMax,
    ''' CurrentRateMin and PulseAverageMax are Main.
    ''' </summary>
    Public Shared ReadOnly DoseRateMax As ItemType = New ItemType(New Guid("0BA022AE-8432-4B06-8E9D-89EC531C516D"), LabelsResourceManager.LabelResource("ItemTypeDoseRateMax"), StandardItemTypeCategories.Additional)
    Public Shared ReadOnly DoseRateMin As ItemType = New ItemType(New Guid("38C8C41B-AAC2-4E2A-893B-0CD7CD303780"), LabelsResourceManager.LabelResource("ItemTypeDoseRateMin"), StandardItemTypeCategories.Additional)
    ''' <summary>
    ''' The Wave category is not limited to the fields named ...Wave: PreMainSignalInterval,
    ''' PostMainSignalInterval and PrePulseTimeInterval use it too.
    ''' </summary>
    Public Shared ReadOnly DoseRateWave As ItemType = New ItemType(New Guid("583E2076-0D31-6241-8EFD-92D6ACDEA124"), LabelsResourceManager.LabelResource("ItemTypeDoseRateWave"), StandardItemTypeCategories.Wave)
    Public Shared ReadOnly DosePerPulse As ItemType = New ItemType(New Guid("EBE72E8B-BBA3-B545-8688-93FDA7B733A5"), LabelsResourceManager.LabelResource("ItemTypeDosePerPulse"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DosePermAs As ItemType = New ItemType(New Guid("365B34E7-8759-F54E-9C6E-0DD822414289"), LabelsResourceManager.LabelResource("ItemTypeDosePermAs"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatio As ItemType = New ItemType(New Guid("6779BA6C-CB35-1245-A428-661F49820160"), LabelsResourceManager.LabelResource("ItemTypeDoseRatio"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioKvDose As ItemType = New ItemType(New Guid("E3192D33-9D73-C843-9DC1-0F14E242A907"), LabelsResourceManager.LabelResource("ItemTypeDoseRatioKvDose"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioIonChamberDose As ItemType = New ItemType(New Guid("02FDE66B-F57E-7542-A144-0B8D824FA40D"), LabelsResourceManager.LabelResource("ItemTypeDoseRatioIonChamberDose"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioDiodeDose As ItemType = New ItemType(New Guid("893F31A2-421B-FF4D-B09C-88EDB980089B"), LabelsResourceManager.LabelResource("ItemTypeDoseRatioDiodeDose"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly LuminanceIntegral As ItemType = New ItemType(New Guid("68EA8A57-ACCF-9649-A5EC-ACBBC110D342"), LabelsResourceManager.LabelResource("ItemTypeLuminanceIntegral"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly LuminanceRate As ItemType = New ItemType(New Guid("D9BF77A2-73E5-9242-A0C4-67AEFF2EF8C1"), LabelsResourceManager.LabelResource("ItemTypeLuminanceRate"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly LuminanceWave As ItemType = New ItemType(New Guid("2A9C9A54-E97C-5943-8194-57D19353F6E4"), LabelsResourceManager.LabelResource("ItemTypeLuminanceWave"), StandardItemTypeCategories.Wave)
    Public Shared ReadOnly IlluminanceIntegral As ItemType = New ItemType(New Guid("323DEC7E-3D05-5744-8C5D-E1F646123C07"), LabelsResourceManager.LabelResource("ItemTypeIlluminanceIntegral"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly IlluminanceRate As ItemType = New ItemType(New Guid("B35AE67F-68B2-FA4D-A6F0-E15D8DF71BC2"), LabelsResourceManager.LabelResource("ItemTypeIlluminanceRate"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly IlluminanceWave As ItemType = New ItemType(New Guid("62D39489-E5FF-7043-A4AE-1176D2ACD108"), LabelsResourceManager.LabelResource("ItemTypeIlluminanceWave"), StandardItemTypeCategories.Wave)
    Public Shared ReadOnly PulseCount As ItemType = New ItemType(New Guid("DFA49ECF-2B88-4F45-9A68-3759AA396374"), LabelsResourceManager.LabelResource("ItemTypePulseCount"), StandardItemTypeCategories.Additional)
    Public Shared ReadOnly PulseRate As ItemType = New ItemType(New Guid("A4959C67-81B6-FD4D-AF76-505A5D7129AA"), LabelsResourceManager.LabelResource("ItemTypePulseRate"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PulseList As ItemType = New ItemType(New Guid("47F4DEA8-303E-1342-8F23-237FD6A0EE9E"), LabelsResourceManager.LabelResource("ItemTypePulseList"))
    Public Shared ReadOnly PulseAverageDuration As ItemType = New ItemType(New Guid("77AE3EDB-698F-C245-A3F2-D783CD23878C"), LabelsResourceManager.LabelResource("ItemTypePulseAverageDuration"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' The field name and its resource key are spelled differently. The key string alone selects
    ''' the label, so renaming the field leaves the label unchanged, while editing the key changes
    ''' which resource entry is looked up.
    ''' </summary>
    Public Shared ReadOnly PulseDutyCylce As ItemType = New ItemType(New Guid("E9CEC9F8-01C6-4DE7-AF88-BF5C9CC82AB0"), LabelsResourceManager.LabelResource("ItemTypePulseDutyCycle"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PulseRepetitionPeriod As ItemType = New ItemType(New Guid("31805327-3D14-48C6-8BAD-5609D43E24D0"), LabelsResourceManager.LabelResource("ItemTypePulseRepetitionPeriod"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PulseAverageMax As ItemType = New ItemType(New Guid("9BCD437D-945D-4B51-9057-915320AEA5B2"), LabelsResourceManager.LabelResource("ItemTypePulseAverageMax"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PulseAverage As ItemType = New ItemType(New Guid("78F2BA06-E766-4FB5-A80D-A902F74B4A07"), LabelsResourceManager.LabelResource("ItemTypePulseAverage"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVAverage As ItemType = New ItemType(New Guid("39A64BC3-C02A-1D40-A86E-601D1ACB4961"), LabelsResourceManager.LabelResource("ItemTypekVAverage"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly HVL As ItemType = New ItemType(New Guid("61A10190-7CA2-6745-B2C6-AED316F38620"), LabelsResourceManager.LabelResource("ItemTypeHVL"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly Filtration As ItemType = New ItemType(New Guid("41FC6B6D-2EB8-8D4B-BC68-570FE440871D"), LabelsResourceManager.LabelResource("ItemTypeFiltration"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVPPV As ItemType = New ItemType(New Guid("158CE6AF-E0E2-ED42-9400-552A68794F42"), LabelsResourceManager.LabelResource("ItemTypekVPPV"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVFftPeakRippleFrequency As ItemType = New ItemType(New Guid("A06BD1CC-17CB-074C-8DC0-C242A839056D"), LabelsResourceManager.LabelResource("ItemTypekVFftPeakRippleFrequency"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' Its resource key follows the KVFft naming of its neighbours rather than the field name. When
    ''' tracing its label text, search by the key, not by the field name.
    ''' </summary>
    Public Shared ReadOnly KiloVoltPeak As ItemType = New ItemType(New Guid("7ED3DD99-D3D1-D344-84EC-67F93F807AF4"), LabelsResourceManager.LabelResource("ItemTypekVFftkVp"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVFftZeroToPeakRipple As ItemType = New ItemType(New Guid("6568390B-F474-E646-87E8-33E9EC3DEE8A"), LabelsResourceManager.LabelResource("ItemTypekVFftZeroToPeakRipple"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVFftAveragekV As ItemType = New ItemType(New Guid("58FD1FAF-E495-2D45-BBE9-B7A213460DF8"), LabelsResourceManager.LabelResource("ItemTypekVFftAveragekV"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' Unlike the other KVFft values around it, this one is in the Flag category rather than Main.
    ''' </summary>
    Public Shared ReadOnly KVFftTimeCompressionFactor As ItemType = New ItemType(New Guid("BB6B17BA-E7E0-1A47-B662-59F60837E7E1"), LabelsResourceManager.LabelResource("ItemTypekVFftTimeCompressionFactor"), StandardItemTypeCategories.Flag)
    Public Shared ReadOnly KVFftPulseRepitionFrequency As ItemType = New ItemType(New Guid("34818F18-14EA-D64D-B5FA-B7D3D6A28238"), LabelsResourceManager.LabelResource("ItemTypekVFftPulseRepitionFrequency"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVFftRMSkVNoise As ItemType = New ItemType(New Guid("DD75E439-2E27-D848-816F-B389C27F1FAA"), LabelsResourceManager.LabelResource("ItemTypekVFftRMSkVNoise"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly KVWave As ItemType = New ItemType(New Guid("502BCE1F-1681-B941-8CDF-2595CE2664F7"), LabelsResourceManager.LabelResource("ItemTypekVWave"), StandardItemTypeCategories.Wave)
    Public Shared ReadOnly KVMinimum As ItemType = New ItemType(New Guid("5F5AC0B8-62E5-42E7-9EF8-4A6103B818CD"), LabelsResourceManager.LabelResource("ItemTypeKVMinimum"), StandardItemTypeCategories.Additional)
    Public Shared ReadOnly KVMaximum As ItemType = New ItemType(New Guid("1EE2001A-091F-4979-8906-A0F881DBC7E8"), LabelsResourceManager.LabelResource("ItemTypeKVMaximum"), StandardItemTypeCategories.Additional)
    Public Shared ReadOnly KVDuration As ItemType = New ItemType(New Guid("F66ED1B0-D346-4983-8860-0A32933FE2E6"), LabelsResourceManager.LabelResource("ItemTypeKVDuration"), StandardItemTypeCategories.Additional)
    Public Shared ReadOnly KVSpectrum As ItemType = New ItemType(New Guid("28995512-88EB-854F-A4D5-B187440081A6"), LabelsResourceManager.LabelResource("ItemTypekVSpectrum"))
    Public Shared ReadOnly Temperature As ItemType = New ItemType(New Guid("CD1EF0A7-F259-1A46-BF52-377792A3538F"), LabelsResourceManager.LabelResource("ItemTypeTemperature"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly TemperatureIsFromDigitizer As ItemType = New ItemType(New Guid("F6C051A5-7F3E-A142-8927-1FDA334F1DAC"), LabelsResourceManager.LabelResource("ItemTypeTemperatureIsFromDigitizer"))
    Public Shared ReadOnly TemperatureIsOutOfRange As ItemType = New ItemType(New Guid("9473B6AF-0EB9-0C43-8F3D-80AF7B8E38BC"), LabelsResourceManager.LabelResource("ItemTypeTemperatureIsOutOfRange"))
    Public Shared ReadOnly AirPressure As ItemType = New ItemType(New Guid("5683E234-48AF-9441-A5ED-531556623449"), LabelsResourceManager.LabelResource("ItemTypeAirPressure"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly AirPressureIsFromDigitizer As ItemType = New ItemType(New Guid("4C5F9375-EFCD-8048-92E1-FCFCE2BE362C"), LabelsResourceManager.LabelResource("ItemTypeAirPressureIsFromDigitizer"))
    Public Shared ReadOnly AirPressureIsOutOfRange As ItemType = New ItemType(New Guid("186C7B10-B30E-A148-819C-9E7C7DF6367B"), LabelsResourceManager.LabelResource("ItemTypeAirPressureIsOutOfRange"))
    ''' <summary>
    ''' SensorInfo entries are split across lists. Serial, CalibrationDate, Type, CalibrationLab,
    ''' CalibrationReport, SensorID and Description go to the standard sensor list. The version
    ''' entries, the calibration and correction name and Guid entries, and HideCalibrationTitle go
    ''' to the common list.
    ''' </summary>
    Public Shared ReadOnly Serial As ItemType = New ItemType(New Guid("0B79DCDA-9FE4-444A-B035-85B9E554F15C"), LabelsResourceManager.LabelResource("ItemTypeSerial"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly CalibrationDate As ItemType = New ItemType(New Guid("A6ED86B7-1FC2-964B-BD17-5329C9F59BD6"), LabelsResourceManager.LabelResource("ItemTypeCalibrationDate"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly Type As ItemType = New ItemType(New Guid("D80F0913-B6CD-D24B-94A5-3F428B37D98F"), LabelsResourceManager.LabelResource("ItemTypeType"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly ApplicationVersion As ItemType = New ItemType(New Guid("280EC938-D055-4198-96B2-98DB28E13CA5"), LabelsResourceManager.LabelResource("ItemTypeApplicationVersion"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly ApplicationInformalVersion As ItemType = New ItemType(New Guid("D635CF78-1788-4F43-B080-138D905F48B5"), LabelsResourceManager.LabelResource("ItemTypeApplicationInformalVersion"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly FirmwareVersion As ItemType = New ItemType(New Guid("C9F3D0C2-2A76-3C47-A027-87285AB0F571"), LabelsResourceManager.LabelResource("ItemTypeFirmwareVersion"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly DriverVersion As ItemType = New ItemType(New Guid("27979A0A-AC22-494D-A72E-80A338F80EFF"), LabelsResourceManager.LabelResource("ItemTypeDriverVersion"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly EngineVersion As ItemType = New ItemType(New Guid("C0B14DC7-FEF8-4DEC-9BF3-D06241C522AE"), LabelsResourceManager.LabelResource("ItemTypeEngineVersion"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly CalibrationLab As ItemType = New ItemType(New Guid("BB15308A-20B9-1544-8E28-3B2B5526BAB6"), LabelsResourceManager.LabelResource("ItemTypeCalibrationLab"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly CalibrationReport As ItemType = New ItemType(New Guid("5D78D110-AD27-8C46-8E19-7946938D6850"), LabelsResourceManager.LabelResource("ItemTypeCalibrationReport"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly SensorID As ItemType = New ItemType(New Guid("068A25AA-0F15-F047-824D-0819D3CFE515"), LabelsResourceManager.LabelResource("ItemTypeSensorID"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly Description As ItemType = New ItemType(New Guid("8E4DF451-1CD5-0B43-A7BA-B0E02FAE3999"), LabelsResourceManager.LabelResource("ItemTypeDescription"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly Voltage As ItemType = New ItemType(New Guid("4C5CF18A-AAF6-7C42-A852-99B7C934BA39"), LabelsResourceManager.LabelResource("ItemTypeVoltage"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly VoltageIntegral As ItemType = New ItemType(New Guid("3BF27488-7FAE-494C-9C7F-FF31DAA13165"), LabelsResourceManager.LabelResource("ItemTypeVoltageIntegral"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly VoltageWave As ItemType = New ItemType(New Guid("20577D25-7688-2D42-A3AE-F9BFE317247D"), LabelsResourceManager.LabelResource("ItemTypeVoltageWave"), StandardItemTypeCategories.Wave)
    Public Shared ReadOnly Current As ItemType = New ItemType(New Guid("500B087F-3F5E-814A-ACD8-6EF4FE694B6C"), LabelsResourceManager.LabelResource("ItemTypeCurrent"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CurrentRate As ItemType = New ItemType(New Guid("DEEC889B-8F80-AB43-A239-B198FBDC214A"), LabelsResourceManager.LabelResource("ItemTypeCurrentRate"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CurrentRateMax As ItemType = New ItemType(New Guid("FB20DCE1-E2FB-480A-9E84-32194FCC502C"), LabelsResourceManager.LabelResource("ItemTypeCurrentRateMax"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CurrentRateMin As ItemType = New ItemType(New Guid("735AB65B-8F6B-4793-87A6-A76046A78669"), LabelsResourceManager.LabelResource("ItemTypeCurrentRateMin"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CurrentWave As ItemType = New ItemType(New Guid("B33A8BB9-8694-FC42-9D65-0FA2DE0B11CF"), LabelsResourceManager.LabelResource("ItemTypeCurrentWave"), StandardItemTypeCategories.Wave)
    ''' <summary>
    ''' DeltaSigmaSignalBad through ErrorMessage use the two-argument ItemType constructor and pass
    ''' no category. So do StartTime, PulseList, KVSpectrum and the four
    ''' IsFromDigitizer/IsOutOfRange entries. Every other field passes a category explicitly.
    ''' </summary>
    Public Shared ReadOnly DeltaSigmaSignalBad As ItemType = New ItemType(New Guid("6C88DF96-CAE1-F748-A9D6-B771D5F57D54"), LabelsResourceManager.LabelResource("ItemTypeDeltaSigmaSignalBad"))
    Public Shared ReadOnly DeltaSigmaSignalWorse As ItemType = New ItemType(New Guid("5BF881B2-A800-8C4A-8652-C752D6B4B508"), LabelsResourceManager.LabelResource("ItemTypeDeltaSigmaSignalWorse"))
    Public Shared ReadOnly MeasurementTooShort As ItemType = New ItemType(New Guid("273E2B37-39EC-4C44-A032-F19400655A04"), LabelsResourceManager.LabelResource("ItemTypeMeasurementTooShort"))
    Public Shared ReadOnly KVFftTooManyDropOuts As ItemType = New ItemType(New Guid("E00BF4FB-DCBB-9E40-B957-BD11A3CA6CFC"), LabelsResourceManager.LabelResource("ItemTypekVFftTooManyDropOuts"))
    Public Shared ReadOnly KVFftInsufficientPoints As ItemType = New ItemType(New Guid("8E07C12C-789A-0D4E-A582-BE77FA7DEEFE"), LabelsResourceManager.LabelResource("ItemTypekVFftInsufficientPoints"))
    Public Shared ReadOnly KVIterationsReachedMaxLimit As ItemType = New ItemType(New Guid("E94BCAC0-AFBB-1142-B936-28B7B4408A39"), LabelsResourceManager.LabelResource("ItemTypekVIterationsReachedMaxLimit"))
    Public Shared ReadOnly ErrorMessage As ItemType = New ItemType(New Guid("6B042857-0F86-4BFB-BE5C-6A54E76ECDBD"), LabelsResourceManager.LabelResource("ItemTypeErrorMessage"))
    Public Shared ReadOnly UserkV As ItemType = New ItemType(New Guid("A5A727E6-16FD-0C46-A8CE-C31744CD8259"), LabelsResourceManager.LabelResource("ItemTypeUserkV"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly UsermA As ItemType = New ItemType(New Guid("451F2A68-DA03-214A-A27B-5F8A7EBD5402"), LabelsResourceManager.LabelResource("ItemTypeUsermA"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly UserDuration As ItemType = New ItemType(New Guid("0FFF4BB8-077A-A74A-AE13-A48F49CC9ABD"), LabelsResourceManager.LabelResource("ItemTypeUserDuration"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly UsermAs As ItemType = New ItemType(New Guid("8819D0D2-4E21-3C48-BE8E-0BB6E0D24778"), LabelsResourceManager.LabelResource("ItemTypeUsermAs"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly UserSDD As ItemType = New ItemType(New Guid("565A9286-A978-FD42-948C-790AF13D65A7"), LabelsResourceManager.LabelResource("ItemTypeUserSDD"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly UserLocation As ItemType = New ItemType(New Guid("0F1F1CF0-8075-514B-BC6F-7898B07AD202"), LabelsResourceManager.LabelResource("ItemTypeUserLocation"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly UserComment As ItemType = New ItemType(New Guid("EF45C027-5D95-5A46-900B-3DAC5295D8EC"), LabelsResourceManager.LabelResource("ItemTypeUserComments"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CalibrationTitle As ItemType = New ItemType(New Guid("EF429917-8775-42D3-95E2-162D4019A0F5"), LabelsResourceManager.LabelResource("ItemTypeCalibrationTitle"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly CalibrationName As ItemType = New ItemType(New Guid("E02016F5-3033-4A3E-A344-AF37B441AB82"), LabelsResourceManager.LabelResource("ItemTypeCalibrationName"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly CalibrationGuid As ItemType = New ItemType(New Guid("0C7BEF4B-CA1A-4956-BEF0-B1BEA93C01A0"), LabelsResourceManager.LabelResource("ItemTypeCalibrationGuid"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly CorrectionName As ItemType = New ItemType(New Guid("BB11E21A-3901-44DF-8AE0-D9203A3A58D9"), LabelsResourceManager.LabelResource("ItemTypeCorrectionName"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly CorrectionGuid As ItemType = New ItemType(New Guid("DB4766A9-8B88-4CB9-AD23-EA18406EE3E6"), LabelsResourceManager.LabelResource("ItemTypeCorrectionGuid"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly TubeAnode As ItemType = New ItemType(New Guid("3115CA4C-157A-4F8B-B6E6-FB0055CF58C3"), LabelsResourceManager.LabelResource("ItemTypeTubeAnode"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly TubeFilter As ItemType = New ItemType(New Guid("441B1EAB-0F1E-46C3-B147-A497887D659C"), LabelsResourceManager.LabelResource("ItemTypeTubeFilter"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly Modality As ItemType = New ItemType(New Guid("C9316C71-D074-4F32-905E-2EE7475E1604"), LabelsResourceManager.LabelResource("ItemTypeModality"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly HideCalibrationTitle As ItemType = New ItemType(New Guid("08D9A25F-2C36-41FE-B790-5C783CB87F56"), LabelsResourceManager.LabelResource("ItemTypeHideCalibrationTitle"), StandardItemTypeCategories.SensorInfo)
    Public Shared ReadOnly TriggerLevel As ItemType = New ItemType(New Guid("80F41B53-515A-4201-9307-D99C0B3AB740"), LabelsResourceManager.LabelResource("ItemTypeTriggerLevel"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' TriggerSource is still declared but is placed only in the obsolete list. It therefore
    ''' appears in AllItemTypes and ObsoleteItemTypes yet is absent from CommonItemTypes and from
    ''' the virtual copy list.
    ''' </summary>
    Public Shared ReadOnly TriggerSource As ItemType = New ItemType(New Guid("49ACDB48-0CAB-4052-8913-C8F74FDB6375"), LabelsResourceManager.LabelResource("ItemTypeTriggerSource"), StandardItemTypeCategories.Flag)
    Public Shared ReadOnly TriggerSensor As ItemType = New ItemType(New Guid("EF372879-3E95-45ED-969A-AA3221120D9D"), LabelsResourceManager.LabelResource("ItemTypeTriggerSensor"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly EndOfExposureDelay As ItemType = New ItemType(New Guid("B04D0A3C-58BD-431C-927C-AF195DE172E2"), LabelsResourceManager.LabelResource("ItemTypeEndOfExposureDelay"), StandardItemTypeCategories.Flag)
    Public Shared ReadOnly SuppressWave As ItemType = New ItemType(New Guid("8B28666A-CB78-42C3-B31B-91FEF6A0131D"), LabelsResourceManager.LabelResource("ItemTypeSuppressWave"), StandardItemTypeCategories.Flag)
    Public Shared ReadOnly WaveWarningMessage As ItemType = New ItemType(New Guid("889E02E0-10C4-4550-BEF8-BFA58776C45D"), LabelsResourceManager.LabelResource("ItemTypeWaveWarningMessage"), StandardItemTypeCategories.Flag)
    Public Shared ReadOnly DoseRateAndTimeMissingForWaveModeOff As ItemType = New ItemType(New Guid("FF574354-DC43-4B49-B8A6-A907A13A1AFD"), LabelsResourceManager.LabelResource("ItemTypedoseRateAndTimeMissingForWaveModeOff"), StandardItemTypeCategories.Flag)
    Public Shared ReadOnly FiltrationIsOutOfRange As ItemType = New ItemType(New Guid("6A038D65-357D-4F79-A483-5D765F27E903"), LabelsResourceManager.LabelResource("ItemTypeFiltrationIsOutOfRange"), StandardItemTypeCategories.Flag)
    Public Shared ReadOnly AveragekVIsOutOfRange As ItemType = New ItemType(New Guid("1BD6E7BF-1D8F-419F-8DBF-E709A36E6F3C"), LabelsResourceManager.LabelResource("ItemTypeAveragekVIsOutOfRange"), StandardItemTypeCategories.Flag)
    Public Shared ReadOnly SignalIsTooLow As ItemType = New ItemType(New Guid("95788F8B-33CF-4B38-A83E-774B6F994B43"), LabelsResourceManager.LabelResource("ItemTypeSignalIsTooLow"), StandardItemTypeCategories.Flag)
    Public Shared ReadOnly WaveBandwidthFilterHertz As ItemType = New ItemType(New Guid("4812D859-E49A-4963-B94B-EF4DBDA222CC"), LabelsResourceManager.LabelResource("ItemTypeWaveBandwidthFilterHertz"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' This Guid literal is written in lowercase. New Guid(String) parses hexadecimal digits
    ''' case-insensitively, so it yields the same value as the uppercase form.
    ''' </summary>
    Public Shared ReadOnly IsWaveModeEnabled As ItemType = New ItemType(New Guid("5fe5b89f-c3df-4875-b942-464c2e820ff6"), LabelsResourceManager.LabelResource("ItemTypeIsWaveModeEnabled"), StandardItemTypeCategories.Flag)
    Public Shared ReadOnly DoseRatioAgmsByDD As ItemType = New ItemType(New Guid("A6A9CD01-67E5-49F3-837E-63A3F309C07F"), LabelsResourceManager.LabelResource("ItemTypeDoseRatioAgmsByDD"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioAgmsByIC As ItemType = New ItemType(New Guid("07BCD00A-4438-4ADA-8440-8C2307EA226C"), LabelsResourceManager.LabelResource("ItemTypeDoseRatioAgmsByIC"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioDDByAgms As ItemType = New ItemType(New Guid("B2BA16D1-C8B1-485E-9E97-84FDCA4CEA4B"), LabelsResourceManager.LabelResource("ItemTypeDoseRatioDDByAgms"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioDDByIC As ItemType = New ItemType(New Guid("451B3CCD-69FC-4813-89D1-67FF2EC9AEAF"), LabelsResourceManager.LabelResource("ItemTypeDoseRatioDDByIC"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioICByAgms As ItemType = New ItemType(New Guid("F7C1B162-4080-4794-97ED-6736643CCE0D"), LabelsResourceManager.LabelResource("ItemTypeDoseRatioICByAgms"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly DoseRatioICByDD As ItemType = New ItemType(New Guid("3CE66424-D574-47AB-98A2-DCB4A52BDD31"), LabelsResourceManager.LabelResource("ItemTypeDoseRatioICByDD"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly MainSignalDuration As ItemType = New ItemType(New Guid("995C76EB-8E4E-410C-9CEF-8B8060310EC6"), LabelsResourceManager.LabelResource("ItemTypeMainSignalDuration"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PreMainSignalInterval As ItemType = New ItemType(New Guid("ABAB6334-0C7E-47D1-8B06-17E90CFC2C53"), LabelsResourceManager.LabelResource("ItemTypePreMainSignalInterval"), StandardItemTypeCategories.Wave)
    Public Shared ReadOnly PostMainSignalInterval As ItemType = New ItemType(New Guid("659CDFF4-1AAE-43E4-B959-27D33CB93E89"), LabelsResourceManager.LabelResource("ItemTypePostMainSignalInterval"), StandardItemTypeCategories.Wave)
    Public Shared ReadOnly PrePulseDuration As ItemType = New ItemType(New Guid("77F4DBB0-1759-4EEC-B0A0-99E2C0261C24"), LabelsResourceManager.LabelResource("ItemTypePrePulseDuration"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly TotalDuration As ItemType = New ItemType(New Guid("4DA1302C-BA69-4E25-B136-1656298E6D40"), LabelsResourceManager.LabelResource("ItemTypeTotalDuration"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PrePulseDetected As ItemType = New ItemType(New Guid("B12DD18B-2146-4B4F-88F6-0C182EC0F22E"), LabelsResourceManager.LabelResource("ItemTypePrePulseDetected"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly PrePulseTimeInterval As ItemType = New ItemType(New Guid("EBCA1AEB-0E84-4E98-A39D-464157C4579F"), LabelsResourceManager.LabelResource("ItemTypePrePulseTimeInterval"), StandardItemTypeCategories.Wave)
    Public Shared ReadOnly PrePulseDetectionEnabled As ItemType = New ItemType(New Guid("64D1615F-B633-4875-904E-05912912B679"), LabelsResourceManager.LabelResource("ItemTypePrePulseDetectionEnabled"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' Average, Minimum, Maximum and PeakAverage name no quantity. Minimum and Maximum are
    ''' Additional, while Average and PeakAverage are Main.
    ''' </summary>
    Public Shared ReadOnly Average As ItemType = New ItemType(New Guid("2C2B1AA9-23B0-42D2-BE7E-48611A38D9F2"), LabelsResourceManager.LabelResource("ItemTypeAverage"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly Minimum As ItemType = New ItemType(New Guid("1AC7C927-4645-4C33-973F-938894840D64"), LabelsResourceManager.LabelResource("ItemTypeMinimum"), StandardItemTypeCategories.Additional)
    Public Shared ReadOnly Maximum As ItemType = New ItemType(New Guid("15A22503-776D-4367-844B-2976A0D95D3B"), LabelsResourceManager.LabelResource("ItemTypeMaximum"), StandardItemTypeCategories.Additional)
    Public Shared ReadOnly PeakAverage As ItemType = New ItemType(New Guid("177D277B-78B0-4958-AFE7-2473E2162E3B"), LabelsResourceManager.LabelResource("ItemTypePeakAverage"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly BackgroundThreshold As ItemType = New ItemType(New Guid("C91050D6-8030-4F2B-8756-5AC0CD81EA71"), LabelsResourceManager.LabelResource("ItemTypeBackgroundThreshold"), StandardItemTypeCategories.Flag)
    Public Shared ReadOnly DynamicPulseThreshold As ItemType = New ItemType(New Guid("254B88BA-DC2F-4BF3-B752-87A255E267A8"), LabelsResourceManager.LabelResource("ItemTypeDynamicPulseThreshold"), StandardItemTypeCategories.Flag)
    Public Shared ReadOnly TotalPulseCount As ItemType = New ItemType(New Guid("AD04985A-8143-42EF-8F6A-A67A033F6ACF"), LabelsResourceManager.LabelResource("ItemTypeTotalPulseCount"), StandardItemTypeCategories.Main)
    Public Shared ReadOnly IsFreeRun As ItemType = New ItemType(New Guid("65715807-93AF-4A6B-8B3A-F087D7AC886B"), LabelsResourceManager.LabelResource("ItemTypeIsFreeRun"), StandardItemTypeCategories.Flag)
    ''' <summary>
    ''' Despite its name, Empty is an ordinary Main-category item type with its own Guid and is part
    ''' of the common list. It is not a Nothing or default ItemType.
    ''' </summary>
    Public Shared ReadOnly Empty As ItemType = New ItemType(New Guid("819D9CF2-5669-4967-A8FE-9B161BB80496"), LabelsResourceManager.LabelResource("ItemTypeEmpty"), StandardItemTypeCategories.Main)
    ''' <summary>
    ''' A field added here reaches AllItemTypes only if one of the Create...List methods below adds
    ''' it. At present each field is listed in exactly one of the standard, common or obsolete
    ''' lists.
    ''' </summary>
    Public Shared ReadOnly IsDynamicStopTriggerEnabled As ItemType = New ItemType(New Guid("F2A40883-B184-45DB-9283-927D0F86FCA8"), LabelsResourceManager.LabelResource("ItemTypeIsDynamicStopTriggerEnabled"), StandardItemTypeCategories.Flag)

#End Region

#Region "Public properties"

    Public Shared ReadOnly Property AllItemTypes() As ReadOnlyCollection(Of ItemType)
        Get
            ' Returns the 131-entry concatenation built by CreateAllItemTypes, with standard
            ' sensor entries first, then common, then obsolete. The same ReadOnlyCollection
            ' instance is returned on every call.
            Return _allItemTypes
        End Get
    End Property


    ''' <summary>
    ''' List of standard sensor itemtypes
    ''' </summary>
    Public Shared ReadOnly Property StandardSensorItemTypes() As ReadOnlyCollection(Of ItemType)
        Get
            ' Returns the list filled first in the shared constructor. Because the runtime
            ' completes the shared constructor before any outside access, callers never see
            ' Nothing here unless initialization failed.
            Return _standardSensorItemTypes
        End Get
    End Property

    ''' <summary>
    ''' List of itemtypes which exists in all sensors
    ''' </summary>
    Public Shared ReadOnly Property CommonItemTypes() As ReadOnlyCollection(Of ItemType)
        Get
            ' Returns the 119 entries in insertion order. The ReadOnlyCollection wraps the list
            ' built in CreateCommonItemTypesList, and no other reference to that list survives the
            ' method, so the contents cannot change.
            Return _commonItemTypes
        End Get
    End Property

    ''' <summary>
    ''' List of obsolete itemtypes
    ''' </summary>
    Public Shared ReadOnly Property ObsoleteItemTypes() As ReadOnlyCollection(Of ItemType)
        Get
            ' Contains only TriggerSource. The same entry is also the last element of
            ' AllItemTypes.
            Return _obsoleteItemTypes
        End Get
    End Property

    ''' <summary>
    ''' List of itemtypes, which are used to copy elements from a virtual device to a full (measuring) device
    ''' </summary>
    Public Shared ReadOnly Property VirtualMeasurementCopyItemTypes() As ReadOnlyCollection(Of ItemType)
        Get
            ' Returns 57 entries: the 11 standard sensor types followed by 46 chosen common types,
            ' with no repeats.
            Return _virtualMeasurementCopyItemTypes
        End Get
    End Property

#End Region


#Region "Constructors"

    ''' <summary>
    ''' Generates a <see cref="ItemTypes" /> object.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Runs once, after every shared field initializer above has created its ItemType, so each list
    ''' builder can read those fields. The call order is a dependency chain: CreateAllItemTypes
    ''' reads the three lists built before it, and the copy list reads the standard list.
    ''' </summary>
    Shared Sub New()
        ' Has to come before CreateAllItemTypes and CreateVirtualMeasurementCopyItemTypesList,
        ' since both read _standardSensorItemTypes.
        CreateStandardItemTypesList()
        CreateCommonItemTypesList()
        CreateObsoleteItemTypesList()
        ' Called only after its three source lists exist. If it ran earlier, AddRange would
        ' receive Nothing and throw ArgumentNullException, aborting type initialization.
        CreateAllItemTypes()
        ' Independent of the full list; it needs only the standard list and the item type fields.
        CreateVirtualMeasurementCopyItemTypesList()
    End Sub

#End Region


#Region "Private methods"

    ''' <summary>
    ''' Builds a one-entry list, so TriggerSource is reachable through AllItemTypes and
    ''' ObsoleteItemTypes but not through CommonItemTypes or the copy list.
    ''' </summary>
    Private Shared Sub CreateObsoleteItemTypesList()
        Dim typeList As New List(Of ItemType)
        typeList.Add(TriggerSource)
        ' ReadOnlyCollection wraps typeList rather than copying it. Because typeList is local, no
        ' caller can reach the underlying list to change it.
        _obsoleteItemTypes = New ReadOnlyCollection(Of ItemType)(typeList)
    End Sub

    ''' <summary>
    ''' Reads the public properties, which at this point simply return the private fields already
    ''' set by the earlier builders.
    ''' </summary>
    Private Shared Sub CreateAllItemTypes()
        Dim typeList As New List(Of ItemType)
        ' The order of the AddRange calls fixes the order of AllItemTypes: standard first (11),
        ' common next (119) and obsolete last (1), for 131 in total.
        typeList.AddRange(StandardSensorItemTypes)
        typeList.AddRange(CommonItemTypes)
        ' No de-duplication is done. The result stays free of repeats only because no item type
        ' sits in more than one of the three source lists.
        typeList.AddRange(ObsoleteItemTypes)
        ' Types.ItemType must be the same type as the ItemType used for _allItemTypes.
        ' ReadOnlyCollection(Of T) is invariant, so the assignment would not compile otherwise.
        _allItemTypes = New ReadOnlyCollection(Of Types.ItemType)(typeList)
    End Sub

    ''' <summary>
    ''' Lists the 119 item types that are neither sensor-specific nor obsolete. This order is the
    ''' order CommonItemTypes exposes, and the copy list draws all of its non-standard entries from
    ''' this set.
    ''' </summary>
    Private Shared Sub CreateCommonItemTypesList()
        ' Collection(Of ItemType) is used here and in the standard builder, and List elsewhere.
        ' Either works because ReadOnlyCollection accepts any IList(Of ItemType).
        Dim typeList As New Collection(Of ItemType)
        typeList.Add(ItemTypes.StartTime)
        typeList.Add(ItemTypes.Duration)
        typeList.Add(ItemTypes.Dose)
        typeList.Add(ItemTypes.TotalDose)
        typeList.Add(ItemTypes.DosePerTotalDose)
        typeList.Add(ItemTypes.TotalDosePerDose)
        typeList.Add(ItemTypes.DoseRate)
        typeList.Add(ItemTypes.DoseRateMax)
        typeList.Add(ItemTypes.DoseRateMin)
        typeList.Add(ItemTypes.DoseRateWave)
        typeList.Add(ItemTypes.DosePerPulse)
        typeList.Add(ItemTypes.DosePermAs)
        typeList.Add(ItemTypes.DoseRatio)
        typeList.Add(ItemTypes.DoseRatioKvDose)
        typeList.Add(ItemTypes.DoseRatioIonChamberDose)
        typeList.Add(ItemTypes.DoseRatioDiodeDose)
        typeList.Add(ItemTypes.LuminanceIntegral)
        typeList.Add(ItemTypes.LuminanceRate)
        typeList.Add(ItemTypes.LuminanceWave)
        typeList.Add(ItemTypes.IlluminanceIntegral)
        typeList.Add(ItemTypes.IlluminanceRate)
        typeList.Add(ItemTypes.IlluminanceWave)
        typeList.Add(ItemTypes.PulseCount)
        ' TotalPulseCount, BackgroundThreshold and DynamicPulseThreshold are declared near the end
        ' of the fields but inserted here beside PulseCount. List position therefore follows
        ' topic, not declaration order.
        typeList.Add(ItemTypes.TotalPulseCount)
        typeList.Add(ItemTypes.BackgroundThreshold)
        typeList.Add(ItemTypes.DynamicPulseThreshold)
        typeList.Add(ItemTypes.PulseRate)
        typeList.Add(ItemTypes.PulseList)
        typeList.Add(ItemTypes.PulseAverageDuration)
        typeList.Add(ItemTypes.PulseDutyCylce)
        typeList.Add(ItemTypes.PulseRepetitionPeriod)
        typeList.Add(ItemTypes.PulseAverage)
        typeList.Add(ItemTypes.PulseAverageMax)
        typeList.Add(ItemTypes.KVAverage)
        typeList.Add(ItemTypes.HVL)
        typeList.Add(ItemTypes.Filtration)
        typeList.Add(ItemTypes.KVPPV)
        typeList.Add(ItemTypes.KVFftPeakRippleFrequency)
        typeList.Add(ItemTypes.KiloVoltPeak)
        typeList.Add(ItemTypes.KVFftZeroToPeakRipple)
        typeList.Add(ItemTypes.KVFftAveragekV)
        typeList.Add(ItemTypes.KVFftTimeCompressionFactor)
        typeList.Add(ItemTypes.KVFftPulseRepitionFrequency)
        typeList.Add(ItemTypes.KVFftRMSkVNoise)
        typeList.Add(ItemTypes.KVWave)
        typeList.Add(ItemTypes.KVSpectrum)
        ' KVMinimum and KVMaximum are not added with the other kV entries. They come later, after
        ' Minimum and Maximum, so code that relies on position finds them there.
        typeList.Add(ItemTypes.KVDuration)
        typeList.Add(ItemTypes.Temperature)
        typeList.Add(ItemTypes.TemperatureIsFromDigitizer)
        typeList.Add(ItemTypes.TemperatureIsOutOfRange)
        typeList.Add(ItemTypes.AirPressure)
        typeList.Add(ItemTypes.AirPressureIsFromDigitizer)
        typeList.Add(ItemTypes.AirPressureIsOutOfRange)
        typeList.Add(ItemTypes.ApplicationVersion)
        typeList.Add(ItemTypes.ApplicationInformalVersion)
        typeList.Add(ItemTypes.FirmwareVersion)
        typeList.Add(ItemTypes.DriverVersion)
        typeList.Add(ItemTypes.EngineVersion)
        typeList.Add(ItemTypes.Voltage)
        typeList.Add(ItemTypes.VoltageIntegral)
        typeList.Add(ItemTypes.VoltageWave)
        typeList.Add(ItemTypes.Current)
        typeList.Add(ItemTypes.CurrentRate)
        typeList.Add(ItemTypes.CurrentRateMax)
        typeList.Add(ItemTypes.CurrentRateMin)
        typeList.Add(ItemTypes.CurrentWave)
        typeList.Add(ItemTypes.MeasurementTooShort)
        typeList.Add(ItemTypes.KVFftTooManyDropOuts)
        typeList.Add(ItemTypes.KVFftInsufficientPoints)
        typeList.Add(ItemTypes.KVIterationsReachedMaxLimit)
        typeList.Add(ItemTypes.ErrorMessage)
        typeList.Add(ItemTypes.UserkV)
        typeList.Add(ItemTypes.UsermA)
        typeList.Add(ItemTypes.UserDuration)
        typeList.Add(ItemTypes.UsermAs)
        typeList.Add(ItemTypes.UserSDD)
        typeList.Add(ItemTypes.UserLocation)
        typeList.Add(ItemTypes.UserComment)
        typeList.Add(ItemTypes.CalibrationTitle)
        typeList.Add(ItemTypes.CalibrationName)
        typeList.Add(ItemTypes.CalibrationGuid)
        typeList.Add(ItemTypes.CorrectionName)
        typeList.Add(ItemTypes.CorrectionGuid)
        typeList.Add(ItemTypes.TubeAnode)
        typeList.Add(ItemTypes.TubeFilter)
        typeList.Add(ItemTypes.Modality)
        typeList.Add(ItemTypes.HideCalibrationTitle)
        typeList.Add(ItemTypes.TriggerLevel)
        typeList.Add(ItemTypes.TriggerSensor)
        typeList.Add(ItemTypes.EndOfExposureDelay)
        typeList.Add(ItemTypes.DoseRateAndTimeMissingForWaveModeOff)
        typeList.Add(ItemTypes.FiltrationIsOutOfRange)
        typeList.Add(ItemTypes.SignalIsTooLow)
        typeList.Add(ItemTypes.WaveBandwidthFilterHertz)
        typeList.Add(ItemTypes.IsWaveModeEnabled)
        typeList.Add(ItemTypes.DoseRatioAgmsByDD)
        typeList.Add(ItemTypes.DoseRatioAgmsByIC)
        typeList.Add(ItemTypes.DoseRatioDDByAgms)
        typeList.Add(ItemTypes.DoseRatioDDByIC)
        typeList.Add(ItemTypes.DoseRatioICByAgms)
        typeList.Add(ItemTypes.DoseRatioICByDD)
        typeList.Add(ItemTypes.MainSignalDuration)
        typeList.Add(ItemTypes.PreMainSignalInterval)
        typeList.Add(ItemTypes.PostMainSignalInterval)
        typeList.Add(ItemTypes.PrePulseDuration)
        typeList.Add(ItemTypes.TotalDuration)
        typeList.Add(ItemTypes.PrePulseDetected)
        typeList.Add(ItemTypes.PrePulseTimeInterval)
        typeList.Add(ItemTypes.PrePulseDetectionEnabled)
        typeList.Add(ItemTypes.Average)
        typeList.Add(ItemTypes.Minimum)
        typeList.Add(ItemTypes.Maximum)
        typeList.Add(ItemTypes.KVMinimum)
        typeList.Add(ItemTypes.KVMaximum)
        typeList.Add(ItemTypes.PeakAverage)
        typeList.Add(ItemTypes.Empty)
        typeList.Add(ItemTypes.IsFreeRun)
        typeList.Add(ItemTypes.AveragekVIsOutOfRange)
        typeList.Add(ItemTypes.IsDynamicStopTriggerEnabled)

        ' Wrapping freezes the contents, because the read-only collection exposes no Add.
        ' Including another item type means adding it in this method.
        _commonItemTypes = New ReadOnlyCollection(Of ItemType)(typeList)
    End Sub

    ''' <summary>
    ''' Collects eleven entries: seven SensorInfo items, the two DeltaSigma markers, and the
    ''' SuppressWave and WaveWarningMessage flags. This list heads both AllItemTypes and the virtual
    ''' copy list.
    ''' </summary>
    Private Shared Sub CreateStandardItemTypesList()
        Dim typeList As New Collection(Of ItemType)
        typeList.Add(ItemTypes.Serial)
        typeList.Add(ItemTypes.CalibrationDate)
        typeList.Add(ItemTypes.Type)
        typeList.Add(ItemTypes.CalibrationLab)
        typeList.Add(ItemTypes.CalibrationReport)
        typeList.Add(ItemTypes.SensorID)
        typeList.Add(ItemTypes.Description)
        typeList.Add(ItemTypes.DeltaSigmaSignalBad)
        typeList.Add(ItemTypes.DeltaSigmaSignalWorse)
        ' SuppressWave and WaveWarningMessage are Flag-category types but live here, not in the
        ' common list. Through the AddRange of this list they are always part of the virtual copy
        ' list.
        typeList.Add(ItemTypes.SuppressWave)
        typeList.Add(ItemTypes.WaveWarningMessage)
        _standardSensorItemTypes = New ReadOnlyCollection(Of ItemType)(typeList)
    End Sub

    ''' <summary>
    ''' Generates all itemtypes for copy elements from a virtual device to a full (measuring) device
    ''' </summary>
    Private Shared Sub CreateVirtualMeasurementCopyItemTypesList()
        ' Starts with every standard sensor entry, then adds 46 common entries in topic groups,
        ' giving 57. Common types left out, such as Dose, DoseRate, KVAverage and the wave types,
        ' are not in this list.
        Dim typeList As New List(Of ItemType)
        ' Reads the private field directly. It is already set because CreateStandardItemTypesList
        ' runs first in the shared constructor; otherwise AddRange(Nothing) would throw.
        typeList.AddRange(_standardSensorItemTypes)

        ' The start time and the temperature and air-pressure readings are included together with
        ' their digitizer-source and out-of-range flags.
        typeList.Add(ItemTypes.StartTime)
        typeList.Add(ItemTypes.Temperature)
        typeList.Add(ItemTypes.TemperatureIsFromDigitizer)
        typeList.Add(ItemTypes.TemperatureIsOutOfRange)
        typeList.Add(ItemTypes.AirPressure)
        typeList.Add(ItemTypes.AirPressureIsFromDigitizer)
        typeList.Add(ItemTypes.AirPressureIsOutOfRange)

        typeList.Add(ItemTypes.ApplicationVersion)
        typeList.Add(ItemTypes.ApplicationInformalVersion)
        typeList.Add(ItemTypes.FirmwareVersion)
        typeList.Add(ItemTypes.DriverVersion)
        typeList.Add(ItemTypes.EngineVersion)

        ' The failure markers and ErrorMessage are included, so they are among the values copied
        ' from a virtual device.
        typeList.Add(ItemTypes.MeasurementTooShort)
        typeList.Add(ItemTypes.KVFftTooManyDropOuts)
        typeList.Add(ItemTypes.KVFftInsufficientPoints)
        typeList.Add(ItemTypes.KVIterationsReachedMaxLimit)

        typeList.Add(ItemTypes.ErrorMessage)

        ' All seven User... entries are included, matching every User field declared above.
        typeList.Add(ItemTypes.UserkV)
        typeList.Add(ItemTypes.UsermA)
        typeList.Add(ItemTypes.UserDuration)
        typeList.Add(ItemTypes.UsermAs)
        typeList.Add(ItemTypes.UserSDD)
        typeList.Add(ItemTypes.UserLocation)
        typeList.Add(ItemTypes.UserComment)

        typeList.Add(ItemTypes.CalibrationTitle)
        typeList.Add(ItemTypes.CalibrationName)
        typeList.Add(ItemTypes.CalibrationGuid)
        typeList.Add(ItemTypes.CorrectionName)
        typeList.Add(ItemTypes.CorrectionGuid)

        typeList.Add(ItemTypes.TubeAnode)
        typeList.Add(ItemTypes.TubeFilter)
        typeList.Add(ItemTypes.Modality)
        typeList.Add(ItemTypes.HideCalibrationTitle)

        ' Trigger and wave-related settings. AveragekVIsOutOfRange, IsFreeRun,
        ' PrePulseDetectionEnabled, DynamicPulseThreshold and IsDynamicStopTriggerEnabled are
        ' Flag-category too, but they are not added here and so are not copied.
        typeList.Add(ItemTypes.TriggerLevel)
        typeList.Add(ItemTypes.TriggerSensor)
        typeList.Add(ItemTypes.EndOfExposureDelay)
        typeList.Add(ItemTypes.DoseRateAndTimeMissingForWaveModeOff)
        typeList.Add(ItemTypes.FiltrationIsOutOfRange)
        typeList.Add(ItemTypes.SignalIsTooLow)
        typeList.Add(ItemTypes.WaveBandwidthFilterHertz)
        typeList.Add(ItemTypes.IsWaveModeEnabled)

        ' HVL and Filtration are copied, while KVAverage, KVPPV and the KVFft values are not. Of
        ' the dose and duration entries, only TotalDose and TotalDuration are included.
        typeList.Add(ItemTypes.HVL)
        typeList.Add(ItemTypes.Filtration)
        typeList.Add(ItemTypes.TotalDuration)
        typeList.Add(ItemTypes.TotalDose)
        typeList.Add(ItemTypes.BackgroundThreshold)

        ' No duplicates arise, because each of the 46 added types comes from the common list,
        ' which shares no entry with the standard list.
        _virtualMeasurementCopyItemTypes = New ReadOnlyCollection(Of ItemType)(typeList)
    End Sub

#End Region

End Class
