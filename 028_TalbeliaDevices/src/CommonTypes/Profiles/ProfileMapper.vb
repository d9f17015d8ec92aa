Imports Obdedex.MeasurementFramework
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
  ''' <summary>
  ''' Base for device-specific mappers from measurement mode and attached sensors to a
  ''' ViewingProfile. This class fixes which sensor combinations exist, which sensor types are
  ''' ignored and which profiles serve as fallbacks. A derived class only supplies the profile
  ''' objects through the MustOverride methods below. A new combination therefore needs a
  ''' MustOverride here, an AddItem line in InitProfileMap and an override in every derived class.
  ''' </summary>
  Public MustInherit Class ProfileMapper
    Inherits MeasurementPropertiesToProfileMapper


    ' Must be overridden.

    'many profile methods..


    Protected Sub New()
      ' Without an argument the mapper is bound to the AccuGold USB device type from the AccuGold
      ' definitions. Use the other constructor for any other device type.
      Me.New(Talbelia.Devices.AccuGold.Definitions.DeviceTypes.AccuGoldUsbDevice)
    End Sub

    ''' <summary>
    ''' Passes the device type straight to the base mapper; this class keeps no field of its own for
    ''' it.
    ''' </summary>
    Protected Sub New(deviceType As DeviceType)
      ' Both constructors end at this call. The parameterless one only supplies the AccuGold USB
      ' device type before it delegates here, so a derived mapper gets the same setup either way
      ' apart from the device type.
      MyBase.New(deviceType)
    End Sub


    ''' <summary>
    ''' Builds the full lookup table: 96 keys for NonFluoroNonMammo, 96 for FluoroNonMammo and 91
    ''' for Mammo, 283 in all. Each AddItem call runs its profile override at this point, and the
    ''' table holds the object returned then. An exception from any override leaves this method, so
    ''' no table is returned. No key combines two of IonChamber, DAPChamber and DLPChamber, no key
    ''' combines DAPCheckPlus with Dynalyzer, and Light only ever appears on its own.
    ''' </summary>
    Protected Overrides Function InitProfileMap() As Dictionary(Of ModeSensorsTupel, ViewingProfile)

      ' A new dictionary with no comparer passed, so keys are compared through ModeSensorsTupel's
      ' own Equals and GetHashCode.
      Dim profiles As Dictionary(Of ModeSensorsTupel, ViewingProfile) = New Dictionary(Of ModeSensorsTupel, ViewingProfile)()

      'NOTE: Following Dictionary must be prioritized. Higher entries (non-exhaustive mapping) will supersede later entries!
      'ALWAYS add new items to TOP!

      ' Non-Fluoro
      ' Non-Fluoro-Non-Mammo
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgms, Sensors.Multi)
      ' Together with the Multi entry above, this block covers every non-empty mix of Multi, at
      ' most one of IonChamber or DAPChamber, DoseDiode and mA: 2 × 3 × 2 × 2 − 1 = 23 keys, plus
      ' Light alone and DAPCheckPlus alone, 25 in all.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsClamp, Sensors.Multi, Sensors.mA)
      ' Mammo stores ProfileForAgmsDDMammo for the same Multi and DoseDiode pair, and
      ' FluoroNonMammo stores ProfileForAgmsDDFluro, so this override feeds only this key.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDD, Sensors.Multi, Sensors.DoseDiode)
      ' Mammo's key for Multi, DoseDiode and mA calls ProfileForAgmsDDClampFluro instead, which
      ' leaves ProfileForAgmsDDClamp serving this one key.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDDClamp, Sensors.Multi, Sensors.DoseDiode, Sensors.mA)
      ' From here the chamber slot is filled with IonChamber or DAPChamber in turn. Each
      ' Multi-and-chamber mix gets one key per chamber, so the IonChamber and DAPChamber keys come
      ' in pairs.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsIC, Sensors.Multi, Sensors.IonChamber)
      ' This pairs with the IonChamber key above. Mammo calls ProfileForAgmsDAPMammo for the same
      ' two sensors.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDAP, Sensors.Multi, Sensors.DAPChamber)
      ' mA follows the chamber here, in the Multi, chamber, DoseDiode, mA slot order that most
      ' keys in this table keep.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsICClamp, Sensors.Multi, Sensors.IonChamber, Sensors.mA)
      ' Same shape as the line above, with DAPChamber in the chamber slot. FluoroNonMammo calls
      ' ProfileForAgmsDAPClampFluro for this list.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDAPClamp, Sensors.Multi, Sensors.DAPChamber, Sensors.mA)
      ' Here mA is passed before DoseDiode, while the FluoroNonMammo key for the same sensors
      ' lists DoseDiode first. SensorList keeps the order given, so how these keys compare depends
      ' on how ModeSensorsTupel compares lists. This key stores the object from the Fluro-named
      ' override, so that one override serves both modes.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsICDDClampFluro, Sensors.Multi, Sensors.IonChamber, Sensors.mA, Sensors.DoseDiode)
      ' mA is passed before DoseDiode here as well, unlike the FluoroNonMammo key for the same
      ' sensors.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAmgsDapDDAndClamp, Sensors.Multi, Sensors.DAPChamber, Sensors.mA, Sensors.DoseDiode)
      ' This three-sensor key lists DoseDiode right after the chamber, while the four-sensor keys
      ' just above put mA before DoseDiode, so the slot order is not uniform within this block.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsICDD, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode)
      ' The twelve Multi keys of this block are the 3 × 2 × 2 choices of chamber (none, IonChamber
      ' or DAPChamber), DoseDiode and mA. This key is the last of them.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDAPDD, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode)
      ' Keys without Multi start here. ProfileForDD, ProfileForIC and ProfileForDAP are also
      ' stored for the same single sensors in Mammo.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDD, Sensors.DoseDiode)
      ' IonChamber alone maps to ProfileForIC here and in Mammo, but to ProfileForICFluro in
      ' FluoroNonMammo, so a change to ProfileForIC reaches two modes.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForIC, Sensors.IonChamber)
      ' As with IonChamber, DAPChamber alone shares ProfileForDAP with Mammo only.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDAP, Sensors.DAPChamber)
      ' Without Multi, the mixes of chamber, DoseDiode and mA give 3 × 2 × 2 − 1 = 11 keys. This
      ' pair and the one after it are two of them.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForICDD, Sensors.IonChamber, Sensors.DoseDiode)
      ' DAPChamber followed by DoseDiode, the chamber-first order used by the IonChamber key
      ' above.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDAPDD, Sensors.DAPChamber, Sensors.DoseDiode)
      ' Mammo stores this override under DoseDiode, IonChamber, mA in that order. FluoroNonMammo
      ' keeps the chamber-first order but calls ProfileForICDDAndClampFluro.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForICDDAndClamp, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA)
      ' Mammo reuses ProfileForDAPDDClamp with DoseDiode moved to the front of the list.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDAPDDClamp, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.mA)
      ' Light has a key only on its own, in this mode and in FluoroNonMammo, and both keys call
      ' ProfileForLight.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForLight, Sensors.Light)
      ' DoseDiode with mA, and the two chamber-with-mA keys below, call the same overrides in
      ' Mammo with the same list order.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDDAndClamp, Sensors.DoseDiode, Sensors.mA)
      ' FluoroNonMammo calls ProfileForICAndClampFluro for this pair.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForICAndClamp, Sensors.IonChamber, Sensors.mA)
      ' FluoroNonMammo calls ProfileForDAPAndClampFluro for this pair.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDAPAndClamp, Sensors.DAPChamber, Sensors.mA)
      ' mA alone and DAPCheckPlus alone call the same two overrides in FluoroNonMammo as well.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForClamp, Sensors.mA)
      ' Light never gets a DAPCheckPlus, Dynalyzer or DLPChamber variant below, and DAPCheckPlus
      ' alone is already this key. So the next block extends only the other 23 mixes of this
      ' block.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDAPCheckPlusSensor, Sensors.DAPCheckPlus)

      ' DAPCheckPlus block: the 23 non-empty mixes of Multi, IonChamber or DAPChamber, DoseDiode
      ' and mA, each with DAPCheckPlus added as the last sensor. DAPCheckPlus alone is the last
      ' key of the block above. Mammo stores these same overrides for the same keys.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsAndDapCheck, Sensors.Multi, Sensors.DAPCheckPlus)
      ' As in every key of this block, DAPCheckPlus is the last element. Mammo stores this same
      ' override under the same list.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForICAndDapCheck, Sensors.IonChamber, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDapAndDapCheck, Sensors.DAPChamber, Sensors.DAPCheckPlus)
      ' The five single-sensor mixes (Multi, IonChamber, DAPChamber, DoseDiode, mA) come first,
      ' each paired with DAPCheckPlus.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDDAndDapCheck, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      ' mA with DAPCheckPlus. FluoroNonMammo calls ProfileForClampAndDapCheckFluro for the same
      ' list.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForClampAndDapCheck, Sensors.mA, Sensors.DAPCheckPlus)
      ' Two-sensor mixes start here: four with Multi, then five without, nine in all.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsICAndDapCheck, Sensors.Multi, Sensors.IonChamber, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDapAndDapCheck, Sensors.Multi, Sensors.DAPChamber, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDDAndDapCheck, Sensors.Multi, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsClampAndDapCheck, Sensors.Multi, Sensors.mA, Sensors.DAPCheckPlus)
      ' The five two-sensor mixes without Multi begin with this key and keep chamber, DoseDiode,
      ' mA order.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForICDDAndDapCheck, Sensors.IonChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForICClampAndDapCheck, Sensors.IonChamber, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDapDDAndDapCheck, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDapClampAndDapCheck, Sensors.DAPChamber, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDDClampAndDapCheck, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      ' Three-sensor mixes start here: five with Multi and then two without, seven in all. The 5 +
      ' 9 + 7 + 2 keys by size add up to this block's 23.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsICDDAndDapCheck, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsICClampAndDapCheck, Sensors.Multi, Sensors.IonChamber, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDapDDAndDapCheck, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDapClampAndDapCheck, Sensors.Multi, Sensors.DAPChamber, Sensors.mA, Sensors.DAPCheckPlus)
      ' The Multi, DoseDiode, mA mix has no chamber, so it is the only three-sensor mix here
      ' without IonChamber or DAPChamber.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDDClampAndDapCheck, Sensors.Multi, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      ' The two three-sensor mixes without Multi need both DoseDiode and mA, one per chamber.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForICDDClampAndDapCheck, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDapDDClampAndDapCheck, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      ' The largest mixes hold four sensors plus DAPCheckPlus, five elements in all. There is one
      ' per chamber, since a key never holds both IonChamber and DAPChamber.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsICDDClampAndDapCheck, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      ' DoseDiode comes before mA here, unlike the four-sensor DAPChamber key of the first block,
      ' which lists mA first.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDapDDClampAndDapCheck, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)

      ' Dynalyzer block: all 2 × 3 × 2 × 2 = 24 mixes of the same four slots, the empty mix
      ' included, each ending in Dynalyzer. Keys without Multi come first here.
      ' ProfileForDynalyzer and ProfileForClampAndDynalyzer are called for all three modes.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDynalyzer, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForClampAndDynalyzer, Sensors.mA, Sensors.Dynalyzer)
      ' Twelve keys without Multi run from Dynalyzer alone to the DAPChamber, DoseDiode, mA key: 3
      ' chamber choices × 2 × 2 = 12, with Dynalyzer alone as the empty mix.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDDAndDynalyzer, Sensors.DoseDiode, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDDClampAndDynalyzer, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      ' IonChamber with Dynalyzer. Mammo calls this same override, and FluoroNonMammo calls
      ' ProfileForIcAndDynalyzerFluro.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForIcAndDynalyzer, Sensors.IonChamber, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDapAndDynalyzer, Sensors.DAPChamber, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForIcClampAndDynalyzer, Sensors.IonChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDapClampAndDynalyzer, Sensors.DAPChamber, Sensors.mA, Sensors.Dynalyzer)
      ' Every Dynalyzer key lists DoseDiode before mA, including this one.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForICDDAndDynalyzer, Sensors.IonChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDapDDAndDynalyzer, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      ' Five elements with IonChamber, and the next line gives the DAPChamber twin.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForICDDClampAndDynalyzer, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDapDDClampAndDynalyzer, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      ' The twelve Multi keys start here. Their overrides are used only in this mode, because
      ' FluoroNonMammo and Mammo call suffixed overrides for the same lists.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsAndDynalyzer, Sensors.Multi, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsClampAndDynalyzer, Sensors.Multi, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDDAndDynalyzer, Sensors.Multi, Sensors.DoseDiode, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDDClampAndDynalyzer, Sensors.Multi, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsICAndDynalyzer, Sensors.Multi, Sensors.IonChamber, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDapAndDynalyzer, Sensors.Multi, Sensors.DAPChamber, Sensors.Dynalyzer)
      ' Multi, IonChamber, mA and Dynalyzer, without DoseDiode. Mammo calls
      ' ProfileForAgmsICClampAndDynalyzerMammo here.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsICClampAndDynalyzer, Sensors.Multi, Sensors.IonChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDapClampAndDynalyzer, Sensors.Multi, Sensors.DAPChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsICDDAndDynalyzer, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDapDDAndDynalyzer, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      ' Five elements, the most any key in this table holds. The DAPChamber twin follows.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsICDDClampAndDynalyzer, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDapDDClampAndDynalyzer, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)

      ' DLPChamber block: DLPChamber with any of the 2 × 2 × 2 = 8 mixes of Multi, DoseDiode and
      ' mA, each either on its own, with DAPCheckPlus or with Dynalyzer: 8 × 3 = 24 keys.
      ' DLPChamber never appears with IonChamber or DAPChamber.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDLP, Sensors.Multi, Sensors.DLPChamber)
      ' FluoroNonMammo calls ProfileForAgmsDLPClampFluro and Mammo calls
      ' ProfileForAgmsDLPClampMammo for this same list.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDLPClamp, Sensors.Multi, Sensors.DLPChamber, Sensors.mA)
      ' mA is passed before DoseDiode here, as in the matching FluoroNonMammo and Mammo keys.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAmgsDLPDDAndClamp, Sensors.Multi, Sensors.DLPChamber, Sensors.mA, Sensors.DoseDiode)
      ' DoseDiode follows DLPChamber directly here, while the four-sensor key above puts mA first.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDLPDD, Sensors.Multi, Sensors.DLPChamber, Sensors.DoseDiode)
      ' Keys without Multi start with DLPChamber alone, which shares ProfileForDLP with Mammo.
      ' FluoroNonMammo calls ProfileForDLPFluro.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDLP, Sensors.DLPChamber)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDLPDD, Sensors.DLPChamber, Sensors.DoseDiode)
      ' DoseDiode comes before mA here, the reverse of the Multi key with the same pair. Within
      ' this block the order therefore depends on whether Multi is present.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDLPDDClamp, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.mA)
      ' DLPChamber with mA. This and the three keys above are the four non-Multi mixes without an
      ' extra sensor.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDLPAndClamp, Sensors.DLPChamber, Sensors.mA)
      ' The eight DAPCheckPlus keys start here. Keys with and without Multi alternate instead of
      ' being grouped.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDLPAndDAPCheck, Sensors.DLPChamber, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDLPAndDAPCheck, Sensors.Multi, Sensors.DLPChamber, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDLPDDAndDAPCheck, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      ' DLPChamber, mA, DAPCheckPlus. Mammo stores ProfileForDLPClampAndDAPCheck for the same
      ' list.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDLPClampAndDAPCheck, Sensors.DLPChamber, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDLPDDAndDAPCheck, Sensors.Multi, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDLPClampAndDAPCheck, Sensors.Multi, Sensors.DLPChamber, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDLPDDClampAndDAPCheck, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      ' With DAPCheckPlus added, the full mix lists DoseDiode before mA, reversing the order of
      ' the same four sensors without it.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDLPDDClampAndDAPCheck, Sensors.Multi, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      ' The eight Dynalyzer keys follow: four without Multi, then four with Multi.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDLPAndDynalyzer, Sensors.DLPChamber, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDLPClampAndDynalyzer, Sensors.DLPChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDLPDDAndDynalyzer, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      ' DoseDiode before mA again, as in every key that ends in Dynalyzer.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForDLPDDClampAndDynalyzer, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      ' The last four keys of this mode hold Multi. Mammo and FluoroNonMammo call their own
      ' suffixed overrides for these lists.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDLPAndDynalyzer, Sensors.Multi, Sensors.DLPChamber, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDLPClampAndDynalyzer, Sensors.Multi, Sensors.DLPChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDLPDDAndDynalyzer, Sensors.Multi, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      ' This is a five-element key, and like the DAPCheckPlus variant above it lists DoseDiode
      ' before mA.
      AddItem(profiles, MeasurementCharacteristic.NonFluoroNonMammo, ProfileForAgmsDLPDDClampAndDynalyzer, Sensors.Multi, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)

      ' Fluoro-Non-Mammo
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsFluro, Sensors.Multi)
      ' FluoroNonMammo uses the same 96 sensor combinations as NonFluoroNonMammo, mostly with
      ' Fluro-suffixed overrides. Light, mA alone, DAPCheckPlus alone, Dynalyzer alone and mA with
      ' Dynalyzer call the same overrides as the non-fluoro keys.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsClampFluro, Sensors.Multi, Sensors.mA)
      ' The twelve Multi keys of this block all call Fluro overrides. This one and the next follow
      ' the same Multi, DoseDiode, mA order as the non-fluoro keys.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDDFluro, Sensors.Multi, Sensors.DoseDiode)
      ' ProfileForAgmsDDClampFluro is also stored for the Mammo key with these sensors in the same
      ' order, so one override serves both modes.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDDClampFluro, Sensors.Multi, Sensors.DoseDiode, Sensors.mA)
      ' FluoroNonMammo's chamber pairs with Multi come after the DoseDiode keys, unlike the
      ' non-fluoro block, which starts the pairs earlier.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsICFluro, Sensors.Multi, Sensors.IonChamber)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDAPFluro, Sensors.Multi, Sensors.DAPChamber)
      ' Multi, IonChamber, mA. The DAPChamber twin follows.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsICClampFluro, Sensors.Multi, Sensors.IonChamber, Sensors.mA)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDAPClampFluro, Sensors.Multi, Sensors.DAPChamber, Sensors.mA)
      ' Here the two Multi, chamber, DoseDiode keys come before the four-sensor keys, the reverse
      ' of their position in the non-fluoro block.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsICDDFluro, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode)
      ' Multi, DAPChamber, DoseDiode. No other mode calls ProfileForAgmsDAPDDFluro.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDAPDDFluro, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode)
      ' This key lists DoseDiode before mA and stores the same override as the NonFluoroNonMammo
      ' key that lists mA first.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsICDDClampFluro, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA)
      ' This key lists DAPChamber, DoseDiode, mA. The non-fluoro key lists mA before DoseDiode for
      ' these sensors and calls ProfileForAmgsDapDDAndClamp, so this override serves only this
      ' key.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDAPDDClampFluro, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.mA)
      ' Keys without Multi start here. DoseDiode alone calls ProfileForDDFluro, while the other
      ' two modes share ProfileForDD.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDDFluro, Sensors.DoseDiode)
      ' IonChamber alone, with an override used by this mode only.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForICFluro, Sensors.IonChamber)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDAPFluro, Sensors.DAPChamber)
      ' IonChamber with DoseDiode. Mammo has no key for this pair.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForICDDFluro, Sensors.IonChamber, Sensors.DoseDiode)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDAPDDFluro, Sensors.DAPChamber, Sensors.DoseDiode)
      ' Chamber-first order, as in the non-fluoro key. Mammo stores its IonChamber, DoseDiode, mA
      ' key with DoseDiode first.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForICDDAndClampFluro, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA)
      ' DAPChamber, DoseDiode, mA, with the same order as the IonChamber key above.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDapDDAndClampFluro, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.mA)
      ' Same override as the NonFluoroNonMammo Light key.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForLight, Sensors.Light)
      ' DoseDiode with mA. Mammo and the non-fluoro mode share ProfileForDDAndClamp for this list
      ' instead.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDDAndClampFluro, Sensors.DoseDiode, Sensors.mA)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForICAndClampFluro, Sensors.IonChamber, Sensors.mA)
      ' DAPChamber with mA closes the chamber pairs of this block.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDAPAndClampFluro, Sensors.DAPChamber, Sensors.mA)
      ' ProfileForClamp and ProfileForDAPCheckPlusSensor also serve the matching NonFluoroNonMammo
      ' keys.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForClamp, Sensors.mA)
      ' This is the 25th key of this block, matching the non-fluoro count. The two keys that call
      ' ProfileForDAPCheckPlusSensor can hold distinct objects if the override builds a new one on
      ' each call.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDAPCheckPlusSensor, Sensors.DAPCheckPlus)

      ' This mode's DAPCheckPlus block has the same 23 lists as the non-fluoro block, in the same
      ' order, and each calls a Fluro override that no other mode uses.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsAndDapCheckFluro, Sensors.Multi, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForICAndDapCheckFluro, Sensors.IonChamber, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDapAndDapCheckFluro, Sensors.DAPChamber, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDDAndDapCheckFluro, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForClampAndDapCheckFluro, Sensors.mA, Sensors.DAPCheckPlus)
      ' Two-sensor mixes start here: four with Multi, then five without.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsICAndDapCheckFluro, Sensors.Multi, Sensors.IonChamber, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDapAndDapCheckFluro, Sensors.Multi, Sensors.DAPChamber, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDDAndDapCheckFluro, Sensors.Multi, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsClampAndDapCheckFluro, Sensors.Multi, Sensors.mA, Sensors.DAPCheckPlus)
      ' IonChamber, DoseDiode, DAPCheckPlus, the first of the five two-sensor mixes without Multi.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForICDDAndDapCheckFluro, Sensors.IonChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForICClampAndDapCheckFluro, Sensors.IonChamber, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDapDDAndDapCheckFluro, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDapClampAndDapCheckFluro, Sensors.DAPChamber, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDDClampAndDapCheckFluro, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      ' Three-sensor mixes start here, five with Multi and two without.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsICDDAndDapCheckFluro, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsICClampAndDapCheckFluro, Sensors.Multi, Sensors.IonChamber, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDapDDAndDapCheckFluro, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDapClampAndDapCheckFluro, Sensors.Multi, Sensors.DAPChamber, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDDClampAndDapCheckFluro, Sensors.Multi, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      ' DoseDiode before mA before DAPCheckPlus, the fixed slot order of this block.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForICDDClampAndDapCheckFluro, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDapDDClampAndDapCheckFluro, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      ' The four-sensor mixes plus DAPCheckPlus have one key per chamber.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsICDDClampAndDapCheckFluro, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDapDDClampAndDapCheckFluro, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)

      ' The first two keys here call overrides without the Fluro suffix, shared with the other two
      ' modes. The remaining Dynalyzer keys use Fluro overrides.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDynalyzer, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForClampAndDynalyzer, Sensors.mA, Sensors.Dynalyzer)
      ' From DoseDiode with Dynalyzer on, every key calls a Fluro override that only this mode
      ' uses, which is 22 of the 24 Dynalyzer keys.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDDAndDynalyzerFluro, Sensors.DoseDiode, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDDClampAndDynalyzerFluro, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForIcAndDynalyzerFluro, Sensors.IonChamber, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDapAndDynalyzerFluro, Sensors.DAPChamber, Sensors.Dynalyzer)
      ' IonChamber, mA, Dynalyzer. Mammo and the non-fluoro mode share
      ' ProfileForIcClampAndDynalyzer for this list.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForIcClampAndDynalyzerFluro, Sensors.IonChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDapClampAndDynalyzerFluro, Sensors.DAPChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForICDDAndDynalyzerFluro, Sensors.IonChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDapDDAndDynalyzerFluro, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      ' DoseDiode before mA, as in every Dynalyzer key of every mode.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForICDDClampAndDynalyzerFluro, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDapDDClampAndDynalyzerFluro, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      ' The twelve Multi Dynalyzer keys start here, with the same lists and order as the
      ' non-fluoro block.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsAndDynalyzerFluro, Sensors.Multi, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsClampAndDynalyzerFluro, Sensors.Multi, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDDAndDynalyzerFluro, Sensors.Multi, Sensors.DoseDiode, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDDClampAndDynalyzerFluro, Sensors.Multi, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsICAndDynalyzerFluro, Sensors.Multi, Sensors.IonChamber, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDapAndDynalyzerFluro, Sensors.Multi, Sensors.DAPChamber, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsICClampAndDynalyzerFluro, Sensors.Multi, Sensors.IonChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDapClampAndDynalyzerFluro, Sensors.Multi, Sensors.DAPChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsICDDAndDynalyzerFluro, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDapDDAndDynalyzerFluro, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      ' Five elements, with IonChamber in the chamber slot. The DAPChamber twin follows.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsICDDClampAndDynalyzerFluro, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDapDDClampAndDynalyzerFluro, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)

      ' This mode's DLPChamber block has the same 24 lists as the non-fluoro block, all with Fluro
      ' overrides. None of them is shared, unlike the non-Multi DLPChamber keys the other two
      ' modes share.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDLPFluro, Sensors.Multi, Sensors.DLPChamber)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDLPClampFluro, Sensors.Multi, Sensors.DLPChamber, Sensors.mA)
      ' mA is passed before DoseDiode here.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAmgsDLPDDAndClampFluro, Sensors.Multi, Sensors.DLPChamber, Sensors.mA, Sensors.DoseDiode)
      ' Multi, DLPChamber, DoseDiode, with DoseDiode directly after the chamber.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDLPDDFluro, Sensors.Multi, Sensors.DLPChamber, Sensors.DoseDiode)
      ' DLPChamber alone starts the non-Multi keys of this block.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDLPFluro, Sensors.DLPChamber)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDLPDDFluro, Sensors.DLPChamber, Sensors.DoseDiode)
      ' DoseDiode comes before mA without Multi, while the Multi key above lists mA first, as in
      ' the other modes.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDLPDDClampFluro, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.mA)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDLPAndClampFluro, Sensors.DLPChamber, Sensors.mA)
      ' The DAPCheckPlus keys here interleave Multi and non-Multi lists in the same sequence as
      ' the non-fluoro block.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDLPAndDAPCheckFluro, Sensors.DLPChamber, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDLPAndDAPCheckFluro, Sensors.Multi, Sensors.DLPChamber, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDLPDDAndDAPCheckFluro, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDLPClampAndDAPCheckFluro, Sensors.DLPChamber, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDLPDDAndDAPCheckFluro, Sensors.Multi, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDLPClampAndDAPCheckFluro, Sensors.Multi, Sensors.DLPChamber, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDLPDDClampAndDAPCheckFluro, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      ' This five-element key lists DoseDiode before mA.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDLPDDClampAndDAPCheckFluro, Sensors.Multi, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      ' The Dynalyzer keys follow: four without Multi, then four with Multi.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDLPAndDynalyzerFluro, Sensors.DLPChamber, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDLPClampAndDynalyzerFluro, Sensors.DLPChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDLPDDAndDynalyzerFluro, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForDLPDDClampAndDynalyzerFluro, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      ' Multi, DLPChamber, Dynalyzer. Mammo calls ProfileForAgmsDLPAndDynalyzerMammo for this
      ' list.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDLPAndDynalyzerFluro, Sensors.Multi, Sensors.DLPChamber, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDLPClampAndDynalyzerFluro, Sensors.Multi, Sensors.DLPChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDLPDDAndDynalyzerFluro, Sensors.Multi, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      ' This is the last FluoroNonMammo key, with DoseDiode before mA as in every key that ends in
      ' Dynalyzer.
      AddItem(profiles, MeasurementCharacteristic.FluoroNonMammo, ProfileForAgmsDLPDDClampAndDynalyzerFluro, Sensors.Multi, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)

      ' Mammo
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsMammo, Sensors.Multi)
      ' Mammo has 91 keys. Its first block holds 20 instead of 25: it has no key for Light alone,
      ' mA alone, DAPCheckPlus alone, IonChamber with DoseDiode or DAPChamber with DoseDiode, so
      ' those combinations find no Mammo entry in this table. Mammo-suffixed overrides serve only
      ' keys with Multi, and none in the DAPCheckPlus block.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsICMammo, Sensors.Multi, Sensors.IonChamber)
      ' Mammo lists its Multi keys by chamber, DoseDiode and mA singly, then by pairs, which
      ' differs from the non-fluoro order. Each of these eleven keys, with Multi alone included,
      ' calls a Mammo override.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDAPMammo, Sensors.Multi, Sensors.DAPChamber)
      ' Multi with DoseDiode. The non-fluoro key calls ProfileForAgmsDD for this list.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDDMammo, Sensors.Multi, Sensors.DoseDiode)
      ' Multi with mA calls ProfileForAgmsClampMammo, not the non-fluoro ProfileForAgmsClamp.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsClampMammo, Sensors.Multi, Sensors.mA)
      ' Multi, IonChamber, DoseDiode, in the same chamber-first order as the non-fluoro key.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsICDDMammo, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDAPDDMammo, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode)
      ' Multi, IonChamber, mA. The DAPChamber twin follows.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsICClampMammo, Sensors.Multi, Sensors.IonChamber, Sensors.mA)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDAPClampMammo, Sensors.Multi, Sensors.DAPChamber, Sensors.mA)
      ' This key lists DoseDiode before mA, as in FluoroNonMammo, whereas the non-fluoro key for
      ' these four sensors lists mA first.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsICDDAndClampMammo, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA)
      ' Same order with DAPChamber. This key and the one above are the only four-sensor keys in
      ' Mammo's first block.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDapDDAndClampMammo, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.mA)
      ' From here the Mammo keys without Multi call the same overrides as NonFluoroNonMammo.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDD, Sensors.DoseDiode)
      ' IonChamber alone shares ProfileForIC with the non-fluoro mode.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForIC, Sensors.IonChamber)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDAP, Sensors.DAPChamber)
      ' DoseDiode with mA shares ProfileForDDAndClamp with the non-fluoro mode, with the same list
      ' order.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDDAndClamp, Sensors.DoseDiode, Sensors.mA)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForICAndClamp, Sensors.IonChamber, Sensors.mA)
      ' DAPChamber with mA. The three chamber-or-diode pairs with mA all reuse non-fluoro
      ' overrides.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDAPAndClamp, Sensors.DAPChamber, Sensors.mA)
      ' This Mammo key stores the Fluro override that FluoroNonMammo also stores for Multi,
      ' DoseDiode and mA.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDDClampFluro, Sensors.Multi, Sensors.DoseDiode, Sensors.mA)
      ' DoseDiode is listed first here and in the next key, while the NonFluoroNonMammo keys for
      ' the same sensors start with the chamber. SensorList keeps this order.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForICDDAndClamp, Sensors.DoseDiode, Sensors.IonChamber, Sensors.mA)
      ' Together with the key above, these are the only Mammo keys whose list starts with
      ' DoseDiode followed by a chamber.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDAPDDClamp, Sensors.DoseDiode, Sensors.DAPChamber, Sensors.mA)

      ' Mammo DAPCheckPlus block: the same 23 keys and the same overrides as in NonFluoroNonMammo,
      ' the Multi keys included.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsAndDapCheck, Sensors.Multi, Sensors.DAPCheckPlus)
      ' The lists and order of this block match the non-fluoro DAPCheckPlus block one for one,
      ' with the same overrides, so a change to any of these 23 overrides reaches both modes.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForICAndDapCheck, Sensors.IonChamber, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDapAndDapCheck, Sensors.DAPChamber, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDDAndDapCheck, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      ' mA with DAPCheckPlus, though Mammo has no key for mA alone.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForClampAndDapCheck, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsICAndDapCheck, Sensors.Multi, Sensors.IonChamber, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDapAndDapCheck, Sensors.Multi, Sensors.DAPChamber, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDDAndDapCheck, Sensors.Multi, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsClampAndDapCheck, Sensors.Multi, Sensors.mA, Sensors.DAPCheckPlus)
      ' IonChamber, DoseDiode, DAPCheckPlus, even though Mammo has no key for IonChamber with
      ' DoseDiode alone.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForICDDAndDapCheck, Sensors.IonChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForICClampAndDapCheck, Sensors.IonChamber, Sensors.mA, Sensors.DAPCheckPlus)
      ' DAPChamber, DoseDiode, DAPCheckPlus, even though Mammo has no key for DAPChamber with
      ' DoseDiode alone.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDapDDAndDapCheck, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDapClampAndDapCheck, Sensors.DAPChamber, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDDClampAndDapCheck, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      ' Three-sensor mixes start here, five with Multi and two without.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsICDDAndDapCheck, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsICClampAndDapCheck, Sensors.Multi, Sensors.IonChamber, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDapDDAndDapCheck, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDapClampAndDapCheck, Sensors.Multi, Sensors.DAPChamber, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDDClampAndDapCheck, Sensors.Multi, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForICDDClampAndDapCheck, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDapDDClampAndDapCheck, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      ' Five-element keys, one per chamber, close the block.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsICDDClampAndDapCheck, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDapDDClampAndDapCheck, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)

      ' Mammo Dynalyzer block: keys without Multi share the NonFluoroNonMammo overrides, and keys
      ' with Multi use Mammo ones.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDynalyzer, Sensors.Dynalyzer)
      ' Mammo's twelve non-Multi Dynalyzer keys, Dynalyzer alone included, repeat the non-fluoro
      ' lists and overrides one for one.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForClampAndDynalyzer, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDDAndDynalyzer, Sensors.DoseDiode, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDDClampAndDynalyzer, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForIcAndDynalyzer, Sensors.IonChamber, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDapAndDynalyzer, Sensors.DAPChamber, Sensors.Dynalyzer)
      ' IonChamber, mA, Dynalyzer, the override shared with the non-fluoro mode.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForIcClampAndDynalyzer, Sensors.IonChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDapClampAndDynalyzer, Sensors.DAPChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForICDDAndDynalyzer, Sensors.IonChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDapDDAndDynalyzer, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForICDDClampAndDynalyzer, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      ' This is the last non-Multi Dynalyzer key. The override for the same list in FluoroNonMammo
      ' is ProfileForDapDDClampAndDynalyzerFluro.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDapDDClampAndDynalyzer, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      ' From here each Multi Dynalyzer key calls a Mammo override that no other mode uses.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsAndDynalyzerMammo, Sensors.Multi, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsClampAndDynalyzerMammo, Sensors.Multi, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDDAndDynalyzerMammo, Sensors.Multi, Sensors.DoseDiode, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDDClampAndDynalyzerMammo, Sensors.Multi, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsICAndDynalyzerMammo, Sensors.Multi, Sensors.IonChamber, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDapAndDynalyzerMammo, Sensors.Multi, Sensors.DAPChamber, Sensors.Dynalyzer)
      ' Multi, IonChamber, mA, Dynalyzer, with mA directly after the chamber since DoseDiode is
      ' absent.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsICClampAndDynalyzerMammo, Sensors.Multi, Sensors.IonChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDapClampAndDynalyzerMammo, Sensors.Multi, Sensors.DAPChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsICDDAndDynalyzerMammo, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDapDDAndDynalyzerMammo, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      ' Five-element keys close the block, one per chamber, with DoseDiode before mA.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsICDDClampAndDynalyzerMammo, Sensors.Multi, Sensors.IonChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDapDDClampAndDynalyzerMammo, Sensors.Multi, Sensors.DAPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)

      ' Mammo DLPChamber block: the same 24 keys. Keys with Multi use Mammo overrides, and the
      ' rest use the NonFluoroNonMammo ones.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDLPMammo, Sensors.Multi, Sensors.DLPChamber)
      ' Multi, DLPChamber, mA, with a Mammo override like every Multi key of this block.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDLPClampMammo, Sensors.Multi, Sensors.DLPChamber, Sensors.mA)
      ' mA is passed before DoseDiode here.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAmgsDLPDDAndClampMammo, Sensors.Multi, Sensors.DLPChamber, Sensors.mA, Sensors.DoseDiode)
      ' Multi, DLPChamber, DoseDiode. The four-sensor key above lists mA before DoseDiode.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDLPDDMammo, Sensors.Multi, Sensors.DLPChamber, Sensors.DoseDiode)
      ' The twelve non-Multi keys of this block call the same overrides as the non-fluoro mode.
      ' They are interleaved with Multi keys that call Mammo overrides.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDLP, Sensors.DLPChamber)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDLPDD, Sensors.DLPChamber, Sensors.DoseDiode)
      ' DLPChamber, DoseDiode, mA, with DoseDiode before mA as in the other modes.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDLPDDClamp, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.mA)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDLPAndClamp, Sensors.DLPChamber, Sensors.mA)
      ' DLPChamber with DAPCheckPlus starts the eight DAPCheckPlus keys of this block.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDLPAndDAPCheck, Sensors.DLPChamber, Sensors.DAPCheckPlus)
      ' Multi with DLPChamber and DAPCheckPlus calls a Mammo override, although the Mammo
      ' DAPCheckPlus block above shares non-fluoro overrides even for its Multi keys.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDLPAndDAPCheckMammo, Sensors.Multi, Sensors.DLPChamber, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDLPDDAndDAPCheck, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDLPClampAndDAPCheck, Sensors.DLPChamber, Sensors.mA, Sensors.DAPCheckPlus)
      ' Multi, DLPChamber, DoseDiode, DAPCheckPlus, with a Mammo override.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDLPDDAndDAPCheckMammo, Sensors.Multi, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDLPClampAndDAPCheckMammo, Sensors.Multi, Sensors.DLPChamber, Sensors.mA, Sensors.DAPCheckPlus)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDLPDDClampAndDAPCheck, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      ' This five-element key lists DoseDiode before mA.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDLPDDClampAndDAPCheckMammo, Sensors.Multi, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.DAPCheckPlus)
      ' The four non-Multi Dynalyzer keys share the non-fluoro overrides.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDLPAndDynalyzer, Sensors.DLPChamber, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDLPClampAndDynalyzer, Sensors.DLPChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDLPDDAndDynalyzer, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForDLPDDClampAndDynalyzer, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)
      ' The last four keys hold Multi and call Mammo overrides.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDLPAndDynalyzerMammo, Sensors.Multi, Sensors.DLPChamber, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDLPClampAndDynalyzerMammo, Sensors.Multi, Sensors.DLPChamber, Sensors.mA, Sensors.Dynalyzer)
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDLPDDAndDynalyzerMammo, Sensors.Multi, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.Dynalyzer)
      ' This is the final key, and it lists DoseDiode before mA, as every key ending in Dynalyzer
      ' does.
      AddItem(profiles, MeasurementCharacteristic.Mammo, ProfileForAgmsDLPDDClampAndDynalyzerMammo, Sensors.Multi, Sensors.DLPChamber, Sensors.DoseDiode, Sensors.mA, Sensors.Dynalyzer)

      ' Each call to InitProfileMap builds a fresh table and calls every listed override again.
      Return profiles

    End Function

    ''' <summary>
    ''' Shared, and touches only the dictionary passed in. The profile arrives already evaluated by
    ''' the caller. Passing no sensors would give an empty SensorList; every call here passes at
    ''' least one.
    ''' </summary>
    Private Overloads Shared Sub AddItem(profiles As Dictionary(Of ModeSensorsTupel, ViewingProfile), characteristic As MeasurementCharacteristic, profile As ViewingProfile, ParamArray sensors As SensorType())
      ' ToList copies the ParamArray into a new List in the order given, so the same sensors
      ' passed in another order give a list that differs element by element.
      Dim keyCombination As ModeSensorsTupel = New ModeSensorsTupel() With {
        .SensorMode = characteristic,
        .SensorList = sensors.ToList()
      }
      ' Add, unlike the indexer, throws ArgumentException when an equal key is already present. A
      ' duplicate mode-and-sensors key therefore stops InitProfileMap instead of replacing the
      ' earlier profile. Whether two keys count as equal is decided by ModeSensorsTupel.
      profiles.Add(keyCombination, profile)
    End Sub

    ''' <summary>
    ''' The sensor types listed here appear in no key of InitProfileMap. A new list is built on each
    ''' call, so changing a returned list does not affect later calls.
    ''' </summary>
    Protected Overrides Function CreateDontCareSensors() As List(Of SensorType)

      ' Sensors.Null is a member of the AccuGold sensor definitions, not Nothing.
      Dim dontCare As List(Of SensorType) = New List(Of SensorType)() From {
        Talbelia.Devices.AccuGold.Definitions.Sensors.Digitizer,
        Talbelia.Devices.AccuGold.Definitions.Sensors.System,
        Talbelia.Devices.AccuGold.Definitions.Sensors.Null,
        Obdedex.MeasurementFramework.Types.StandardSensorTypes.EmptySensor
      }

      ' StandardSensorTypes.EmptySensor comes from the measurement framework and the other three
      ' entries from the AccuGold definitions, so the list mixes two sources of SensorType.
      Return dontCare

    End Function

#Region " Declare the many profile methods that must be overridden "

    ''' <summary>
    ''' Stored for the NonFluoroNonMammo key of Multi alone, and called again on each read of
    ''' FallbackProfile.
    ''' </summary>
    Protected MustOverride Function ProfileForAgms() As ViewingProfile

    ''' <summary>
    ''' Stored only for the FluoroNonMammo key of Multi alone. Neither fallback property calls it.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsFluro() As ViewingProfile

    ''' <summary>
    ''' Stored only for the FluoroNonMammo key Multi, DoseDiode.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDDFluro() As ViewingProfile

    ''' <summary>
    ''' Stored for FluoroNonMammo and also for the Mammo key of Multi, DoseDiode and mA.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDDClampFluro() As ViewingProfile

    ''' <summary>
    ''' Stored only for the FluoroNonMammo key Multi, mA.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsClampFluro() As ViewingProfile

    ''' <summary>
    ''' Stored only for the FluoroNonMammo key Multi, IonChamber.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICFluro() As ViewingProfile

    ''' <summary>
    ''' Stored only for the FluoroNonMammo key Multi, DAPChamber.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDAPFluro() As ViewingProfile

    ''' <summary>
    ''' Stored only for the FluoroNonMammo key Multi, IonChamber, mA.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICClampFluro() As ViewingProfile

    ''' <summary>
    ''' Stored only for the FluoroNonMammo key Multi, DAPChamber, mA.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDAPClampFluro() As ViewingProfile

    ''' <summary>
    ''' Stored only for the FluoroNonMammo key Multi, IonChamber, DoseDiode.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICDDFluro() As ViewingProfile

    ''' <summary>
    ''' Stored only for the FluoroNonMammo key Multi, DAPChamber, DoseDiode.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDAPDDFluro() As ViewingProfile

    ''' <summary>
    ''' Stored for FluoroNonMammo and also for the NonFluoroNonMammo key of Multi, IonChamber, mA
    ''' and DoseDiode.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICDDClampFluro() As ViewingProfile

    ''' <summary>
    ''' Stored only for the FluoroNonMammo key Multi, DAPChamber, DoseDiode, mA. The non-fluoro key
    ''' for these sensors calls ProfileForAmgsDapDDAndClamp instead.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDAPDDClampFluro() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro key Multi, IonChamber only. Mammo calls ProfileForAgmsICMammo for the same list.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsIC() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro key Multi, DAPChamber only. Mammo calls ProfileForAgmsDAPMammo.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDAP() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro key Multi, IonChamber, mA only.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICClamp() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro key Multi, DAPChamber, mA only.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDAPClamp() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro key Multi, IonChamber, DoseDiode only.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICDD() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro key Multi, DAPChamber, DoseDiode only.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDAPDD() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro key Multi, DoseDiode only. Mammo calls ProfileForAgmsDDMammo.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDD() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro key Multi, DoseDiode, mA only. The Mammo key for that list calls
    ''' ProfileForAgmsDDClampFluro.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDDClamp() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro key Multi, mA only. Mammo calls ProfileForAgmsClampMammo.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsClamp() As ViewingProfile

    ''' <summary>
    ''' IonChamber alone in the non-fluoro mode and in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForIC() As ViewingProfile

    ''' <summary>
    ''' DAPChamber alone in the non-fluoro mode and in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForDAP() As ViewingProfile

    ''' <summary>
    ''' This override and ProfileForDAPDD below are stored only for NonFluoroNonMammo; Mammo has no
    ''' key for these sensor pairs.
    ''' </summary>
    Protected MustOverride Function ProfileForICDD() As ViewingProfile

    Protected MustOverride Function ProfileForDAPDD() As ViewingProfile

    ''' <summary>
    ''' DoseDiode, mA in the non-fluoro mode and in Mammo, with the same order in both.
    ''' </summary>
    Protected MustOverride Function ProfileForDDAndClamp() As ViewingProfile

    ''' <summary>
    ''' IonChamber, mA in the non-fluoro mode and in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForICAndClamp() As ViewingProfile

    ''' <summary>
    ''' DAPChamber, mA in the non-fluoro mode and in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForDAPAndClamp() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo key DoseDiode, mA only.
    ''' </summary>
    Protected MustOverride Function ProfileForDDAndClampFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo key IonChamber, mA only.
    ''' </summary>
    Protected MustOverride Function ProfileForICAndClampFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo key DAPChamber, mA only.
    ''' </summary>
    Protected MustOverride Function ProfileForDAPAndClampFluro() As ViewingProfile

    ''' <summary>
    ''' The only override used for Light, stored in both non-mammo modes.
    ''' </summary>
    Protected MustOverride Function ProfileForLight() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo key IonChamber alone only.
    ''' </summary>
    Protected MustOverride Function ProfileForICFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo key DAPChamber alone only.
    ''' </summary>
    Protected MustOverride Function ProfileForDAPFluro() As ViewingProfile

    ''' <summary>
    ''' Stored twice: under DAPChamber, DoseDiode, mA in the non-fluoro mode and under DoseDiode,
    ''' DAPChamber, mA in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForDAPDDClamp() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo key DAPChamber, DoseDiode only.
    ''' </summary>
    Protected MustOverride Function ProfileForDAPDDFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo key IonChamber, DoseDiode only.
    ''' </summary>
    Protected MustOverride Function ProfileForICDDFluro() As ViewingProfile

    ''' <summary>
    ''' Stored for DoseDiode alone in NonFluoroNonMammo and in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForDD() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo key DoseDiode alone only.
    ''' </summary>
    Protected MustOverride Function ProfileForDDFluro() As ViewingProfile

    ''' <summary>
    ''' Stored for the Mammo key of Multi alone, and called again on each read of
    ''' FallbackProfileMammo.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo key Multi, DAPChamber only.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDAPMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo key Multi, IonChamber only.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo key Multi, DoseDiode only.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDDMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo key Multi, mA only.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsClampMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo key Multi, DAPChamber, DoseDiode only.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDAPDDMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo key Multi, IonChamber, DoseDiode only.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICDDMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo key Multi, DAPChamber, mA only.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDAPClampMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo key Multi, IonChamber, mA only.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICClampMammo() As ViewingProfile

    ''' <summary>
    ''' Stored for mA alone in both non-mammo modes.
    ''' </summary>
    Protected MustOverride Function ProfileForClamp() As ViewingProfile

    ''' <summary>
    ''' Stored for DAPCheckPlus alone in both non-mammo modes.
    ''' </summary>
    Protected MustOverride Function ProfileForDAPCheckPlusSensor() As ViewingProfile

    ''' <summary>
    ''' The DAPCheckPlus overrides without a suffix serve both NonFluoroNonMammo and Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list IonChamber, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForICAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list DAPChamber, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDapAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDDAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForClampAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, IonChamber, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DAPChamber, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDDAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsClampAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' This is not a DAPCheckPlus override. It is stored under IonChamber, DoseDiode, mA in the
    ''' non-fluoro mode and under DoseDiode, IonChamber, mA in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForICDDAndClamp() As ViewingProfile

    ''' <summary>
    ''' Key list IonChamber, DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForICDDAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list IonChamber, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForICClampAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list DAPChamber, DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDapDDAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list DAPChamber, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDapClampAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDDClampAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, IonChamber, DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICDDAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, IonChamber, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICClampAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' This is not a DAPCheckPlus override. It is stored only for the non-fluoro key Multi,
    ''' DAPChamber, mA, DoseDiode.
    ''' </summary>
    Protected MustOverride Function ProfileForAmgsDapDDAndClamp() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DAPChamber, DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapDDAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DAPChamber, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapClampAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDDClampAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list IonChamber, DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForICDDClampAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list DAPChamber, DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDapDDClampAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, IonChamber, DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICDDClampAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DAPChamber, DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapDDClampAndDapCheck() As ViewingProfile

    ''' <summary>
    ''' Stored only for the FluoroNonMammo key Multi, DAPCheckPlus. The Fluro DAPCheckPlus overrides
    ''' below likewise serve that mode alone.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: IonChamber, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForICAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DAPChamber, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDapAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDDAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForClampAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, IonChamber, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DAPChamber, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDDAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsClampAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' This is not a DAPCheckPlus override. It is stored only for the FluoroNonMammo key
    ''' IonChamber, DoseDiode, mA.
    ''' </summary>
    Protected MustOverride Function ProfileForICDDAndClampFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: IonChamber, DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForICDDAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: IonChamber, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForICClampAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' This is not a DAPCheckPlus override. It is stored only for the FluoroNonMammo key
    ''' DAPChamber, DoseDiode, mA.
    ''' </summary>
    Protected MustOverride Function ProfileForDapDDAndClampFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DAPChamber, DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDapDDAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DAPChamber, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDapClampAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDDClampAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, IonChamber, DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICDDAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, IonChamber, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICClampAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DAPChamber, DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapDDAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DAPChamber, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapClampAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDDClampAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: IonChamber, DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForICDDClampAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DAPChamber, DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDapDDClampAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, IonChamber, DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICDDClampAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DAPChamber, DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapDDClampAndDapCheckFluro() As ViewingProfile

    ''' <summary>
    ''' Mammo key Multi, IonChamber, DoseDiode, mA only, with DoseDiode listed before mA.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICDDAndClampMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo key Multi, DAPChamber, DoseDiode, mA only.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapDDAndClampMammo() As ViewingProfile

    ''' <summary>
    ''' Stored for Dynalyzer alone in all three modes.
    ''' </summary>
    Protected MustOverride Function ProfileForDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Stored for mA with Dynalyzer in all three modes.
    ''' </summary>
    Protected MustOverride Function ProfileForClampAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' DoseDiode, Dynalyzer in the non-fluoro mode and in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForDDAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' DoseDiode, mA, Dynalyzer in the non-fluoro mode and in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForDDClampAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' IonChamber, Dynalyzer in the non-fluoro mode and in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForIcAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' DAPChamber, Dynalyzer in the non-fluoro mode and in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForDapAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' IonChamber, mA, Dynalyzer in the non-fluoro mode and in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForIcClampAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' DAPChamber, mA, Dynalyzer in the non-fluoro mode and in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForDapClampAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' IonChamber, DoseDiode, Dynalyzer in the non-fluoro mode and in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForICDDAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' DAPChamber, DoseDiode, Dynalyzer in the non-fluoro mode and in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForDapDDAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' IonChamber, DoseDiode, mA, Dynalyzer in the non-fluoro mode and in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForICDDClampAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' DAPChamber, DoseDiode, mA, Dynalyzer in the non-fluoro mode and in Mammo.
    ''' </summary>
    Protected MustOverride Function ProfileForDapDDClampAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro key Multi, Dynalyzer only. The Multi Dynalyzer overrides without a suffix serve
    ''' that mode alone.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro only: Multi, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsClampAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro only: Multi, DoseDiode, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDDAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro only: Multi, DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDDClampAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro only: Multi, IonChamber, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro only: Multi, DAPChamber, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro only: Multi, IonChamber, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICClampAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro only: Multi, DAPChamber, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapClampAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro only: Multi, IonChamber, DoseDiode, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICDDAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro only: Multi, DAPChamber, DoseDiode, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapDDAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro only: Multi, IonChamber, DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICDDClampAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Non-fluoro only: Multi, DAPChamber, DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapDDClampAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DoseDiode, Dynalyzer. The Fluro Dynalyzer overrides below serve that
    ''' mode alone.
    ''' </summary>
    Protected MustOverride Function ProfileForDDAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForDDClampAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: IonChamber, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForIcAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DAPChamber, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForDapAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: IonChamber, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForIcClampAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DAPChamber, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForDapClampAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: IonChamber, DoseDiode, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForICDDAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DAPChamber, DoseDiode, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForDapDDAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: IonChamber, DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForICDDClampAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DAPChamber, DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForDapDDClampAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsClampAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DoseDiode, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDDAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDDClampAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, IonChamber, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DAPChamber, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, IonChamber, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICClampAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DAPChamber, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapClampAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, IonChamber, DoseDiode, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICDDAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DAPChamber, DoseDiode, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapDDAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, IonChamber, DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICDDClampAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DAPChamber, DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapDDClampAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' Mammo key Multi, Dynalyzer only. Each Mammo Dynalyzer override below serves one Mammo key
    ''' alone.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsAndDynalyzerMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsClampAndDynalyzerMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DoseDiode, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDDAndDynalyzerMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDDClampAndDynalyzerMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, IonChamber, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICAndDynalyzerMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DAPChamber, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapAndDynalyzerMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, IonChamber, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICClampAndDynalyzerMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DAPChamber, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapClampAndDynalyzerMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, IonChamber, DoseDiode, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICDDAndDynalyzerMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DAPChamber, DoseDiode, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapDDAndDynalyzerMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, IonChamber, DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsICDDClampAndDynalyzerMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DAPChamber, DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDapDDClampAndDynalyzerMammo() As ViewingProfile

    ''' <summary>
    ''' DLPChamber overrides without a suffix: those without Multi serve NonFluoroNonMammo and
    ''' Mammo, and those with Multi serve only NonFluoroNonMammo.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLP() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DLPChamber, mA.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPClamp() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DLPChamber, mA, DoseDiode, with mA before DoseDiode.
    ''' </summary>
    Protected MustOverride Function ProfileForAmgsDLPDDAndClamp() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DLPChamber, DoseDiode.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPDD() As ViewingProfile

    ''' <summary>
    ''' Key list DLPChamber alone.
    ''' </summary>
    Protected MustOverride Function ProfileForDLP() As ViewingProfile

    ''' <summary>
    ''' Key list DLPChamber, DoseDiode.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPDD() As ViewingProfile

    ''' <summary>
    ''' Key list DLPChamber, DoseDiode, mA, with DoseDiode before mA.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPDDClamp() As ViewingProfile

    ''' <summary>
    ''' Key list DLPChamber, mA.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPAndClamp() As ViewingProfile

    ''' <summary>
    ''' Key list DLPChamber, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPAndDAPCheck() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DLPChamber, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPAndDAPCheck() As ViewingProfile

    ''' <summary>
    ''' Key list DLPChamber, DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPDDAndDAPCheck() As ViewingProfile

    ''' <summary>
    ''' Key list DLPChamber, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPClampAndDAPCheck() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DLPChamber, DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPDDAndDAPCheck() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DLPChamber, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPClampAndDAPCheck() As ViewingProfile

    ''' <summary>
    ''' Key list DLPChamber, DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPDDClampAndDAPCheck() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DLPChamber, DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPDDClampAndDAPCheck() As ViewingProfile

    ''' <summary>
    ''' Key list DLPChamber, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Key list DLPChamber, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPClampAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Key list DLPChamber, DoseDiode, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPDDAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Key list DLPChamber, DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPDDClampAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DLPChamber, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DLPChamber, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPClampAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DLPChamber, DoseDiode, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPDDAndDynalyzer() As ViewingProfile

    ''' <summary>
    ''' Key list Multi, DLPChamber, DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPDDClampAndDynalyzer() As ViewingProfile

    ' FluoroNonMammo

    Protected MustOverride Function ProfileForAgmsDLPFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DLPChamber, mA.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPClampFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DLPChamber, mA, DoseDiode, with mA before DoseDiode.
    ''' </summary>
    Protected MustOverride Function ProfileForAmgsDLPDDAndClampFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DLPChamber, DoseDiode.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPDDFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DLPChamber alone.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DLPChamber, DoseDiode.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPDDFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DLPChamber, DoseDiode, mA.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPDDClampFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DLPChamber, mA.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPAndClampFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DLPChamber, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPAndDAPCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DLPChamber, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPAndDAPCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DLPChamber, DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPDDAndDAPCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DLPChamber, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPClampAndDAPCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DLPChamber, DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPDDAndDAPCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DLPChamber, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPClampAndDAPCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DLPChamber, DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPDDClampAndDAPCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DLPChamber, DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPDDClampAndDAPCheckFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DLPChamber, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DLPChamber, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPClampAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DLPChamber, DoseDiode, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPDDAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: DLPChamber, DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForDLPDDClampAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DLPChamber, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DLPChamber, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPClampAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DLPChamber, DoseDiode, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPDDAndDynalyzerFluro() As ViewingProfile

    ''' <summary>
    ''' FluoroNonMammo only: Multi, DLPChamber, DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPDDClampAndDynalyzerFluro() As ViewingProfile

    'Mammo
    Protected MustOverride Function ProfileForAgmsDLPMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DLPChamber, mA.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPClampMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DLPChamber, mA, DoseDiode, with mA before DoseDiode.
    ''' </summary>
    Protected MustOverride Function ProfileForAmgsDLPDDAndClampMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DLPChamber, DoseDiode.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPDDMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DLPChamber, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPAndDAPCheckMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DLPChamber, DoseDiode, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPDDAndDAPCheckMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DLPChamber, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPClampAndDAPCheckMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DLPChamber, DoseDiode, mA, DAPCheckPlus.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPDDClampAndDAPCheckMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DLPChamber, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPAndDynalyzerMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DLPChamber, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPClampAndDynalyzerMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DLPChamber, DoseDiode, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPDDAndDynalyzerMammo() As ViewingProfile

    ''' <summary>
    ''' Mammo only: Multi, DLPChamber, DoseDiode, mA, Dynalyzer.
    ''' </summary>
    Protected MustOverride Function ProfileForAgmsDLPDDClampAndDynalyzerMammo() As ViewingProfile

#End Region

    ''' <summary>
    ''' Calls ProfileForAgms on every read instead of taking the object stored in the table. Whether
    ''' both are the same instance depends on the override.
    ''' </summary>
    Protected Overrides ReadOnly Property FallbackProfile() As ViewingProfile
      Get
        ' ProfileForAgms also feeds the non-fluoro key for Multi alone, so this property and that
        ' key depend on one override. This class defines no FluoroNonMammo fallback, and
        ' ProfileForAgmsFluro is reached only through the table.
        Return ProfileForAgms()
      End Get
    End Property

    ''' <summary>
    ''' Calls ProfileForAgmsMammo on every read. Whether this is the object stored for the Mammo key
    ''' of Multi alone depends on the override.
    ''' </summary>
    Protected Overrides ReadOnly Property FallbackProfileMammo() As ViewingProfile
      Get
        ' ProfileForAgmsMammo is reached both here and through the Mammo key for Multi alone, so a
        ' change to that override alters both paths.
        Return ProfileForAgmsMammo()
      End Get
    End Property

  End Class

End Namespace
