' Builds a fixed two-level menu of measurement results, with one top entry per sensor, each
' holding result entries that in turn list their ROI or overall variants. Every entry is
' identified by a MeasurementItemIdentifierTriple of item type, sensor and device type. The base
' class builds the mA menu itself, while subclasses supply the other nine sensor menus through the
' abstract builders, so each subclass can offer its own result sets. The whole tree is built once
' in the constructor and exposed read-only.
Imports System.Collections.ObjectModel
Imports Obdedex.MeasurementFramework.Common
Imports Obdedex.MeasurementFramework.Types
Imports GalaSoft.MvvmLight
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels
    Public MustInherit Class ResultSelectionMenuViewModel
        Inherits ViewModelBase

        Private _menuItems As ReadOnlyCollection(Of ResultSelectionMenuItem)

        Public ReadOnly Property MenuItems() As ReadOnlyCollection(Of ResultSelectionMenuItem)
            Get
                Return _menuItems
            End Get
        End Property

        ''' <summary>
        ''' The constructor calls overridable builders, so those run before any subclass constructor
        ''' body and must not rely on fields the subclass sets there.
        ''' </summary>
        Public Sub New()
            InitializeMatrixResultSelectionMenu()
        End Sub

        Private Sub InitializeMatrixResultSelectionMenu()

            ' List order sets the on-screen sensor order, with mA placed between DLP and Light.
            Dim sensorMenuItems = New List(Of ResultSelectionMenuItem)() From {
                BuildSensorSubMenu(Sensors.Digitizer, BuildDigitizerSubMenu()),
                BuildSensorSubMenu(Sensors.Multi, BuildMultiSensorSubMenu()),
                BuildSensorSubMenu(Sensors.IonChamber, BuildIcSubMenu()),
                BuildSensorSubMenu(Sensors.DoseDiode, BuildDdSubMenu()),
                BuildSensorSubMenu(Sensors.DAPChamber, BuildDapSubMenu()),
                BuildSensorSubMenu(Sensors.DLPChamber, BuildDlpSubMenu()),
                BuildSensorSubMenu(Sensors.mA, BuildMaSensorSubMenu()),
                BuildSensorSubMenu(Sensors.Light, BuildAglsSubMenu()),
                BuildSensorSubMenu(Sensors.DAPCheckPlus, BuildDapChkSubMenu()),
                BuildSensorSubMenu(Sensors.Dynalyzer, BuildDynalyzerSubMenu())
            }

            _menuItems = New ReadOnlyCollection(Of ResultSelectionMenuItem)(sensorMenuItems)
        End Sub

        Private Function BuildSensorSubMenu(ByVal sensor As SensorType, ByVal subItems As ReadOnlyCollection(Of ResultSelectionMenuItem)) As ResultSelectionMenuItem
            ' A sensor heading uses ItemTypes.Empty as its item type, so its triple identifies the
            ' sensor rather than a result.
            Dim buttonTriple = New MeasurementItemIdentifierTriple(ItemTypes.Empty, sensor, DeviceTypes.AccuGoldUsbDevice)
            Return New ResultSelectionMenuItem(buttonTriple, subItems)
        End Function

        Public MustOverride Function BuildDigitizerSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
        Public MustOverride Function BuildMultiSensorSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
        Public MustOverride Function BuildIcSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
        Public MustOverride Function BuildDdSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
        Public MustOverride Function BuildDapSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
        Public MustOverride Function BuildDlpSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
        Public MustOverride Function BuildAglsSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
        Public MustOverride Function BuildDapChkSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
        Public MustOverride Function BuildDynalyzerSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)

        Private Function BuildMaSensorSubMenu() As ReadOnlyCollection(Of ResultSelectionMenuItem)
            Dim sensor = Sensors.mA

            Dim maItems As New List(Of ResultSelectionMenuItem)()
            ' The first item argument is the entry itself and the rest become its children; here
            ' Current lists itself again as the first child, followed by its three ROI variants.
            maItems.Add(BuildResultSelectionItem(sensor, ItemTypes.Current, ItemTypes.Current, ItemTypes.CurrentRoi1, ItemTypes.CurrentRoi2, ItemTypes.CurrentRoi3))
            maItems.Add(BuildResultSelectionItem(sensor, ItemTypes.CurrentRate, ItemTypes.CurrentRate, ItemTypes.CurrentRateRoi1, ItemTypes.CurrentRateRoi2, ItemTypes.CurrentRateRoi3, ItemTypes.OverallCurrentRate))
            maItems.Add(BuildResultSelectionItem(sensor, ItemTypes.CurrentPerPulse, ItemTypes.CurrentPerPulse, ItemTypes.CurrentPerPulseRoi1, ItemTypes.CurrentPerPulseRoi2, ItemTypes.CurrentPerPulseRoi3))
            ' The duration entry is identified by the Digitizer sensor, not mA, even though it
            ' sits in the mA menu.
            maItems.Add(GetDurationResultItem())
            Return New ReadOnlyCollection(Of ResultSelectionMenuItem)(maItems)
        End Function

        ''' <summary>
        ''' Overload that defaults the device type to the AccuGold USB device.
        ''' </summary>
        Protected Shared Function BuildResultSelectionItem(ByVal sensor As SensorType, ByVal item As ItemType, ParamArray innerItems As ItemType()) As ResultSelectionMenuItem
            Return BuildResultSelectionItem(sensor, item, DeviceTypes.AccuGoldUsbDevice, innerItems)
        End Function

        Protected Shared Function BuildResultSelectionItem(ByVal sensor As SensorType, ByVal item As ItemType, ByVal device As DeviceType, ParamArray innerItems As ItemType()) As ResultSelectionMenuItem
            Dim triple = New MeasurementItemIdentifierTriple(item, sensor, device)

            ' Each child gets the parent's sensor and device with its own item type and has no
            ' children of its own; an empty innerItems gives an empty child list.
            Return New ResultSelectionMenuItem(triple, innerItems.Select(Function(x) New ResultSelectionMenuItem(New MeasurementItemIdentifierTriple(x, sensor, device))).ToList().AsReadOnly())
        End Function

        ''' <summary>
        ''' Shared by the mA menu and available to subclasses; the entry always names the Digitizer
        ''' sensor.
        ''' </summary>
        Protected Function GetDurationResultItem() As ResultSelectionMenuItem
            Return BuildResultSelectionItem(Sensors.Digitizer, ItemTypes.Duration, ItemTypes.Duration, ItemTypes.DurationRoi1, ItemTypes.DurationRoi2, ItemTypes.DurationRoi3)
        End Function

    End Class
End Namespace
