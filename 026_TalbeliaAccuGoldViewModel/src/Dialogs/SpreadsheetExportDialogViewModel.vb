' Lets the user pick where a spreadsheet export goes, then builds the export settings for that
' choice. On construction it gathers four groups of export targets into TargetList in a fixed
' order and preselects the first one: two new-file targets, the spreadsheet instances currently
' open, the templates found in a subfolder of the user's Templates folder, and one
' append-to-existing-file target. The OK command turns the selected target into an Excel settings
' object, stores it in SpreadSheetModel and sends a CloseDialogMessage. Cancel stores an Excel
' object whose Action is Cancel, so whoever reads SpreadSheetModel after the dialog closes sees a
' result on both paths.
Imports Talbelia.Devices
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Modus
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Settings
Imports Obdedex.MeasurementFramework.Extensions.SpreadsheetExport.Excel
Imports GalaSoft.MvvmLight
Imports GalaSoft.MvvmLight.Command
Imports GalaSoft.MvvmLight.Messaging

Namespace Dialogs
Public Class SpreadsheetExportDialogViewModel
    Inherits ViewModelBase


#Region "Read/Write Properties"

    ''' <summary>
    ''' Each group list is cleared and refilled by its own Build method, then copied into
    ''' _targetList by MergeExportTargetLists.
    ''' </summary>
    Private _runningInstancesList As List(Of ExportTarget)
    Private _templateList As List(Of ExportTarget)
    Private _standardExportList As List(Of ExportTarget)
    Private _appendToExportList As List(Of ExportTarget)

    ''' <summary>
    ''' The merged list in group order: standard, running instances, templates, append.
    ''' </summary>
    Private _targetList As List(Of ExportTarget)
    Private _selectedTarget As ExportTarget
    ''' <summary>
    ''' Nothing until OK or Cancel runs; after that it holds the settings the dialog produced.
    ''' </summary>
    Private _spreadSheetModel As Excel

#End Region

    ''' <summary>
    ''' InitModel writes the backing fields directly, so no change notifications are raised while
    ''' the constructor runs.
    ''' </summary>
    Public Property TargetList As List(Of ExportTarget)
        Get
            Return _targetList
        End Get
        Set(value As List(Of ExportTarget))
            _targetList = value
            RaisePropertyChanged("TargetList")
        End Set
    End Property

    Public Property SelectedTarget As ExportTarget
        Get
            Return _selectedTarget
        End Get
        Set(value As ExportTarget)
            _selectedTarget = value
            RaisePropertyChanged("SelectedTarget")
        End Set
    End Property

    Public Property RunningInstancesList As List(Of ExportTarget)
        Get
            Return _runningInstancesList
        End Get
        Set(value As List(Of ExportTarget))
            _runningInstancesList = value
            RaisePropertyChanged("RunningInstancesList")
        End Set
    End Property

    Public Property TemplateList As List(Of ExportTarget)
        Get
            Return _templateList
        End Get
        Set(value As List(Of ExportTarget))
            _templateList = value
            RaisePropertyChanged("TemplateList")
        End Set
    End Property

    Public Property SpreadSheetModel As Excel
        Get
            Return _spreadSheetModel
        End Get
        Set(value As Excel)
            _spreadSheetModel = value
            RaisePropertyChanged("SpreadSheetModel")
        End Set
    End Property

#Region "Constructors"

    ''' <summary>
    ''' InitModel runs first, so _selectedTarget is already set before any command exists that could
    ''' read it.
    ''' </summary>
    Public Sub New()
        InitModel()
        InitCommands()
    End Sub

#End Region

    Private Sub InitCommands()
        _okCommand = New RelayCommand(
             Sub()
                 ' BuildConfig may show a file dialog and may itself set Action to Cancel, yet the
                 ' close message is sent in every case.
                 SpreadSheetModel = BuildConfig()
                 Messenger.Default.Send(New Messages.CloseDialogMessage())
             End Sub)

        _cancelCommand = New RelayCommand(
            Sub()
                ' A fresh object replaces any earlier result, with only Action set, so a cancel
                ' after an OK still reports Cancel.
                SpreadSheetModel = New Excel()
                SpreadSheetModel.Action = Settings.ExportAction.Cancel
                Messenger.Default.Send(New Messages.CloseDialogMessage())
            End Sub)

        _manageTemplatesCommand = New RelayCommand(
                Sub()
                    ManageTemplate()
                End Sub)
    End Sub

    Private Sub InitModel()

