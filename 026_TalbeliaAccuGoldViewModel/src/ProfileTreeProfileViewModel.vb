' Wraps one profile entry of the profile tree for display, exposing its label, profile file name,
' seven fixed metadata values, and the remaining metadata as a read-only list. The constructor
' copies each fixed metadata value into a read-only field, using "-" when the key is absent, and
' then collects every other metadata pair into DynamicMetaData. Favorite status is read from the
' shared favorites adapter on each access. Adding, removing and the adapter's FavoritesChanged
' event all raise a change notification for IsFavorite so bound views requery it. The copy-link
' command puts an apply-settings URI built from the entry's Id on the clipboard and then sends a
' success toast through the messenger.
Imports Talbelia.AccuGold.ViewModel.AppUri
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.Toast
Imports Talbelia.AccuGold.ViewModel.ViewModels
Imports Talbelia.AccuGold.ViewModel.ViewModels.Helpers
Imports Talbelia.Astatine.Yukon
Imports Obdedex.MeasurementFramework.Values
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.IO.Abstractions

Public Class ProfileTreeProfileViewModel
    Inherits ViewModelBase

    ''' <summary>
    ''' Used only to check whether the profile file exists in the profile library folder.
    ''' </summary>
    Private ReadOnly _fileSystem As IFileSystem
    Private ReadOnly _model As ProfileTreeProfileEntry
    Private ReadOnly _profileFavoritesAdapter As ProfileFavoritesAdapter
    Private ReadOnly _clipboard As IWrapTheClipboard
    ''' <summary>
    ''' These seven fields are assigned once in the constructor from the model's metadata and hold
    ''' "-" when their key is missing. The same seven keys are excluded from _dynamicMetaData.
    ''' </summary>
    Private ReadOnly _manufacturer As String
    Private ReadOnly _profileModel As String
    Private ReadOnly _sensor As String
    Private ReadOnly _extractedRegion As String
    Private ReadOnly _anode As String
    Private ReadOnly _filter As String
    Private ReadOnly _conditions As String
    ''' <summary>
    ''' Built once in the constructor from the metadata keys outside the fixed set and never rebuilt
    ''' afterwards.
    ''' </summary>
    Private _dynamicMetaData As ReadOnlyCollection(Of MetaDataEntry)

    Public ReadOnly Property Label As String
        Get
            Return _model.Label
        End Get
    End Property

    Public ReadOnly Property LabelLong As String
        Get
            Return _model.LabelLong
        End Get
    End Property

    Public ReadOnly Property Profile As String
        Get
            Return _model.Profile
        End Get
    End Property

    Public ReadOnly Property Manufacturer As String
        Get
            Return _manufacturer
        End Get
    End Property

    Public ReadOnly Property ProfileModel As String
        Get
            Return _profileModel
        End Get
    End Property

    Public ReadOnly Property Sensor As String
        Get
            Return _sensor
        End Get
    End Property

    Public ReadOnly Property ExtractedRegion As String
        Get
            Return _extractedRegion
        End Get
    End Property

    Public ReadOnly Property Anode As String
        Get
            Return _anode
        End Get
    End Property

    Public ReadOnly Property Filter As String
        Get
            Return _filter
        End Get
    End Property

    Public ReadOnly Property Conditions As String
        Get
            Return _conditions
        End Get
    End Property

    Public ReadOnly Property Model As ProfileTreeProfileEntry
        Get
            Return _model
        End Get
    End Property

    Public ReadOnly Property DynamicMetaData As ReadOnlyCollection(Of MetaDataEntry)
        Get
            Return _dynamicMetaData
        End Get
    End Property

    Public ReadOnly Property IsFavorite As Boolean
        Get
            ' Queried on every read rather than cached, so the value is current whenever a change
            ' notification makes the view read it again.
            Return _profileFavoritesAdapter.IsFavorite(_model.Id)
        End Get
    End Property

    Public ReadOnly Property IsProfileFileAvailable As Boolean
        Get
            ' Checked against the injected file system on every read, and no change notification
            ' is ever raised for it.
            Return _fileSystem.File.Exists(Path.Combine(ResourcesPathHelper.ProfileLibraryPath, _model.Profile))
        End Get
    End Property

    ''' <summary>
    ''' Each command is created once per instance and has no CanExecute predicate, so it is always
    ''' enabled.
    ''' </summary>
    Public ReadOnly Property AddToFavouritesCommand As _
        RelayCommand = New RelayCommand(AddressOf OnAddToFavourites)

    Public ReadOnly Property RemoveFromFavouritesCommand As _
        RelayCommand = New RelayCommand(AddressOf OnRemoveFromFavourites)

    Public ReadOnly Property CopyProfileLinkToClipboardCommand As _
        RelayCommand = New RelayCommand(AddressOf OnCopyProfileLinkToClipboard)

    ''' <summary>
    ''' Convenience overload that supplies a ClipboardWrapper; the four-argument overload lets the
    ''' clipboard be substituted.
    ''' </summary>
    Public Sub New(
        model As ProfileTreeProfileEntry,
        profileFavoritesAdapter As ProfileFavoritesAdapter,
        fileSystem As IFileSystem
    )
        Me.New(model, profileFavoritesAdapter, fileSystem, New ClipboardWrapper())
    End Sub

    Public Sub New(
        model As ProfileTreeProfileEntry,
        profileFavoritesAdapter As ProfileFavoritesAdapter,
        fileSystem As IFileSystem,
        clipboard As IWrapTheClipboard
    )
        _model = model
        _profileFavoritesAdapter = profileFavoritesAdapter
        _fileSystem = fileSystem
        _clipboard = clipboard

        ' Because the adapter is shared, changes made through it by other holders also refresh
        ' IsFavorite here.
        AddHandler _profileFavoritesAdapter.FavoritesChanged, AddressOf OnFavoritesChanged

        ' Each call writes into a ReadOnly field through ByRef. VB passes a ReadOnly field as a
        ' real reference only inside a constructor, so these calls must stay here.
        Call InitStaticMetaDataProperty("manufacturer", _manufacturer)
        Call InitStaticMetaDataProperty("model", _profileModel)
        Call InitStaticMetaDataProperty("sensor", _sensor)
        Call InitStaticMetaDataProperty("extractedRegion", _extractedRegion)
        Call InitStaticMetaDataProperty("anode", _anode)
        Call InitStaticMetaDataProperty("filter", _filter)
        Call InitStaticMetaDataProperty("conditions", _conditions)

        Call InitDynamicMetaDataProperty()
    End Sub

    Private Sub OnFavoritesChanged(sender As Object, e As EventArgs)
        RaisePropertyChanged("IsFavorite")
    End Sub

    Private Sub OnAddToFavourites()
        _profileFavoritesAdapter.Add(_model.Id)
        ' Notifies right after the adapter call. If the adapter also raises FavoritesChanged,
        ' OnFavoritesChanged notifies a second time for the same property.
        RaisePropertyChanged("IsFavorite")
    End Sub

    Private Sub OnRemoveFromFavourites()
        _profileFavoritesAdapter.Remove(_model.Id)
        RaisePropertyChanged("IsFavorite")
    End Sub

    Private Sub OnCopyProfileLinkToClipboard()
        ' The copy runs before the toast, so the toast is shown only when the clipboard calls
        ' return without throwing.
        CopyProfileLinkToClipboard()
        ShowProfileLinkToClipboardSuccessToast()
    End Sub

    Private Sub CopyProfileLinkToClipboard()
        ' The link is keyed by the entry's Id, not by its Profile file name.
        Dim profileUri = New ApplyProfileSettingsUri(New ValueOfString(_model.Id))

        _clipboard.Clear()
        _clipboard.SetText(profileUri.ToString)
    End Sub

    Private Sub ShowProfileLinkToClipboardSuccessToast()
        Dim successToast = New ToastSuccess(
                    My.Resources.ViewModelResources.ProfileLinkToClipboardSuccessDialog_Title,
                    My.Resources.ViewModelResources.ProfileLinkToClipboardSuccessDialog_Body,
                    ToastClosingMode.AutoHide
                )
        ' Sent through the messenger so that whichever recipient is registered for
        ' ShowToastMessage displays it; this class holds no reference to the UI.
        MessengerInstance.Send(New ShowToastMessage(successToast))
    End Sub

    ''' <summary>
    ''' Only the Value half of the tuple is kept and the Label is ignored. For example, metadata
    ''' {"sensor": ("Sensor", "SDD")} gives "SDD", and a missing "anode" key gives "-".
    ''' </summary>
    Private Sub InitStaticMetaDataProperty(metaDataKey As String, ByRef metaDataProperty As String)
        Dim entry As (Label As String, Value As String) = Nothing
        If _model.MetaData.TryGetValue(metaDataKey, entry) Then
            metaDataProperty = entry.Value
        Else
            metaDataProperty = "-"
        End If
    End Sub

    Private Sub InitDynamicMetaDataProperty()
        ' These keys must match the ones passed to InitStaticMetaDataProperty. List.Contains
        ' compares strings case-sensitively, so a key "Manufacturer" would land in the dynamic
        ' list.
        Dim staticMetaDataKeys As New List(Of String)({
                "manufacturer",
                "model",
                "sensor",
                "extractedRegion",
                "anode",
                "filter",
                "conditions"
            })

        ' For example, metadata with the keys manufacturer, model and voltage yields one entry
        ' made from voltage's label and value. The order follows the enumeration order of
        ' MetaData.
        _dynamicMetaData = _model.MetaData _
            .Where(Function(x) Not staticMetaDataKeys.Contains(x.Key)) _
            .Select(Function(x) New MetaDataEntry(x.Value.Label, x.Value.Value)) _
            .ToList().AsReadOnly()
    End Sub
End Class
