Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports System.Linq
Imports System.Text
Imports System.Windows

''' <summary>
''' Backend for the sensor information dialog.
''' </summary>
Public Class SensorsInfoDialogViewModel
    Inherits ViewModelBase

    ''' <summary>
    ''' Must equal the property name, because bindings are notified with this string.
    ''' </summary>
    Public Const ItemsPropertyName As String = "Items"

    Private _items As List(Of SensorInfoDialogItem)
    Public Property Items As IEnumerable(Of SensorInfoDialogItem)
        Get
            Return _items
        End Get
        Set
            _items = If(TryCast(Value, List(Of SensorInfoDialogItem)), If(Value Is Nothing, Nothing, Value.ToList()))
            RaisePropertyChanged(ItemsPropertyName)
        End Set
    End Property

    Private _exportToClipboardCommand As RelayCommand
    ''' <summary>
    ''' Gets the ExportToClipboardCommand.
    ''' </summary>
    Public ReadOnly Property ExportToClipboardCommand As RelayCommand
        Get
            Return _exportToClipboardCommand
        End Get
    End Property

    ''' <summary>
    ''' For WPF Designer purposes. Will generate dummy data.
    ''' </summary>
    Public Sub New()
        ' Dummy rows appear only in the designer; at run time this constructor leaves Items unset.
        If IsInDesignMode Then
            CreateDummyItems()
        End If

        ' Commands are created in both constructors, so the binding always finds a command.
        InitCommands()
    End Sub

    ''' <summary>
    ''' Initializes the model with gathered infodialogs.
    ''' </summary>
    ''' <param name="items">Measurement which is to be converted to display entries.</param>
    Public Sub New(items As IEnumerable(Of SensorInfoDialogItem))
        If items Is Nothing Then
            Throw New ArgumentNullException("measurement", "measurement is nothing.")
        End If
        ' Assigned through the property so the change notification is raised.
        Me.Items = items

        InitCommands()
    End Sub

    ''' <summary>
    ''' Sets up the commands.
    ''' </summary>
    Private Sub InitCommands()
        _exportToClipboardCommand = New RelayCommand(AddressOf OnExportToClipboard)
    End Sub

    ''' <summary>
    ''' Creates dummy items which are shown in the designer.
    ''' </summary>
    Private Sub CreateDummyItems()
        Dim items = New List(Of SensorInfoDialogItem)
        items.Add(New SensorInfoDialogItem With {
                  .SensorName = "General",
                  .ItemName = "Serial",
                  .ItemValue = "42-0001"
                  })
        items.Add(New SensorInfoDialogItem With {
                  .SensorName = "Multisensor",
                  .ItemName = "Serial",
                  .ItemValue = "42-0001"
                  })

        Me.Items = items
    End Sub

    ''' <summary>
    ''' Exports to clipboard in tsv format.
    ''' </summary>
    Private Sub OnExportToClipboard()
        Dim clipboardText = ConvertItemsToString()
        Clipboard.Clear()
        Clipboard.SetText(clipboardText)
    End Sub

    ''' <summary>
    ''' Converts the items to a string.
    ''' </summary>
    ''' <returns>Generated string.</returns>
    Private Function ConvertItemsToString() As String
        Dim stringBuilder = New StringBuilder

        ' One line per item: sensor, item name and value separated by tabs and ending with a line
        ' break, e.g. General, tab, Serial, tab, 42-0001.
        For Each item In Items
            stringBuilder.Append(item.SensorName)
            stringBuilder.Append(vbTab)
            stringBuilder.Append(item.ItemName)
            stringBuilder.Append(vbTab)
            stringBuilder.Append(item.ItemValue)
            stringBuilder.AppendLine()
        Next

        Return stringBuilder.ToString()
    End Function
End Class
