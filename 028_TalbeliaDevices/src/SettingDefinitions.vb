' Publishes seven trigger settings items, one for the digitizer and one for each sensor kind, each
' pairing a SettingsIdentifier with a default XML element. The shared constructor runs three steps
' in an order that matters. Identifiers come first, because the items are built from them. The
' items come next, and the read-only list comes last, since it would otherwise be filled with
' Nothing. Consumers read the list through Settings, or a single identifier through its Id
' property.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Settings
Imports System.Xml.Linq

Public NotInheritable Class SettingDefinitions

    ''' <summary>
    ''' The seven items are written only by CreateSettings and read only by CreateSettingsList; they
    ''' are not exposed one by one.
    ''' </summary>
    Private Shared _digitizer As XSettingsItem
    Private Shared _ionChamber As XSettingsItem
    Private Shared _doseDiode As XSettingsItem
    Private Shared _multi As XSettingsItem
    Private Shared _mA As XSettingsItem
    Private Shared _luminance As XSettingsItem
    Private Shared _illuminance As XSettingsItem


    ''' <summary>
    ''' These identifiers are exposed through the Id properties below; each one is the key of the
    ''' matching item in Settings.
    ''' </summary>
    Private Shared _digitizerId As SettingsIdentifier
    Private Shared _ionChamberId As SettingsIdentifier
    Private Shared _doseDiodeId As SettingsIdentifier
    Private Shared _multiId As SettingsIdentifier
    Private Shared _mAId As SettingsIdentifier
    Private Shared _luminanceId As SettingsIdentifier
    Private Shared _illuminanceId As SettingsIdentifier

    Private Shared _settings As ReadOnlyCollection(Of XSettingsItem)

    Public Shared ReadOnly Property Settings() As ReadOnlyCollection(Of XSettingsItem)
        Get
            Return _settings
        End Get
    End Property

    Public Shared ReadOnly Property DigitizerId() As SettingsIdentifier
        Get
            Return _digitizerId
        End Get
    End Property

    Public Shared ReadOnly Property IonChamberId() As SettingsIdentifier
        Get
            Return _ionChamberId
        End Get
    End Property

    Public Shared ReadOnly Property DoseDiodeId() As SettingsIdentifier
        Get
            Return _doseDiodeId
        End Get
    End Property

    Public Shared ReadOnly Property MultiId() As SettingsIdentifier
        Get
            Return _multiId
        End Get
    End Property

    Public Shared ReadOnly Property MAId() As SettingsIdentifier
        Get
            Return _mAId
        End Get
    End Property

    Public Shared ReadOnly Property LuminanceId() As SettingsIdentifier
        Get
            Return _luminanceId
        End Get
    End Property

    Public Shared ReadOnly Property IlluminanceId() As SettingsIdentifier
        Get
            Return _illuminanceId
        End Get
    End Property

    Shared Sub New()
        CreateIds()
        CreateSettings()
        CreateSettingsList()
    End Sub

    ''' <summary>
    ''' All seven identifiers share one Guid and differ only in their name string.
    ''' </summary>
    Private Shared Sub CreateIds()
        _digitizerId = New SettingsIdentifier("Digitizer", New Guid("DC924EF0-42B6-4925-9820-9A40B1BBB271"))
        _ionChamberId = New SettingsIdentifier("IonChamberTrigger", New Guid("DC924EF0-42B6-4925-9820-9A40B1BBB271"))
        _doseDiodeId = New SettingsIdentifier("DoseDiodeTrigger", New Guid("DC924EF0-42B6-4925-9820-9A40B1BBB271"))
        _multiId = New SettingsIdentifier("MultiTrigger", New Guid("DC924EF0-42B6-4925-9820-9A40B1BBB271"))
        _mAId = New SettingsIdentifier("mATrigger", New Guid("DC924EF0-42B6-4925-9820-9A40B1BBB271"))
        _luminanceId = New SettingsIdentifier("LuminanceTrigger", New Guid("DC924EF0-42B6-4925-9820-9A40B1BBB271"))
        _illuminanceId = New SettingsIdentifier("IlluminanceTrigger", New Guid("DC924EF0-42B6-4925-9820-9A40B1BBB271"))
    End Sub

    Private Shared Sub CreateSettings()
        ' Builds the default Trigger element, with enabled set to false and threshold set to Low.
        Dim element = New XElement(XName.Get("Trigger"))
        element.Add(New XAttribute(XName.Get("enabled"), "false"))
        element.Add(New XAttribute(XName.Get("threshold"), "Low"))
        ' xml is the same object as element, so all seven items are constructed with one shared
        ' XElement reference.
        Dim xml = element

        _digitizer = New XSettingsItem(_digitizerId, xml)
        _ionChamber = New XSettingsItem(_ionChamberId, xml)
        _doseDiode = New XSettingsItem(_doseDiodeId, xml)
        _multi = New XSettingsItem(_multiId, xml)
        _mA = New XSettingsItem(_mAId, xml)
        _luminance = New XSettingsItem(_luminanceId, xml)
        _illuminance = New XSettingsItem(_illuminanceId, xml)
    End Sub

    ''' <summary>
    ''' The order of the Adds fixes the order of Settings: digitizer first, then ion chamber, dose
    ''' diode, multi, mA, luminance and illuminance.
    ''' </summary>
    Private Shared Sub CreateSettingsList()
        Dim collection = New Collection(Of XSettingsItem)
        collection.Add(_digitizer)
        collection.Add(_ionChamber)
        collection.Add(_doseDiode)
        collection.Add(_multi)
        collection.Add(_mA)
        collection.Add(_luminance)
        collection.Add(_illuminance)
        ' The local Collection can be reached only through this wrapper, so callers of Settings
        ' cannot add or remove items.
        _settings = New ReadOnlyCollection(Of XSettingsItem)(collection)
    End Sub

End Class
