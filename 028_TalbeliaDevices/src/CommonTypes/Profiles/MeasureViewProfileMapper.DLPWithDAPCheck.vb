' Builds the fixed "automatic" viewing profiles for device setups that combine a DLP chamber with
' DAPCheckPlus, dose diode, Multi or mA sensors, as overrides of ProfileMapper's profile hooks.
' Each method creates a ViewingProfileData under the shared automatic name and Guid and appends
' (item type, sensor, DeviceType) triples in display order. It then sets a column and row count
' and wraps the data in a new ViewingProfile. In every method the number of triples equals
' ColumnCount times RowCount, with Empty/Null triples added where the real readings fall short.
' The methods share no state beyond the inherited DeviceType and the automatic name and Guid.
Imports Obdedex.MeasurementFramework.Profiles
Imports Obdedex.MeasurementFramework.Spaces
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.Devices.AccuGold.Definitions

Namespace CommonTypes.Profiles
Partial Public Class MeasureViewProfileMapper
    Inherits ProfileMapper

#Region " Automatic "

    ''' <summary>
    ''' Nine triples in a 3 by 3 grid with no padding. Unlike the other DAPCheckPlus profiles, the
    ''' DLP readings come first and the DAP readings come second.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDLPAndDAPCheck() As ViewingProfile
        ' All eight methods use the same AutomaticProfileName and AutomaticProfileGuid, so
        ' whichever profile is built, it carries one shared automatic identity.
        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        With pData.Items
            ' Each triple pairs an item type with the sensor that supplies it, and every triple
            ' uses the inherited DeviceType as its third element.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

            ' KVAverage, Dose and HVL also come from Sensors.Multi, so this block lists all four
            ' Multi readings together after the DAP pair.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
        End With

        ' 3 columns times 3 rows gives 9, which matches the nine triples added above.
        pData.ColumnCount = 3
        pData.RowCount = 3

        ' pData is not touched after this point; the new ViewingProfile is built from it and
        ' returned.
        Return New ViewingProfile(pData)
    End Function

    ''' <summary>
    ''' Eight real readings plus one Empty triple fill the 3 by 3 grid. The DAP pair leads, followed
    ''' by Duration and the DLP pair.
    ''' </summary>
    Protected Overrides Function ProfileForDLPDDAndDAPCheck() As ViewingProfile
        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        With pData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))

            ' Dose and DoseRate here come from Sensors.DoseDiode, not Sensors.Multi as in the
            ' previous method.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' Pads the ninth slot so the 8 readings match 3 columns times 3 rows.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

        End With

        ' 3 times 3 gives 9 slots for the 8 readings plus the pad above.
        pData.ColumnCount = 3
        pData.RowCount = 3

        Return New ViewingProfile(pData)
    End Function

    ''' <summary>
    ''' Seven real readings (DAP pair, Duration, DLP pair, mA pair) plus two Empty triples fill the
    ''' 3 by 3 grid.
    ''' </summary>
    Protected Overrides Function ProfileForDLPClampAndDAPCheck() As ViewingProfile
        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        With pData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))

            ' Current and CurrentRate are the only items taken from Sensors.mA; they appear in
            ' every profile whose name includes Clamp.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' Add empty field for ClampMode
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            ' The second pad brings the count to 9: 7 readings plus 2 Empty triples equals 3 times
            ' 3.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With

        ' Changing either count here means adding or removing Empty triples so the totals still
        ' match.
        pData.ColumnCount = 3
        pData.RowCount = 3
        Return New ViewingProfile(pData)
    End Function

    ''' <summary>
    ''' The only profile in this file with no Sensors.DAPCheckPlus items. Its twelve real triples
    ''' exactly fill 3 columns by 4 rows, so it needs no Empty pad.
    ''' </summary>
    Protected Overrides Function ProfileForAmgsDLPDDAndClamp() As ViewingProfile
        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        With pData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))

            ' The DoseDiode dose pair and TotalPulseCount come before the Multi block here.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            ' Dose appears twice in this profile, once from Sensors.DoseDiode and once from
            ' Sensors.Multi; only the sensor in the triple tells the two entries apart.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' In this profile DosePermAs is read from Sensors.DoseDiode. Other profiles take it
            ' from Sensors.Multi or Sensors.IonChamber, so copying this line into another profile
            ' changes which sensor supplies the value.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))
        End With

        ' 12 triples fit 3 columns times 4 rows = 12 exactly.
        pData.ColumnCount = 3
        pData.RowCount = 4

        Return New ViewingProfile(pData)
    End Function

    ''' <summary>
    ''' Eleven readings plus one Empty triple fill a 3 by 4 grid. Both DoseDiode and Multi supply a
    ''' Dose item.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDLPDDAndDAPCheck() As ViewingProfile
        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        With pData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' The Multi block (KVAverage, Dose, HVL) follows the DoseDiode items and
            ' TotalPulseCount.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            ' Pads 11 readings up to 12 so the count matches 3 columns times 4 rows.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With

        ' Moving from 3 to 4 rows adds three slots over the 3 by 3 profiles above.
        pData.ColumnCount = 3
        pData.RowCount = 4

        Return New ViewingProfile(pData)
    End Function

    ''' <summary>
    ''' Eleven readings (DAP, Duration, DLP, Multi, mA and DosePermAs) plus one Empty triple fill a
    ''' 3 by 4 grid. This profile has no DoseDiode items.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDLPClampAndDAPCheck() As ViewingProfile
        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        With pData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))
            ' Here DosePermAs is taken from Sensors.Multi, the same sensor that supplies
            ' KVAverage, Dose and HVL just above.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.Multi, DeviceType))
            ' Brings the 11 readings up to 12, matching 3 times 4.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With

        pData.ColumnCount = 3
        pData.RowCount = 4

        Return New ViewingProfile(pData)
    End Function

    ''' <summary>
    ''' Eleven readings plus one Empty triple fill a 3 by 4 grid. DosePermAs comes from
    ''' Sensors.DoseDiode and is grouped with the other DoseDiode readings.
    ''' </summary>
    Protected Overrides Function ProfileForDLPDDClampAndDAPCheck() As ViewingProfile
        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        With pData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DosePermAs, Sensors.DoseDiode, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

            ' TotalPulseCount is listed last among the real readings here, whereas the Agms DD
            ' profiles list it right after the DoseDiode pair.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
        End With

        ' 12 triples (11 readings plus 1 pad) fit 3 columns times 4 rows.
        pData.ColumnCount = 3
        pData.RowCount = 4

        Return New ViewingProfile(pData)
    End Function

    ''' <summary>
    ''' The largest profile in this file: fourteen readings plus two Empty triples fill a 4 by 4
    ''' grid. It is the only method with four columns.
    ''' </summary>
    Protected Overrides Function ProfileForAgmsDLPDDClampAndDAPCheck() As ViewingProfile
        Dim pData As New ViewingProfileData(AutomaticProfileName, New Guid(AutomaticProfileGuid))

        With pData.Items
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProduct, Sensors.DAPCheckPlus, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseAreaProductRate, Sensors.DAPCheckPlus, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Duration, Sensors.Digitizer, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProduct, Sensors.DLPChamber, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseLengthProductRate, Sensors.DLPChamber, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.DoseDiode, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRate, Sensors.DoseDiode, DeviceType))
            ' DoseRatioDDByAgms appears only in this profile and is registered under
            ' Sensors.DoseDiode next to the other DoseDiode readings.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.DoseRatioDDByAgms, Sensors.DoseDiode, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.KVAverage, Sensors.Multi, DeviceType))
            ' As in the other Agms DD profiles, Dose is listed both here from Sensors.Multi and
            ' above from Sensors.DoseDiode.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Dose, Sensors.Multi, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.HVL, Sensors.Multi, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Current, Sensors.mA, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.CurrentRate, Sensors.mA, DeviceType))

            .Add(New MeasurementItemIdentifierTriple(ItemTypes.TotalPulseCount, Sensors.Digitizer, DeviceType))
            ' Two Empty triples pad 14 readings to 16, which is 4 columns times 4 rows.
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))
            .Add(New MeasurementItemIdentifierTriple(ItemTypes.Empty, Sensors.Null, DeviceType))

        End With

        ' Both counts are 4 here, so any added or removed reading must be offset by removing or
        ' adding an Empty triple above to keep 16 entries.
        pData.ColumnCount = 4
        pData.RowCount = 4

        Return New ViewingProfile(pData)
    End Function

#End Region

End Class
End Namespace
