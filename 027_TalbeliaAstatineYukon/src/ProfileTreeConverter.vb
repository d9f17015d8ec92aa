' Turns a JSON profile catalogue into a ProfileTree. The JSON text is first converted into a
' YukonDataDictionary, and the payload part of that dictionary is turned into raw results. The
' header supplies the schema version, file version and release date. The items become entries
' through the recursive private Convert. Each entry is a profile, a category or a folder, and
' folders and categories recurse into their own items. The whole tree is therefore built
' depth-first, with each level sorted by Order and with unrecognised entries dropped.
Imports Obdedex.MeasurementFramework
Imports Talbelia.Yukon.YukonClient.Contracts

Public Class ProfileTreeConverter
    Implements IProfileTreeConverter

    Private Const HeaderIdentifier As String = "header"
    Private Const PayloadIdentifier As String = "payload"
    Private Const SchemaVersionIdentifier As String = "schemaVersion"
    Private Const FileVersionIdentifier As String = "fileVersion"
    Private Const ReleaseDateIdentifier As String = "releaseDate"
    Private Const ItemsIdentifier As String = "items"
    Private Const TypeIdentifier As String = "type"
    Private Const TypeProfileValue As String = "profile"
    Private Const TypeFolderValue As String = "folder"
    Private Const TypeCategoryValue As String = "category"
    Private Const IdIdentifier As String = "id"
    Private Const LabelIdentifier As String = "label"
    Private Const LongLabelIdentifier As String = "labelLong"
    Private Const OrderIdentifier As String = "order"
    Private Const ProfileIdentifier As String = "profile"
    Private Const SensorIdentifier As String = "sensor"
    Private Const ProfileMetaIdentifier As String = "meta"
    Private Const ProfileMetaManufacturerIdentifier As String = "manufacturer"
    Private Const ProfileMetaModelIdentifier As String = "model"
    Private Const ProfileMetaConditionsIdentifier As String = "conditions"
    Private Const ProfileMetaExtractedRegionIdentifier As String = "extractedRegion"
    Private Const ProfileMetaAnodeIdentifier As String = "anode"
    Private Const ProfileMetaFilterIdentifier As String = "filter"
    Private Const ProfileMetaDateLastModIdentifier As String = "dateLastMod"
    Private Const ProfileMetaDataThresholdIdentifier As String = "threshold"

    ''' <summary>
    ''' Entry point for raw JSON text. The text is parsed and converted into the dictionary form,
    ''' then the dictionary overload does the actual work.
    ''' </summary>
    Public Function Convert(json As String) As ProfileTree Implements IProfileTreeConverter.Convert
        Dim dictionary = JsonDocumentToYukonDataConverter.Convert(New JsonDocument(json))
        Return Convert(dictionary)
    End Function

    Public Function Convert(data As YukonDataDictionary) As ProfileTree Implements IProfileTreeConverter.Convert
        Dim rawResultsConverter As New YukonDataToRawResultsConverter()
        ' Only the payload sub-dictionary is converted; any other top-level keys in data are
        ' ignored.
        Dim payload = rawResultsConverter.Convert(CType(data(PayloadIdentifier), YukonDataDictionary))

        Dim headers = CType(payload(HeaderIdentifier).Result, ReadOnlyRawResultDictionary)
        Dim schemaVersion As String = CStr(headers(SchemaVersionIdentifier).Result)
        Dim fileVersion As String = CStr(headers(FileVersionIdentifier).Result)
        ' Date.Parse follows the current culture's formatting rules, so the release date text must
        ' be in a form that culture accepts.
        Dim releaseDate = Date.Parse(CStr(headers(ReleaseDateIdentifier).Result))

        Dim items = CType(payload(ItemsIdentifier).Result, ReadOnlyRawResultDictionary)
        ' Entries for which the private Convert returns Nothing are filtered out before sorting.
        ' OrderBy is stable, so entries sharing an Order value keep the enumeration order of
        ' items.
        Dim profileEntries = items.Select(Function(x) Convert(x.Value)).Where(Function(x) x IsNot Nothing).OrderBy(Function(x) x.Order)
        Dim profileEntriesList = profileEntries.ToList()
        Return New ProfileTree(schemaVersion, fileVersion, releaseDate, profileEntriesList)
    End Function

    ''' <summary>
    ''' Builds one tree entry from a raw result that holds a dictionary. The type field chooses the
    ''' branch: profile, category, folder, or any other type that still has items, which is treated
    ''' as a folder. Anything else returns Nothing, and callers filter that out.
    ''' </summary>
    Private Shared Function Convert(value As MeasurementRawResult) As ProfileTreeEntryBase
        Dim entry As ProfileTreeEntryBase = Nothing
        Dim resultDictionary = CType(value.Result, ReadOnlyRawResultDictionary)
        Dim entryType As String = CStr(resultDictionary(TypeIdentifier).Result)
        If entryType = TypeProfileValue Then
            ' Holds a label and a value for each metadata key. It stays empty when the profile has
            ' no meta block, so even sensor and profile are then left out.
            Dim metaData As New Dictionary(Of String, (label As String, value As String))
            If resultDictionary.ContainsKey(ProfileMetaIdentifier) Then
                Dim metaDataResultDict = CType(resultDictionary(ProfileMetaIdentifier).Result, ReadOnlyRawResultDictionary)
                AddValueIfAvailable(metaDataResultDict, ProfileMetaManufacturerIdentifier, My.Resources.DeviceStrings.ProfileMetaDataManufacturer, metaData)
                AddValueIfAvailable(metaDataResultDict, ProfileMetaModelIdentifier, My.Resources.DeviceStrings.ProfileMetaDataModel, metaData)
                ' Sensor and profile are read from the entry itself rather than from meta, yet
                ' they are only added when meta exists. All ten identifiers used in this block
                ' differ, so Add never meets a duplicate key.
                AddValueIfAvailable(resultDictionary, SensorIdentifier, My.Resources.DeviceStrings.ProfileMetaDataSensor, metaData)
                AddMultilineValueIfAvailable(metaDataResultDict, ProfileMetaConditionsIdentifier, My.Resources.DeviceStrings.ProfileMetaDataConditions, metaData)
                AddValueIfAvailable(metaDataResultDict, ProfileMetaExtractedRegionIdentifier, My.Resources.DeviceStrings.ProfileMetaDataExtractedRegion, metaData)
                AddValueIfAvailable(metaDataResultDict, ProfileMetaAnodeIdentifier, My.Resources.DeviceStrings.ProfileMetaDataAnode, metaData)
                AddValueIfAvailable(metaDataResultDict, ProfileMetaFilterIdentifier, My.Resources.DeviceStrings.ProfileMetaDataFilter, metaData)
                AddValueIfAvailable(resultDictionary, ProfileIdentifier, My.Resources.DeviceStrings.ProfileMetaDataProfile, metaData)
                AddValueIfAvailable(metaDataResultDict, ProfileMetaDateLastModIdentifier, My.Resources.DeviceStrings.ProfileMetaDataDateLastMod, metaData)
                AddValueIfAvailable(metaDataResultDict, ProfileMetaDataThresholdIdentifier, My.Resources.DeviceStrings.ProfileMetaDataThreshold, metaData)
            End If


            ' Profile entries take id, order, label, whereas the folder and category constructors
            ' below take id, label, order. A missing long label becomes an empty string.
            entry = New ProfileTreeProfileEntry(CType(resultDictionary(IdIdentifier).Result, String),
                                                CType(resultDictionary(OrderIdentifier).Result, Integer),
                                                CType(resultDictionary(LabelIdentifier).Result, String),
                                                GetValueIfAvailable(resultDictionary, LongLabelIdentifier),
                                                CType(resultDictionary(ProfileIdentifier).Result, String),
                                                metaData)
        ElseIf entryType = TypeCategoryValue Then
            Dim items = CType(resultDictionary(ItemsIdentifier).Result, ReadOnlyRawResultDictionary)
            Dim childEntries = items.Select(Function(x) Convert(x.Value)).Where(Function(x) x IsNot Nothing).OrderBy(Function(x) x.Order)
            Dim childEntriesList = childEntries.ToList()
            Dim categoryEntry = New ProfileTreeCategoryEntry(CType(resultDictionary(IdIdentifier).Result, String),
                                                             CType(resultDictionary(LabelIdentifier).Result, String),
                                                             CType(resultDictionary(OrderIdentifier).Result, Integer))
            ' Children are attached after construction so that AddChildren can set each child's
            ' Parent to this category.
            categoryEntry.AddChildren(childEntriesList)
            entry = categoryEntry
        ElseIf entryType = TypeFolderValue OrElse resultDictionary.ContainsKey(ItemsIdentifier) Then
            Dim items = CType(resultDictionary(ItemsIdentifier).Result, ReadOnlyRawResultDictionary)
            Dim childEntries = items.Select(Function(x) Convert(x.Value)).Where(Function(x) x IsNot Nothing).OrderBy(Function(x) x.Order)
            Dim childEntriesList = childEntries.ToList()
            Dim folderEntry = New ProfileTreeFolderEntry(CType(resultDictionary(IdIdentifier).Result, String),
                                                         CType(resultDictionary(LabelIdentifier).Result, String),
                                                         CType(resultDictionary(OrderIdentifier).Result, Integer))
            folderEntry.AddChildren(childEntriesList)
            entry = folderEntry
        End If
        Return entry
    End Function

    ''' <summary>
    ''' Adds the value under its identifier only when it is present and non-empty, so absent and
    ''' empty fields both leave no row.
    ''' </summary>
    Private Shared Sub AddValueIfAvailable(values As ReadOnlyRawResultDictionary, identifier As String, label As String, metaData As Dictionary(Of String, (label As String, value As String)))
        Dim value As String = GetValueIfAvailable(values, identifier)
        If Not String.IsNullOrEmpty(value) Then
            metaData.Add(identifier, (label, value))
        End If
    End Sub

    Private Shared Sub AddMultilineValueIfAvailable(values As ReadOnlyRawResultDictionary, identifier As String, label As String, metaData As Dictionary(Of String, (label As String, value As String)))
        Dim value As String = GetValueIfAvailable(values, identifier)
        ' Each pair of spaces becomes a line break, scanning left to right. For example, "20 °C
        ' 50 %" becomes two lines, and four spaces give two line breaks. A missing field arrives
        ' here as an empty string, which Replace leaves empty.
        value = value.Replace("  ", Environment.NewLine)
        If Not String.IsNullOrEmpty(value) Then
            metaData.Add(identifier, (label, value))
        End If
    End Sub

    ''' <summary>
    ''' Returns String.Empty rather than Nothing when the key is absent, so callers can test with
    ''' IsNullOrEmpty or call string methods directly.
    ''' </summary>
    Private Shared Function GetValueIfAvailable(values As ReadOnlyRawResultDictionary, identifier As String) As String
        Dim value As String = String.Empty
        If values.ContainsKey(identifier) Then
            value = CType(values(identifier).Result, String)
        End If
        Return value
    End Function
End Class
