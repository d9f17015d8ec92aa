''' <summary>
''' Maps one executable file name to one or more folder-name fragments, each paired with the
''' application name to report for it.
''' </summary>
Public Class ApplicationNameTranslationEntry
    Private ReadOnly _translations As New List(Of TranslationTarget)

    Public Sub New(ByVal executableFileNameWithoutExtension As String, ByVal partOfFolderName As String, ByVal applicatioNameForTracking As String)
        Me.ExecutableFileNameWithoutExtension = executableFileNameWithoutExtension
        ' Goes through the Translations property, which hands back the same private list.
        Translations.Add(New TranslationTarget(partOfFolderName, applicatioNameForTracking))
    End Sub

    Public Sub New(ByVal executableFileNameWithoutExtension As String, ByVal translations As IEnumerable(Of TranslationTarget))
        Me.ExecutableFileNameWithoutExtension = executableFileNameWithoutExtension
        _translations.AddRange(translations)
    End Sub

    Public ReadOnly Property ExecutableFileNameWithoutExtension As String
    ''' <summary>
    ''' The live list is returned, so any additions or removals by callers change this entry
    ''' directly.
    ''' </summary>
    Public ReadOnly Property Translations As ICollection(Of TranslationTarget)
        Get
            Return _translations
        End Get
    End Property
End Class
