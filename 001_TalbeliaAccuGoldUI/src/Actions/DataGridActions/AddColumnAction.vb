Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Obdedex.MeasurementFramework.Converters
Imports Obdedex.MeasurementFramework.Formats
Imports Obdedex.MeasurementFramework.Measurement
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.ViewModel.Messages
Imports Talbelia.AccuGold.ViewModel.ViewModels.Session

Namespace Actions.DataGridActions
''' <summary>
''' TriggerAction that handles the adding of a <see cref="T:System.Windows.Controls.DataGridColumn"/> that is defined
''' by a <see cref="T:System.Windows.Controls.DataGridTemplateColumn"/>.
''' </summary>
Public Class AddColumnAction
    Inherits DataGridTriggerActionBase(Of AddColumnMessage)

    ''' <summary>
    ''' Handles the add call.
    ''' All required action target information is retrievable from the public properties initialized on call by the attached
    ''' property. Therefore it is not required to call the method but the inheriting class can override it to perform other actions.
    ''' </summary>
    ''' <remarks>
    ''' We have the possibility to add the column and grab the value from the <see cref="T:Obdedex.MeasurementFramework.Measurement.SingleMeasurement"/>
    ''' by assigning a successive <see cref="T:System.Windows.Data.IValueConverter"/> as converter -&gt; 
    ''' Type basically initialized with the same ID we would use for the add call.
    ''' </remarks>
    Protected Overrides Sub ExecuteAction()
        If Target Is Nothing Then Return
        Dim template = BuildCellDataTemplate(Message.Content.Triple, Target)
        Dim column = CreateColumn(Message.Content, template)
        AddColumn(column)
    End Sub

    Private Shared Function BuildCellDataTemplate(itemTypeTriple As MeasurementItemIdentifierTriple, dataGrid As DataGrid) As DataTemplate
        Dim template As New DataTemplate() With {.DataType = GetType(SingleMeasurement)}

        ' The Grid's DataContext becomes the single item that the triple selects from the row's
        ' collection. This lets one SingleMeasurement row show a different item in each column.
        Dim measurementItemCollectionBinding As Binding = New Binding("MeasurementItemCollection")
        measurementItemCollectionBinding.Converter = New MeasurementItemCollectionToMeasurementItem()
        measurementItemCollectionBinding.ConverterParameter = itemTypeTriple

        Dim multibinding = New MultiBinding()
        ' An empty path passes the item itself, the Grid's DataContext, as the first value.
        ' Result.Data is passed as the second value.
        multibinding.Bindings.Add(New Binding(""))
        multibinding.Bindings.Add(New Binding("Result.Data"))

        ' FindResource throws when the key is not found. TryCast leaves Nothing if the resource
        ' has another type.
        Dim trimmedResultDataConverter = TryCast(dataGrid.FindResource("TrimmedResultDataConverter"), TrimmedResultDataConverter)
        multibinding.Converter = trimmedResultDataConverter
        multibinding.ConverterParameter = ListFormatFactory.ListFormats


        Dim gridElementFactory As New FrameworkElementFactory(GetType(Grid))
        gridElementFactory.SetBinding(FrameworkElement.DataContextProperty, measurementItemCollectionBinding)
        Dim textBlockElementFactory As New FrameworkElementFactory(GetType(TextBlock))
        ' This name identifies the text element inside each generated cell.
        textBlockElementFactory.Name = "CellContentLabel"
        textBlockElementFactory.SetBinding(TextBlock.TextProperty, multibinding)
        textBlockElementFactory.SetValue(FrameworkElement.MarginProperty, New Thickness(5, 5, 15, 5))
        textBlockElementFactory.SetValue(TextBlock.TextTrimmingProperty, TextTrimming.WordEllipsis)
        gridElementFactory.AppendChild(textBlockElementFactory)


        template.VisualTree = gridElementFactory

        Return template
    End Function

    Private Shared Function GetClipboardContentBinding(header As ListViewColumnHeader) As Binding
        ' Copying to the clipboard uses its own converter with IncludeUnit = False, so copied
        ' cells hold the value without the unit.
        Return New Binding("MeasurementItemCollection") With {.Converter = New MeasurementToTrimmedResultDataConverter(New TrimmedResultDataConverter() With {.IncludeUnit = False}, ListFormatFactory.ListFormats),
                                                                .ConverterParameter = header.Triple}
    End Function

    Private Shared Function GetDisplayIndexBinding() As Binding
        ' The column's own Header.DisplayIndex is bound two-way, so reordering in the grid writes
        ' back to the header and the reverse. -1 is DataGridColumn's unset value, which lets the
        ' grid place the column itself.
        Return New Binding("Header.DisplayIndex") With {.Mode = BindingMode.TwoWay,
            .RelativeSource = New RelativeSource(RelativeSourceMode.Self),
            .FallbackValue = -1}
    End Function

    ''' <summary>
    ''' Adds the column to the datagrid.
    ''' </summary>
    ''' <param name="column"></param>
    ''' <exception cref="NotSupportedException">Thrown if there is already a column of that type.</exception>
    Private Sub AddColumn(column As DataGridTemplateColumn)
        Dim triple = Me.Message.Content.Triple
        Dim collection = From c In Target.Columns
                         Where Me.GetIdentifierTriple(c).Equals(triple)
        ' A triple that is already present makes the existing column visible again, and the newly
        ' built column is discarded. Two or more matches throw, so each triple may occur at most
        ' once.
        Select Case collection.Count
            Case 0
                Target.Columns.Add(column)
            Case 1
                collection.First().Visibility = Visibility.Visible
            Case Else
                Throw New NotSupportedException("Cannot handle more than one column of a kind.")
        End Select
    End Sub

    Private Function CreateColumn(header As ListViewColumnHeader, cellDataTemplate As DataTemplate) As DataGridTemplateColumn
        Dim column = New DataGridTemplateColumn()

        Dim displayIndexBinding = GetDisplayIndexBinding()
        ' The binding is set before Header is assigned below. It resolves once the header is in
        ' place.
        BindingOperations.SetBinding(column, DataGridColumn.DisplayIndexProperty, displayIndexBinding)

        Dim clipboardContentBinding = GetClipboardContentBinding(header)

        column.Header = header
        column.IsReadOnly = True
        column.CellTemplate = cellDataTemplate
        ' With WordEllipsis on the TextBlock, results longer than 500 pixels are cut with an
        ' ellipsis.
        column.MaxWidth = 500
        column.ClipboardContentBinding = clipboardContentBinding

        ' ScrollColumnIntoViewAction and AddColumn find columns only by this tag.
        Me.SetIdentifierTriple(column, Me.Message.Content.Triple)
        Return column
    End Function
End Class
End Namespace
