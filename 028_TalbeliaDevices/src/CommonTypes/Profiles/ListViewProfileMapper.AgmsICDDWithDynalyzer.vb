Option Explicit On
Option Strict On
Option Infer Off

Imports Obdedex.MeasurementFramework.Profiles
Imports Talbelia.Devices.AccuGold.Definitions.ItemTypes
Imports Talbelia.Devices.AccuGold.Definitions.Sensors
Imports Obdedex.MeasurementFramework.Types

Namespace CommonTypes.Profiles

    Partial Public Class ListViewProfileMapper
        Inherits ProfileMapper

        ''' <summary>
        ''' Mammo profile for the DAP clamp with a Dynalyzer. It has no IonChamber or DoseDiode
        ''' items: dose comes only from DAPChamber and Multi. It is also the only profile here with
        ''' the mA current items.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapClampAndDynalyzerMammo() As ViewingProfile
            ' Look at the expected measured values in the AG profile.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            ' The shared digitizer items are added before anything in the With block, so they
            ' always come ahead of the combination-specific entries below.
            Call AddBasicDigitizerItems(data)
            With data.Items
                ' From manuals:
                'AGMS-DAP with Clamp-On                                                            None              Main Unit 
                'Sensor and Dynalyzer combos in Manual, Exposure or Fluoro.                        Dynalyzer          Main Unit 

                .Add(New MeasurementItemIdentifierTriple(KVAverage, Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(KiloVoltPeak, Dynalyzer, DeviceType)) ' Skip kV ripple, don't think it is used much.
                .Add(New MeasurementItemIdentifierTriple(KVPPV, Dynalyzer, DeviceType))
                ' FWHM is taken from the Digitizer, not the Dynalyzer, even though it sits with
                ' the kV items. The same pairing is used in every profile here.
                .Add(New MeasurementItemIdentifierTriple(FullWidthHalfMax, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(DoseAreaProduct, DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(DoseAreaProductRate, DAPChamber, DeviceType)) ' no Null sensor needed, only one DAP rate.
                .Add(New MeasurementItemIdentifierTriple(TotalPulseCount, Sensors.Digitizer, DeviceType))

                'AGMS-DAP with Clamp-On                                                            None              Main Unit
                ' & 
                'AGMS-DAP with Catheter                                                          DAP Chamber

                ' The MultiDevice measures the Plate DMM in Auto.
                ' The ona tube device should handle these but there are problems; so,
                .Add(New MeasurementItemIdentifierTriple(KVAverage, Multi, DeviceType))
                ' In this profile Multi is the only source of plain Dose, because no IonChamber or
                ' DoseDiode entry is added.
                .Add(New MeasurementItemIdentifierTriple(Dose, Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(HVL, Multi, DeviceType))
                ' Filtration, TubeAnode and TubeFilter from Multi appear only in the two Mammo
                ' profiles.
                .Add(New MeasurementItemIdentifierTriple(Filtration, Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(TubeAnode, Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(TubeFilter, Multi, DeviceType))

                ' Which items are from CP-AUX Digital (USB) input?
                ' From Manual, 7.1, "Recording Procedure Using MagicMax", p. 41, 
                ' AGMS-DAP with Clamp-On | None | Main Unit
                ' AGMS-DAP with Catheter | DAP Chamber | 
                .Add(New MeasurementItemIdentifierTriple(Current, mA, DeviceType))
                ' Current and CurrentRate from the mA sensor are added only in this profile.
                .Add(New MeasurementItemIdentifierTriple(CurrentRate, mA, DeviceType))

                ' Not pulled from device.
                .Add(New MeasurementItemIdentifierTriple(UserComment, Null, DeviceType))
            End With

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Non-fluoro profile for the ion chamber and dose diode with a Dynalyzer. Dose and
        ''' DoseRate are listed once per sensor. The sensor is part of each triple, so the
        ''' IonChamber, DoseDiode and Multi entries for the same quantity are separate items.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICDDAndDynalyzer() As ViewingProfile
            ' Look at the expected measured values in the AG profile.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            Call AddBasicDigitizerItems(data)
            With data.Items
                ' From manual:
                'Sensor and Dynalyzer combos in Manual, Exposure or Fluoro.                        Dynalyzer          Main Unit 
                .Add(New MeasurementItemIdentifierTriple(KVAverage, Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(KiloVoltPeak, Dynalyzer, DeviceType)) ' Skip kV ripple, don't think it is used much.
                .Add(New MeasurementItemIdentifierTriple(KVPPV, Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(FullWidthHalfMax, Sensors.Digitizer, DeviceType))

                ' From manual:  Identical
                'Sensor. In Manual, Exposure or Fluoro modes,                               Ion Chamber                          No Kerma, no IC X-Ray Exposure (Old name.)

                'Sensor and Dynalyzer combos in Elec. Fluoro or Mammo.                       Digitizer                            See AccuGold IC Exposure

                'Sensor. In Manual, Exposure or Fluoro modes,                               Ion Chamber                          No Kerma, no IC X-Ray DoseRate (Old name.)

                'Sensor and Dynalyzer combos in Manual, Exposure                               Digitizer                            See AccuGold IC Dose Rate

                .Add(New MeasurementItemIdentifierTriple(Dose, IonChamber, DeviceType))

                ' DoseRate comes from IonChamber and DoseDiode only. Multi supplies Dose but no
                ' rate.
                .Add(New MeasurementItemIdentifierTriple(DoseRate, IonChamber, DeviceType))
                ' TotalPulseCount is added in every profile here. PulseRate is added only in the
                ' Fluoro variants.
                .Add(New MeasurementItemIdentifierTriple(TotalPulseCount, Sensors.Digitizer, DeviceType))

                ' From manual:  Identical
                'Sensor and Dynalyzer combos in Elec. Fluoro or Mammo                      Digitizer                            See AccuGold DoseDiode             Dose, per pulse, and pulse rate.
                .Add(New MeasurementItemIdentifierTriple(Dose, DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(DoseRate, DoseDiode, DeviceType))

                ' The MultiDevice measures the Plate DMM in Auto.
                ' The ona tube device should handle these but there are problems; so,
                .Add(New MeasurementItemIdentifierTriple(KVAverage, Multi, DeviceType))
                ' This is the third Dose entry in this profile, after IonChamber and DoseDiode.
                .Add(New MeasurementItemIdentifierTriple(Dose, Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(HVL, Multi, DeviceType))

                ' Not pulled from device.
                .Add(New MeasurementItemIdentifierTriple(UserComment, Null, DeviceType))

            End With

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Same as the non-fluoro ion chamber profile, plus per-pulse items. It adds DosePerPulse
        ''' from IonChamber, DoseDiode and Multi, and PulseRate from the Digitizer.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICDDAndDynalyzerFluro() As ViewingProfile
            ' Look at the expected measured values in the AG profile.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            Call AddBasicDigitizerItems(data)
            With data.Items
                ' From manual:
                'Sensor and Dynalyzer combos in Manual, Exposure or Fluoro.                        Dynalyzer          Main Unit 
                .Add(New MeasurementItemIdentifierTriple(KVAverage, Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(KiloVoltPeak, Dynalyzer, DeviceType)) ' Skip kV ripple, don't think it is used much.
                .Add(New MeasurementItemIdentifierTriple(KVPPV, Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(FullWidthHalfMax, Sensors.Digitizer, DeviceType))

                ' From manual:  Identical
                'Sensor. In Manual, Exposure or Fluoro modes,                               Ion Chamber                          No Kerma, no IC X-Ray Exposure.  (Old name.)

                'Sensor and Dynalyzer combos in Elec. Fluoro or Mammo.                          Digitizer                          See AccuGold IC Exposure

                'Sensor. In Manual, Exposure or Fluoro modes,                                  Ion Chamber                          No Kerma, no IC X-Ray DoseRate (Old name.)

                'Sensor and Dynalyzer combos in Manual, Exposure     or Fluoro.                             Digitizer                        See AccuGold IC Dose Rate

                'Sensor and Dynalyzer combos in Manual, Exposure     or Fluoro                              Digitizer                        See AccuGold IC

                .Add(New MeasurementItemIdentifierTriple(Dose, IonChamber, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(DoseRate, IonChamber, DeviceType))

                ' DosePerPulse is added only in the Fluoro profiles.
                .Add(New MeasurementItemIdentifierTriple(DosePerPulse, IonChamber, DeviceType))

                ' PulseRate from the Digitizer is the only pulse-rate source. It is paired with
                ' TotalPulseCount in both Fluoro profiles.
                .Add(New MeasurementItemIdentifierTriple(PulseRate, Sensors.Digitizer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(TotalPulseCount, Sensors.Digitizer, DeviceType))

                ' From manual:  Identical                        Digitizer                           See AccuGold DoseDiode              Dose, per pulse, and pulse rate.
                .Add(New MeasurementItemIdentifierTriple(Dose, DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(DoseRate, DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(DosePerPulse, DoseDiode, DeviceType))

                ' If fluoro measures.
                .Add(New MeasurementItemIdentifierTriple(KVAverage, Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(Dose, Multi, DeviceType))
                ' Multi supplies Dose and DosePerPulse here but no DoseRate, matching the other
                ' profiles that use Multi.
                .Add(New MeasurementItemIdentifierTriple(DosePerPulse, Multi, DeviceType))


                ' The MultiDevice measures the Plate DMM in Auto.
                ' The ona tube device should handle these but there are problems; so,
                .Add(New MeasurementItemIdentifierTriple(HVL, Multi, DeviceType))

                ' Not pulled from device.
                .Add(New MeasurementItemIdentifierTriple(UserComment, Null, DeviceType))
            End With

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Same items as the non-fluoro ion chamber profile, plus Multi tube data (Filtration,
        ''' TubeAnode, TubeFilter). This tube data is shared with the DAP clamp Mammo profile.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsICDDAndDynalyzerMammo() As ViewingProfile
            ' Look at the expected measured values in the AG profile.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            Call AddBasicDigitizerItems(data)
            With data.Items
                ' From manual:
                'Sensor and Dynalyzer combos in Manual, Exposure or Fluoro.                        Dynalyzer          Main Unit 
                .Add(New MeasurementItemIdentifierTriple(KVAverage, Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(KiloVoltPeak, Dynalyzer, DeviceType)) ' Skip kV ripple, don't think it is used much.
                .Add(New MeasurementItemIdentifierTriple(KVPPV, Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(FullWidthHalfMax, Sensors.Digitizer, DeviceType))

                ' From manual:  Identical
                'Sensor. In Manual, Exposure or Fluoro modes,                               Ion Chamber                          No Kerma, no IC X-Ray Exposure.  (Old name.)

                'Sensor and Dynalyzer combos in Elec. Fluoro or Mammo.                          Digitizer                          See AccuGold IC Exposure

                'Sensor. In Manual, Exposure or Fluoro modes,                                  Ion Chamber                          No Kerma, no IC X-Ray DoseRate (Old name.)

                'Sensor and Dynalyzer combos in Manual, Exposure     or Fluoro.                             Digitizer                        See AccuGold IC Dose Rate

                'Sensor and Dynalyzer combos in Manual, Exposure     or Fluoro                              Digitizer                        See AccuGold IC

                .Add(New MeasurementItemIdentifierTriple(Dose, IonChamber, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(DoseRate, IonChamber, DeviceType))

                ' No PulseRate or DosePerPulse is added here, so only the total pulse count is
                ' shown for this mode.
                .Add(New MeasurementItemIdentifierTriple(TotalPulseCount, Sensors.Digitizer, DeviceType))

                ' From manual:  Identical                        Digitizer                           See AccuGold DoseDiode              Dose, per pulse, and pulse rate.
                .Add(New MeasurementItemIdentifierTriple(Dose, DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(DoseRate, DoseDiode, DeviceType))

                ' The MultiDevice measures the Plate DMM in Auto.
                ' The ona tube device should handle these but there are problems; so,
                .Add(New MeasurementItemIdentifierTriple(KVAverage, Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(Dose, Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(HVL, Multi, DeviceType))

                ' Tube data is listed only in the Mammo profiles. Adding it elsewhere would make
                ' those list views differ from the other non-fluoro profiles.
                .Add(New MeasurementItemIdentifierTriple(Filtration, Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(TubeAnode, Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(TubeFilter, Multi, DeviceType))

                ' Not pulled from device.
                .Add(New MeasurementItemIdentifierTriple(UserComment, Null, DeviceType))
            End With

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Non-fluoro profile for the DAP chamber and dose diode with a Dynalyzer. Dose comes from
        ''' DoseDiode and Multi, with DAP from DAPChamber. No IonChamber items are added.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapDDAndDynalyzer() As ViewingProfile
            ' Look at the expected measured values in the AG profile.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            Call AddBasicDigitizerItems(data)
            With data.Items
                ' From manual:
                'AGMS-DAP with Clamp-On                                                            None              Main Unit 
                'AGMS-DAP with Catheter                                                          DAP Chamber                         

                'Sensor and Dynalyzer combos in Manual, Exposure or Fluoro.                        Dynalyzer          Main Unit 
                .Add(New MeasurementItemIdentifierTriple(KVAverage, Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(KiloVoltPeak, Dynalyzer, DeviceType)) ' Skip kV ripple, don't think it is used much.
                .Add(New MeasurementItemIdentifierTriple(KVPPV, Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(FullWidthHalfMax, Sensors.Digitizer, DeviceType))

                ' DoseAreaProduct and its rate come only from DAPChamber. No other sensor in this
                ' class supplies DAP items.
                .Add(New MeasurementItemIdentifierTriple(DoseAreaProduct, DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(DoseAreaProductRate, DAPChamber, DeviceType)) ' no Null sensor needed, only one DAP rate.
                .Add(New MeasurementItemIdentifierTriple(TotalPulseCount, Sensors.Digitizer, DeviceType))

                'From manual:  Identical
                'Known DD and Dynalyzer - all modes                                 Digitizer            Dose, per pulse, and pulse rate.
                .Add(New MeasurementItemIdentifierTriple(Dose, DoseDiode, DeviceType))
                ' DoseRate comes only from DoseDiode here, because Multi adds Dose without a rate.
                .Add(New MeasurementItemIdentifierTriple(DoseRate, DoseDiode, DeviceType))

                ' The MultiDevice measures the Plate DMM in Auto.
                ' The ona tube device should handle these but there are problems; so,
                .Add(New MeasurementItemIdentifierTriple(KVAverage, Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(Dose, Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(HVL, Multi, DeviceType))

                ' Not pulled from device.
                .Add(New MeasurementItemIdentifierTriple(UserComment, Null, DeviceType))
            End With

            Return New ViewingProfile(data)
        End Function

        ''' <summary>
        ''' Fluoro variant of the DAP and dose diode profile. It adds DoseAreaProductPerPulse,
        ''' PulseRate, and DosePerPulse from DoseDiode and Multi.
        ''' </summary>
        Protected Overrides Function ProfileForAgmsDapDDAndDynalyzerFluro() As ViewingProfile
            ' Look at the expected measured values in the AG profile.
            Dim data As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

            Call AddBasicDigitizerItems(data)
            With data.Items
                ' From manual:
                'AGMS-DAP with Clamp-On                                                            None              Main Unit 
                'AGMS-DAP with Catheter                                                          DAP Chamber                         

                'Sensor and Dynalyzer combos in Manual, Exposure or Fluoro.                        Dynalyzer          Main Unit 
                .Add(New MeasurementItemIdentifierTriple(KVAverage, Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(KiloVoltPeak, Dynalyzer, DeviceType)) ' Skip kV ripple, don't think it is used much.
                .Add(New MeasurementItemIdentifierTriple(KVPPV, Dynalyzer, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(FullWidthHalfMax, Sensors.Digitizer, DeviceType))


                .Add(New MeasurementItemIdentifierTriple(DoseAreaProduct, DAPChamber, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(DoseAreaProductRate, DAPChamber, DeviceType))
                ' DoseAreaProductPerPulse is added only in this profile, the one DAP profile built
                ' for fluoro.
                .Add(New MeasurementItemIdentifierTriple(DoseAreaProductPerPulse, DAPChamber, DeviceType))

                'From manual:  Identical
                .Add(New MeasurementItemIdentifierTriple(PulseRate, Sensors.Digitizer, DeviceType))
                ' The pulse items come from the Digitizer, while the per-pulse dose items come
                ' from DAPChamber, DoseDiode and Multi.
                .Add(New MeasurementItemIdentifierTriple(TotalPulseCount, Sensors.Digitizer, DeviceType))

                .Add(New MeasurementItemIdentifierTriple(Dose, DoseDiode, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(DoseRate, DoseDiode, DeviceType))
                ' DosePerPulse is listed for both DoseDiode and Multi. Because the sensor differs,
                ' these stay two separate items.
                .Add(New MeasurementItemIdentifierTriple(DosePerPulse, DoseDiode, DeviceType))

                ' Auto measurement FluoroPulseMode, either Normal or Overriding.
                .Add(New MeasurementItemIdentifierTriple(KVAverage, Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(Dose, Multi, DeviceType))
                .Add(New MeasurementItemIdentifierTriple(DosePerPulse, Multi, DeviceType))
                ' HVL from Multi is present in every profile here, whatever the sensor combination
                ' or mode.
                .Add(New MeasurementItemIdentifierTriple(HVL, Multi, DeviceType))

                ' Not pulled from device.
                .Add(New MeasurementItemIdentifierTriple(UserComment, Null, DeviceType))
            End With

            Return New ViewingProfile(data)
        End Function

    End Class

End Namespace
