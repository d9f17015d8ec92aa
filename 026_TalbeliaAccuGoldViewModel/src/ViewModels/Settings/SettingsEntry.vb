' A base view model for a single settings entry, holding a fixed header and a selected
' SettingsValue. The selection is filled lazily: the first read of SelectedValue calls the
' subclass's InitSelectedValue. Assigning a different value raises property change and then runs
' that value's Command. Disposal only records that Dispose has run.
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Messaging

Namespace ViewModels.Settings
Public MustInherit Class SettingsEntry : Inherits ViewModelBase : Implements IDisposable
    Private ReadOnly _header As String
    Private _selectedValue As SettingsValue

#Region "Public Properties"
    Public MustOverride ReadOnly Property Values As IEnumerable(Of SettingsValue)

    Protected MustOverride Sub InitSelectedValue()

    Public ReadOnly Property Header As String
        Get
            Return _header
        End Get
    End Property

    ''' <summary>
    ''' On the first read with no selection, InitSelectedValue is expected to assign one. If the
    ''' override assigns through this property, the setter also runs that value's Command during
    ''' that first read.
    ''' </summary>
    Public Property SelectedValue As SettingsValue
        Get
            If _selectedValue Is Nothing Then InitSelectedValue()
            Return _selectedValue
        End Get
        Set(value As SettingsValue)
            ' An equal value exits early, so re-assigning the current selection neither raises
            ' PropertyChanged nor runs the Command again. Otherwise the change notification is
            ' raised before the Command runs.
            If _selectedValue IsNot Nothing AndAlso _selectedValue.Equals(value) Then Exit Property
            _selectedValue = value
            RaisePropertyChanged(NameOf(SelectedValue))
            _selectedValue.Command.Invoke()
        End Set
    End Property
#End Region
    Protected Sub New(header As String, messenger As IMessenger)
        MyBase.New(messenger)
        _header = header
    End Sub

    Private _isDisposed As Boolean

    ''' <summary>
    ''' The _isDisposed flag makes repeated calls return at once. Subclasses that override this
    ''' method can rely on it running its body only once.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If _isDisposed Then Exit Sub

        _isDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
End Namespace
