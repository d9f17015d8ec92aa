' Defines the connection types a user can choose for a device; each supplies a resource-backed
' name and legend, the DeviceOpenProcedure used to open the device, and a selection notice sent
' over the default messenger as a SwitchConnectionTypeMessage carrying its type. ConnectionTypes
' holds one shared instance of each and a shared, ordered list of those on offer, which starts
' with plain USB and remote and gains the local and USB Klondike entries only through its Add
' methods. With Friend constructors, code outside this assembly reaches the types only through
' ConnectionTypes.
Imports System.Collections.ObjectModel
Imports GalaSoft.MvvmLight.Messaging

Imports Talbelia.AccuGold.ViewModel.Messages


Namespace ViewModels.Device.Connection


''' <summary>
''' KlondikeDeviceModel checks for this type to build the USB client proxy, the USB stop sequence
''' and the full-resolution wave translator.
''' </summary>
Public Class UsbKlondikeConnectionType : Implements IAmAConnectionType

    #Region "Implementation of IAmAConnectionType"

    Public ReadOnly Property Legend As String _
        Implements IAmAConnectionType.Legend
        Get
            Return My.Resources.ViewModelResources.ConnectionType_UsbKlondike_Legend
        End Get
    End Property

    Public ReadOnly Property Name As String _
        Implements IAmAConnectionType.Name
        Get
            Return My.Resources.ViewModelResources.ConnectionType_UsbKlondike_Title
        End Get
    End Property

    Public ReadOnly Property OpenProcedure As DeviceOpenProcedure _
        Implements IAmAConnectionType.OpenProcedure
        Get
            Return DeviceOpenProcedure.Service
        End Get
    End Property

    ''' <summary>
    ''' Sends the runtime type from Me.GetType(), where the other types name their own class; for an
    ''' instance of this class both give the same type.
    ''' </summary>
    Public Sub NotifyAboutSelection() Implements IAmAConnectionType.NotifyAboutSelection
        Messenger.Default.Send(New SwitchConnectionTypeMessage(Me.GetType()))
    End Sub

#End Region

    Friend Sub New()
    End Sub

End Class


Public Class ConnectionTypes

    ''' <summary>
    ''' Shared, yet rebuilt by every New ConnectionTypes, so all instances see one list and each
    ''' construction resets it to the two default entries, dropping any added before.
    ''' </summary>
    Private Shared _internalList As List(Of IAmAConnectionType)
    ''' <summary>
    ''' One instance per type for the process; the Add methods find them with Contains by reference,
    ''' which stops an entry being added twice.
    ''' </summary>
    Private Shared ReadOnly _usbConnection As UsbConnectionType = New UsbConnectionType()
    Private Shared ReadOnly _remoteKlondikeConnection As RemoteKlondikeConnectionType = New RemoteKlondikeConnectionType()
    Private Shared ReadOnly _localKlondikeConnection As LocalKlondikeConnectionType = New LocalKlondikeConnectionType()
    Private Shared ReadOnly _usbKlondikeConnection As UsbKlondikeConnectionType = New UsbKlondikeConnectionType()

    Public Shared ReadOnly Property UsbConnection As UsbConnectionType
        Get
            Return _usbConnection
        End Get
    End Property

    Public Shared ReadOnly Property RemoteKlondikeConnection As RemoteKlondikeConnectionType
        Get
            Return _remoteKlondikeConnection
        End Get
    End Property

    Public Shared ReadOnly Property LocalKlondikeConnection As LocalKlondikeConnectionType
        Get
            Return _localKlondikeConnection
        End Get
    End Property

    Public Shared ReadOnly Property UsbKlondikeConnection As UsbKlondikeConnectionType
        Get
            Return _usbKlondikeConnection
        End Get
    End Property

    Public Sub New()
        _internalList = New List(Of IAmAConnectionType)(New IAmAConnectionType() _
            { _
            _usbConnection, _
            _remoteKlondikeConnection _
            })
    End Sub

    ''' <summary>
    ''' Each call wraps the live list, so a collection obtained earlier still shows entries added
    ''' later.
    ''' </summary>
    Public ReadOnly Property [Default] As ReadOnlyCollection(Of IAmAConnectionType)
        Get
            Return New ReadOnlyCollection(Of IAmAConnectionType)(_internalList)
        End Get
    End Property

    ''' <summary>
    ''' Appends at the end; once the entry is present, further calls do nothing.
    ''' </summary>
    Public Sub AddLocalKlondikeConnectionType()
        If Not _internalList.Contains(_localKlondikeConnection) Then
            _internalList.Add(_localKlondikeConnection)
        End If
    End Sub

    ''' <summary>
    ''' Inserts right after plain USB: USB, Remote becomes USB, USB Klondike, Remote, and after a
    ''' local add USB, Remote, Local becomes USB, USB Klondike, Remote, Local.
    ''' </summary>
    Public Sub AddUsbKlondikeConnectionType()
        If Not _internalList.Contains(_usbKlondikeConnection) Then
            _internalList.Insert(1, _usbKlondikeConnection)
        End If
    End Sub
End Class

''' <summary>
''' KlondikeDeviceModel labels measurements from this type "API Server".
''' </summary>
Public Class LocalKlondikeConnectionType : Implements IAmAConnectionType

