' Turns an app launch URI string back into one of four typed URI objects, reversing the query
' building in AppUriBase. Create splits the string with UriBuilder and parses the query into an
' ItemType-to-value map. It then picks the subclass by an exact match on the path. Manual settings
' URIs keep the whole map, while profile URIs keep only the library profile id. An unknown path or
' parameter id raises UriFormatException.
Imports Obdedex.LogWrapper
Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Astatine.Yukon
Imports Talbelia.Devices.AccuGold.Definitions

Imports System.Collections.ObjectModel
Imports System.Web

Namespace AppUri
Friend Class AppUriFactory

    Private Shared ReadOnly _log As New Logger(GetType(AppUriFactory).FullName)

    ''' <summary>
    ''' Profile paths use only the LibraryProfileId entry, so any other parameters on them are still
    ''' checked against known ids but then dropped.
    ''' </summary>
    Public Shared Function Create(uri As String) As AppUriBase
        Dim builder As New UriBuilder(uri)
        Dim queryParams As ReadOnlyDictionary(Of ItemType, ValueBase) = ParseQueryParameters(builder.Query)
        Select Case builder.Path
            Case ViewProfileSettingsUri.UriPath
                Return New ViewProfileSettingsUri(GetLibraryProfileId(queryParams))
            Case ViewManualSettingsUri.UriPath
                Return New ViewManualSettingsUri(queryParams)
            Case ApplyProfileSettingsUri.UriPath
                Return New ApplyProfileSettingsUri(GetLibraryProfileId(queryParams))
            Case ApplyManualSettingsUri.UriPath
                Return New ApplyManualSettingsUri(queryParams)
            Case Else
                Throw New UriFormatException($"'{uri}' is no valid app URI!")
        End Select
    End Function

    Private Shared Function ParseQueryParameters(query As String) As ReadOnlyDictionary(Of ItemType, ValueBase)
        Dim params As New Dictionary(Of ItemType, ValueBase)
        Dim queries As Specialized.NameValueCollection = HttpUtility.ParseQueryString(query)
        ' HttpUtility.ParseQueryString already URL-decodes values, and a repeated key arrives as
        ' one comma-joined value.
        For Each queryKey As String In queries.AllKeys
            Dim parameterType As TypeAndUnit = GetParameterType(queryKey)
            Dim value As Object = ConvertValueType(queries(queryKey))
            ' The raw text is first narrowed to Boolean, Double or String, and then the
            ' parameter's own type builds the ValueBase from it.
            Dim parameterValue As ValueBase = parameterType.GetValue(value)
            ' If two ids resolve to the same ItemType, Add throws ArgumentException.
            params.Add(parameterType.ItemType, parameterValue)
        Next
        Return New ReadOnlyDictionary(Of ItemType, ValueBase)(params)
    End Function

    Private Shared Function GetParameterType(id As String) As TypeAndUnit
        Try
            Return TypeAndUnitDictionary.Default(id)
        Catch e As KeyNotFoundException
            ' Reports an unknown id with the same exception type Create uses for bad paths,
            ' keeping the lookup failure as the inner exception.
            Throw New UriFormatException("Unknown parameter id!", e)
        End Try
    End Function

    ''' <summary>
    ''' Boolean is tried first, so "True" or "false" become Boolean, "2.5" becomes Double 2.5 and
    ''' "abc" stays a string; "1" becomes Double 1, not True.
    ''' </summary>
    Private Shared Function ConvertValueType(value As String) As Object
        Dim booleanResult As Boolean
        If Boolean.TryParse(value, booleanResult) Then
            Return booleanResult
        End If

        Dim doubleResult As Double
        If Double.TryParse(value, doubleResult) Then
            Return doubleResult
        End If

        Return value
    End Function

    Private Shared Function GetLibraryProfileId(parameters As ReadOnlyDictionary(Of ItemType, ValueBase)) As ValueOfString
        Try
            ' A value stored under this id that is not a ValueOfString fails the cast instead of
            ' falling back.
            Return CType(parameters(ItemTypes.LibraryProfileId), ValueOfString)
        Catch e As KeyNotFoundException
            ' It is not an error to not have a profile id. It just means we will start from a blank (default/empty) profile
            _log.Warn("No profile id found! Returning empty id...", e)
            Return New ValueOfString
        End Try
    End Function
End Class

Public Class ApplyManualSettingsUri
    Inherits AppUriBase

    Friend Shared ReadOnly UriPath As String = "settings/measuring/manual/apply"

    Public Sub New(manualSettings As IReadOnlyDictionary(Of ItemType, ValueBase))
        MyBase.New(UriPath, manualSettings)
    End Sub
End Class

Public Class ViewManualSettingsUri
    Inherits AppUriBase

    Friend Shared ReadOnly UriPath As String = "settings/measuring/manual/view"

    Public Sub New(manualSettings As IReadOnlyDictionary(Of ItemType, ValueBase))
        MyBase.New(UriPath, manualSettings)
    End Sub
End Class

Public Class ApplyProfileSettingsUri
    Inherits AppUriBase

    Friend Shared ReadOnly UriPath As String = "settings/measuring/profile/apply"

    Public Sub New(profileId As ValueOfString)
        ' The map holds exactly one entry, so the string form is a single "id=escaped value" pair.
        MyBase.New(UriPath, New Dictionary(Of ItemType, ValueBase) From {{ItemTypes.LibraryProfileId, profileId}})
    End Sub
End Class

Public Class ViewProfileSettingsUri
    Inherits AppUriBase

    Friend Shared ReadOnly UriPath As String = "settings/measuring/profile/view"

    Public Sub New(profileId As ValueOfString)
        MyBase.New(UriPath, New Dictionary(Of ItemType, ValueBase) From {{ItemTypes.LibraryProfileId, profileId}})
    End Sub
End Class
End Namespace
