''' <summary>
''' Returns its result in the collection rather than through the callback. The single item is the
''' decorated, localized no-internet notice when the connectivity check fails, and an empty string
''' otherwise.
''' </summary>
Public Class InternetCheckRetriever
    Inherits ServiceRetrieverBase


    Public Overrides Function GetDefinitions(ByVal params As GetDefinitionParams) As Collection
        Dim defn As String = ""

        Dim results As New Collection
        If Not PelbenorHTTPUtils.InternetAvailable Then
            defn = GetResourceManager.GetString("lblInternetNotFound.Text")
            defn = _decorateDefinition("", defn, LocaleFromLanguageCode("en", False), LocaleFromLanguageCode("en", False))
        End If
        results.Add(defn)

        Return results

    End Function
End Class
