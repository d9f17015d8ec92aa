''' <summary>
''' The texts the companion views bind through the "Strings" resource (Resources\Translations.xaml).
''' </summary>
Public Class TranslationStrings
    Public ReadOnly Property SessionDeleteText As String = "Delete the selected measurements"
    Public ReadOnly Property UndoText As String = "Undo"
    Public ReadOnly Property SelectAllItemsText As String = "Select all"
    Public ReadOnly Property CopySelectedItemsText As String = "Copy the selected cells"
    Public ReadOnly Property AddColumnText As String = "Add a column"
    Public ReadOnly Property SelectCompanionProfile As String = "Select the companion profile"
    Public ReadOnly Property DataLoading As String = "Loading data"
End Class
