Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Modus
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Settings
Imports Obdedex.MeasurementFramework.Types

Namespace Extensions.SpreadsheetExport

    ''' <summary>
    ''' One choice in the export dialog: its text, where it exports to, the group it is listed in
    ''' and which results it exports.
    ''' </summary>
    Public Class ExportTarget

        Public Sub New(header As String, modus As ModusBase, group As String, resultProfile As ExportResultsProfil)
            Me.Header = header
            Me.Modus = modus
            Me.Group = group
            Me.ResultProfile = resultProfile
        End Sub

        Public ReadOnly Property Header As String
        Public ReadOnly Property Modus As ModusBase
        Public ReadOnly Property Group As String
        Public ReadOnly Property ResultProfile As ExportResultsProfil

    End Class

    ''' <summary>
    ''' Finds the workbooks an export can go to.
    ''' </summary>
    Public Class TemplateFactory

        Private Shared ReadOnly TemplatePatterns As String() = {"*.xlt", "*.xltx", "*.xltm"}

        ''' <summary>
        ''' The template files in the folder (none where it does not exist).
        ''' </summary>
        Public Function EvaluateTemplates(folderPath As String) As List(Of ExcelTemplate)
            If Not IO.Directory.Exists(folderPath) Then Return New List(Of ExcelTemplate)
            Return TemplatePatterns.SelectMany(Function(p) IO.Directory.GetFiles(folderPath, p)).Distinct().OrderBy(Function(f) f) _
                                   .Select(Function(f) New ExcelTemplate(f)).ToList()
        End Function

        ''' <summary>
        ''' The workbooks open in running Excel instances that hold an export of these item types.
        ''' Running instances are reached through COM, which this build has not: there are none.
        ''' </summary>
        Public Function FetchRunningInstancesFiltered(itemTypes As ReadOnlyItemTypesDictionary) As List(Of ExcelTemplate)
            Return New List(Of ExcelTemplate)
        End Function

    End Class

End Namespace
