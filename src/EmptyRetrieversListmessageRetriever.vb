''' <summary>
''' Reads a fixed localized notice from the resources, decorates it with English as both locales,
''' and sends it through the callback under the class-name id. The returned collection stays empty.
''' </summary>
Public Class EmptyRetrieversListmessageRetriever
    Inherits ServiceRetrieverBase


    Public Overrides Function GetDefinitions(ByVal params As GetDefinitionParams) As Collection
        Dim defn As String = ""

        Dim results As New Collection
        defn = GetResourceManager.GetString("lblEmptyRetrieversListMessage.Text")
        defn = _decorateDefinition("", defn, LocaleFromLanguageCode("en", False), LocaleFromLanguageCode("en", False))
        _callback.Invoke(defn, _getDefinitionId(_sourceLocale), False, params.workerID, False)
        Return results

    End Function
End Class
