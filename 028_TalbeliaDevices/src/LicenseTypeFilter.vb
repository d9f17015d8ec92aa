' Selects the payload licenses whose XML payload root element matches one of a list of names, each
' written as "LocalName" or "{Namespace}LocalName". Filter validates its input and returns an
' empty array at once when either sequence is empty. GetMatchingLicenses parses each name once,
' tests it against every license, and logs each non-match.
Imports System.Xml.Linq
Imports Obdedex.BuildingBlocks.Licensing
Imports Obdedex.BuildingBlocks.Licensing.Licenses
Imports Obdedex.LogWrapper

Public NotInheritable Class LicenseTypeFilter
  Private Shared ReadOnly Log As New Logger("Talbelia.Devices.LicenseTypeFilter")

  Private Sub New()
  End Sub

  Public Shared Function Filter(licenses As IEnumerable(Of PayloadLicense),
                                includePayloadRootNames As IEnumerable(Of String)) _
      As IEnumerable(Of PayloadLicense)

    If licenses Is Nothing Then
      Throw New ArgumentNullException("licenses")
    End If
    If includePayloadRootNames Is Nothing Then
      Throw New ArgumentNullException("includePayloadRootNames")
    End If

    ' If either sequence is empty, this logs once and returns an empty array rather than raising
    ' an error.
    If licenses.Count = 0 Or includePayloadRootNames.Count = 0 Then
      Log.Info("No licenses available or no license names for inclusion provided.")
      Return New PayloadLicense() {}
    End If

    Return GetMatchingLicenses(licenses, includePayloadRootNames)
  End Function

  Private Shared Function GetMatchingLicenses(licenses As IEnumerable(Of PayloadLicense),
                                              includePayloadRootNames As IEnumerable(Of String)) _
      As IEnumerable(Of PayloadLicense)

    Dim resultItems As New List(Of PayloadLicense)
    ' The licenses are materialised once because they are walked again for every requested name.
    Dim allPayloadLicenses As List(Of PayloadLicense) = licenses.ToList()

    ' The outer loop runs over names, so results are grouped in name order, and a license matching
    ' two names is added twice.
    For Each name As String In includePayloadRootNames
      Dim typedName As Name = ParseRawName(name)

      For Each payloadLicense As PayloadLicense In allPayloadLicenses
        AddIfNamesAreMatching(resultItems, name, typedName, payloadLicense)
      Next
    Next

    Return resultItems
  End Function

  Private Shared Sub AddIfNamesAreMatching(resultItems As List(Of PayloadLicense),
                                           name As String,
                                           typedName As Name,
                                           license As PayloadLicense)

    If NamesAreMatching(license.XmlPayload, typedName) Then
      resultItems.Add(license)
    Else
      Log.Info($"License with name {name} doesnot match '{{{typedName.NamespaceName}}}{typedName.LocalName}'.")
    End If
  End Sub

  Private Shared Function NamesAreMatching(xmlPayload As XElement, typedName As Name) As Boolean
    Dim licensePayloadName As XName = xmlPayload.Name
    ' An empty namespace acts as a wildcard. "License" matches a root named License in any
    ' namespace, while "{urn:a}License" also requires the namespace urn:a.
    Return licensePayloadName.LocalName = typedName.LocalName AndAlso
           (String.IsNullOrEmpty(typedName.NamespaceName) OrElse licensePayloadName.NamespaceName = typedName.NamespaceName)
  End Function

  Private Shared Function ParseRawName(rawName As String) As Name
    ' Splitting on both braces and dropping empty entries turns "{urn:a}License" into ["urn:a",
    ' "License"], and turns "License" into a single item.
    Dim splitItems As String() = rawName.Split("{}".ToArray(), StringSplitOptions.RemoveEmptyEntries)

    Dim localName As String = Nothing
    Dim namespaceName As String = Nothing

    If splitItems.Count = 1 Then
      localName = rawName
      namespaceName = ""
    ElseIf splitItems.Count = 2 Then
      localName = splitItems(1)
      namespaceName = splitItems(0)
    Else
      Throw New LicenseTypeException(
          $"Could not identify and split the name of the xml payloads: '{rawName}'.")
    End If

    Return New Name() With {.LocalName = localName, .NamespaceName = namespaceName}
  End Function

  Private Structure Name
    Public Property LocalName As String
    Public Property NamespaceName As String
  End Structure
End Class