#Region "Implementation of IAmAConnectionType"

    Public ReadOnly Property Legend As String _
        Implements IAmAConnectionType.Legend
        Get
            Return My.Resources.ViewModelResources.ConnectionType_LocalKlondike_Legend
        End Get
    End Property

    Public ReadOnly Property Name As String _
        Implements IAmAConnectionType.Name
        Get
            Return My.Resources.ViewModelResources.ConnectionType_LocalKlondike_Title
        End Get
    End Property

    Public ReadOnly Property OpenProcedure As DeviceOpenProcedure _
        Implements IAmAConnectionType.OpenProcedure
        Get
            Return DeviceOpenProcedure.IP
        End Get
    End Property

    Public Sub NotifyAboutSelection() Implements IAmAConnectionType.NotifyAboutSelection
        Messenger.Default.Send(New SwitchConnectionTypeMessage(GetType(LocalKlondikeConnectionType)))
    End Sub

#End Region

    Friend Sub New()
    End Sub

End Class

''' <summary>
''' For this type only, KlondikeDeviceModel wraps the client in a Wi-Fi proxy with the fixed network
''' names and password.
''' </summary>
Public Class RemoteKlondikeConnectionType : Implements IAmAConnectionType

#Region "Implementation of IAmAConnectionType"

    Public ReadOnly Property Legend As String _
        Implements IAmAConnectionType.Legend
        Get
            Return My.Resources.ViewModelResources.ConnectionType_RemoteKlondike_Legend
        End Get
    End Property

    Public ReadOnly Property Name As String _
        Implements IAmAConnectionType.Name
        Get
            Return My.Resources.ViewModelResources.ConnectionType_RemoteKlondike_Title
        End Get
    End Property

    Public ReadOnly Property OpenProcedure As DeviceOpenProcedure _
        Implements IAmAConnectionType.OpenProcedure
        Get
            Return DeviceOpenProcedure.NuggetAp
        End Get
    End Property

    Public Sub NotifyAboutSelection() Implements IAmAConnectionType.NotifyAboutSelection
        Messenger.Default.Send(New SwitchConnectionTypeMessage(GetType(RemoteKlondikeConnectionType)))
    End Sub

#End Region

    Friend Sub New()
    End Sub

End Class

''' <summary>
''' KlondikeDeviceModel gives it the same "USB" label as USB Klondike, but the preview wave
''' translator and no client proxy.
''' </summary>
Public Class UsbConnectionType : Implements IAmAConnectionType
    
#Region "Implementation of IAmAConnectionType"

    Public ReadOnly Property Legend As String _
        Implements IAmAConnectionType.Legend
        Get
            Return My.Resources.ViewModelResources.ConnectionType_Usb_Legend
        End Get
    End Property

    Public ReadOnly Property Name As String _
        Implements IAmAConnectionType.Name
        Get
            Return My.Resources.ViewModelResources.ConnectionType_Usb_Title
        End Get
    End Property

    Public ReadOnly Property OpenProcedure As DeviceOpenProcedure _
        Implements IAmAConnectionType.OpenProcedure
        Get
            Return DeviceOpenProcedure.USB
        End Get
    End Property

    Public Sub NotifyAboutSelection() Implements IAmAConnectionType.NotifyAboutSelection
        Messenger.Default.Send(New SwitchConnectionTypeMessage(GetType(UsbConnectionType)))
    End Sub

#End Region

    Friend Sub New()
    End Sub

End Class

End Namespace
