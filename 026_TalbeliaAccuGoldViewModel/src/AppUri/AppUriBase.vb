Imports Obdedex.MeasurementFramework.Types
Imports Obdedex.MeasurementFramework.Values
Imports Talbelia.Astatine.Yukon

Namespace AppUri
Public MustInherit Class AppUriBase

    Private ReadOnly _internalUri As Uri
    ''' <summary>
    ''' Should contain mapped adjustability/parameter ids as keys and appropriate values
    ''' </summary>
    Public ReadOnly Property QueryParameters As IReadOnlyDictionary(Of ItemType, ValueBase)

    Protected Sub New(uriPath As String, queryParameters As IReadOnlyDictionary(Of ItemType, ValueBase))
        Me.New(CreateInternalUri(uriPath, queryParameters), queryParameters)
    End Sub

    Private Shared Function CreateInternalUri(uriPath As String, queryParameters As IReadOnlyDictionary(Of ItemType, ValueBase)) As Uri
        ' UriBuilder needs the extra value to start with "?" (or "#"), so the query is passed with
        ' its leading "?". An empty dictionary gives just "?".
        Dim builder As New UriBuilder(UriScheme, String.Empty, 0, uriPath, CreateInternalUriQuery(queryParameters))
        Return builder.Uri
    End Function

    ''' <summary>
    ''' Builds "?id1=v1&amp;id2=v2" in dictionary order. Ids are inserted as they are; values are
    ''' URL encoded.
    ''' </summary>
    Private Shared Function CreateInternalUriQuery(parameters As IReadOnlyDictionary(Of ItemType, ValueBase)) As String
        Dim query As String = "?"
        For Each param As KeyValuePair(Of ItemType, ValueBase) In parameters
            ' AppUriFactory.GetParameterType turns this key back into the item type, so the two
            ' lookups must stay in step.
            Dim paramId As String = TypeAndUnitDictionary.Default.GetItemTypeKey(param.Key)
            ' A value with no data gives an empty value, as in "id=".
            Dim paramValue As String = Uri.EscapeDataString(If(param.Value.Data?.ToString(), String.Empty))
            Dim part As String = $"{paramId}={paramValue}&"
            query &= part
        Next

        ' Removes only the trailing "&". The leading "?" is kept. Example: "?a=1&b=true&" becomes
        ' "?a=1&b=true".
        Return query.Trim("&"c)
    End Function

    Private Sub New(internalUri As Uri, queryParameters As IReadOnlyDictionary(Of ItemType, ValueBase))
        _internalUri = internalUri
        _QueryParameters = queryParameters
    End Sub

#Region "Constants"

    ''' <summary> Static schema identifier to be used in all app launch uris. </summary>
    Private Shared ReadOnly UriScheme As String = "Accu-Gold3"
#End Region

    ''' <summary> Conversion to URI formatted string. </summary>
    Public Overrides Function ToString() As String
        Return _internalUri.AbsoluteUri
    End Function
End Class

End Namespace