#Region "New Modus"

        _targetList = New List(Of ExportTarget)
        _runningInstancesList = New List(Of ExportTarget)
        _templateList = New List(Of ExportTarget)
        _standardExportList = New List(Of ExportTarget)
        _appendToExportList = New List(Of ExportTarget)

        BuildExportTargetLists()
        MergeExportTargetLists()

        ' Index 0 always exists because BuildStandardExportList adds two entries and they are
        ' merged first, so the default choice is the matrix-values new-file target.
        _selectedTarget = _targetList(0)

#End Region

    End Sub

#Region "Configure Vm"

    Private Sub BuildExportTargetLists()
        BuildStandardExportList()
        BuildTemplateList()
        BuildRunningInstanceList()
        BuildAppendToExportList()
    End Sub

    Private Sub MergeExportTargetLists()
        ' Clearing first keeps a repeated merge from duplicating entries.
        _targetList.Clear()

        _targetList.AddRange(_standardExportList)
        _targetList.AddRange(_runningInstancesList)
        _targetList.AddRange(_templateList)
        _targetList.AddRange(_appendToExportList)
    End Sub

    Private Sub BuildStandardExportList()
        _standardExportList.Clear()

        ' Both standard targets use a NewFile modus in the "NewFile" group and differ only in
        ' profile: matrix values use Scan and list values use List.
        Dim matrixTemplateVm = New ExportTarget _
        (
            My.Resources.ViewModelResources.ExcelExportDialogMatrixValues,
            New NewFile(),
            "NewFile",
            ExportResultsProfil.Scan
        )
        _standardExportList.Add(matrixTemplateVm)

        Dim scanTemplateVm = New ExportTarget _
             (
                 My.Resources.ViewModelResources.ExcelExportDialogListValues,
                 New NewFile(),
                "NewFile",
                ExportResultsProfil.List
             )
        _standardExportList.Add(scanTemplateVm)

    End Sub

    Private Sub BuildTemplateList()
        _templateList.Clear()

        ' This is the Templates special folder, plus the resource folder name, plus a trailing
        ' backslash. ManageTemplate builds the same string, so the two must change together.
        Dim basePath = Environment.GetFolderPath(Environment.SpecialFolder.Templates) + "\" + My.Resources.ViewModelResources.ExcelExportTemplateFolder + "\"
        Dim templates = (New TemplateFactory()).EvaluateTemplates(basePath)

        ' Each template is wrapped in its own Template modus and listed by its display name under
        ' "Templates", always with the List profile.
        For Each excelTemplate In templates
            Dim templateModus = New Template()
            templateModus.Template = excelTemplate

            _templateList.Add(New ExportTarget(
                excelTemplate.DisplayName, templateModus, "Templates", ExportResultsProfil.List))
        Next

    End Sub

    Private Sub BuildRunningInstanceList()
        _runningInstancesList.Clear()
        ' FetchOpenInstances only appends to the list it is given, so the Clear above is what
        ' keeps entries from piling up.
        FetchOpenInstances(_runningInstancesList)
    End Sub

    Private Sub BuildAppendToExportList()
        _appendToExportList.Clear()

        Dim AppendTemplateVm = New ExportTarget _
             (
                 My.Resources.ViewModelResources.ExcelExportDialogAppendFile,
                 New CustomFile(),
                 "CustomFile",
                 ExportResultsProfil.List
             )
        _appendToExportList.Add(AppendTemplateVm)

    End Sub

    Private Shared Sub FetchOpenInstances(ByVal listOfTemplates As List(Of ExportTarget))
        ' Only instances matching SensorItemTypeDefinitions.SensorItemTypes are returned. Each
        ' becomes a RunningInstance known only by its display name, which also serves as the
        ' header.
        Dim runningInstances = (New TemplateFactory()).FetchRunningInstancesFiltered(SensorItemTypeDefinitions.SensorItemTypes)

        For Each subInstance In runningInstances

            Dim HeaderVm = subInstance.DisplayName
            Dim openInstacesVm = New RunningInstance()
            openInstacesVm.InstanceName = subInstance.DisplayName
            listOfTemplates.Add(New ExportTarget(HeaderVm, openInstacesVm, "Open Instances", ExportResultsProfil.List))
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Opens Explorer on the template folder and swallows any failure. TargetList is not rebuilt
    ''' here, so templates added to the folder appear only when a new view model builds its lists.
    ''' </summary>
    Private Shared Sub ManageTemplate()
        Dim templateFolderPath = Environment.GetFolderPath(Environment.SpecialFolder.Templates) + "\" + My.Resources.ViewModelResources.ExcelExportTemplateFolder + "\"

        Try
            System.Diagnostics.Process.Start("explorer.exe", templateFolderPath)
        Catch ex As Exception
        End Try
    End Sub

