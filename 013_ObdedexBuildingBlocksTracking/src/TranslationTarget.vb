''' <summary>
''' Pairs a folder-name fragment with the application name to report; both are fixed when the object
''' is constructed.
''' </summary>
Public Class TranslationTarget
    Sub New(ByVal partOfFolderName As String, ByVal applicatioNameForTracking As String)
        _PartOfFolderName = partOfFolderName
        _ApplicatioNameForTracking = applicatioNameForTracking
    End Sub

    Public ReadOnly Property PartOfFolderName As String
    Public ReadOnly Property ApplicatioNameForTracking As String

End Class