#Region "Commands"

    Private _okCommand As RelayCommand

    Public ReadOnly Property OkCommand() As RelayCommand
        Get
            Return _okCommand
        End Get
    End Property

    Private _cancelCommand As RelayCommand

    Public ReadOnly Property CancelCommand As RelayCommand
        Get
            Return _cancelCommand
        End Get
    End Property

    Private _manageTemplatesCommand As RelayCommand

    Public ReadOnly Property ManageTemplatesCommand As RelayCommand
        Get
            Return _manageTemplatesCommand
        End Get
    End Property

#End Region

#Region "Read Settings"

    ''' <summary>
    ''' The format, unit and index settings are fixed. Only the action, the results profile, the
    ''' triples and the modus depend on the selected target.
    ''' </summary>
    Private Function BuildConfig() As Excel
        Dim shellViewModel As ShellViewModel = ViewModelLocator.ShellViewModel

        Dim config = New Excel()
        config.FormatOrientation = ExportFormatOrientation.ColumnOriented
        config.Action = Settings.ExportAction.Export
        config.UnitFormat = ExportUnitFormat.ExportAndDeviceUnit

        config.IncludeIndex = True
        config.UseHierarchicalIndex = True

        ' This compares exact types, so a subclass of CustomFile would not take this branch. For
        ' example, if the user closes the file dialog, GetFilePath returns "" and Action becomes
        ' Cancel, but the profile, triples and modus are still filled in.
        If _selectedTarget.Modus.[GetType]() = GetType(CustomFile) Then

            ' The path is written into the modus object held by the ExportTarget, so it stays
            ' there on that target.
            CType(_selectedTarget.Modus, CustomFile).FilePath = GetFilePath()

            If CType(_selectedTarget.Modus, CustomFile).FilePath = String.Empty Then
                config.Action = Settings.ExportAction.Cancel
            End If
        End If

        config.ResultsProfile = _selectedTarget.ResultProfile
        ' The triples depend on the profile chosen above: List adds the session triples, while
        ' Scan gets only the profile triples.
        config.Triples = GetShownProfileItems(shellViewModel, config.ResultsProfile)
        config.SelectedModus = _selectedTarget.Modus

        Return config
    End Function

    ''' <summary>
    ''' Returns "" when the dialog is dismissed; otherwise returns the full path of the chosen file.
    ''' </summary>
    Private Shared Function GetFilePath() As String
        Dim dlg As New Microsoft.Win32.OpenFileDialog()
        dlg.Filter = "Excel Files (*.xls, *.xlsx, *.xlsm)|*.xls;*.xlsx;*.xlsm;*.xlsb|Alle Dateien (*.*)|*.*"
        dlg.Title = "Open Excel-Workbook"

        ' ShowDialog returns a Nullable(Of Boolean), and a False value means no file was chosen.
        If Not dlg.ShowDialog().Value Then
            Return ""
        End If

        Dim appName As String
        appName = dlg.FileName

        Return appName
    End Function

    ''' <summary>
    ''' The builder steps run in order, and PurgeTripleDoubles comes last so that a triple added by
    ''' both the profile and the session steps appears once. For example, with the List profile the
    ''' session triples are added before the comment triple, and any overlap is then removed.
    ''' </summary>
    Private Shared Function GetShownProfileItems(ByVal model As ShellViewModel, ByVal profile As ExportResultsProfil) As IEnumerable(Of Obdedex.MeasurementFramework.Types.MeasurementItemIdentifierTriple)
        Dim listTripleBuilder = New ListTab.ListTripleBuilder(model.ListTabViewModel.ListProfile, model.Model.Session.Measurements.Items)

        With listTripleBuilder
            .IncludeHierarchicalIndex()
            .IncludeExtractedFlag()
            .IncludeStartTimeTriple()
            .IncludeTriplesFromProfile()

            If (profile = ExportResultsProfil.List) Then
                .IncludeTriplesFromSession()
            End If

            .IncludeCommentTriple()
            .PurgeTripleDoubles()
        End With

        Return listTripleBuilder.Triples
    End Function

#End Region

End Class
End Namespace
