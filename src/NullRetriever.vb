''' <summary>
''' Reports a single non-breaking space as the definition through the callback under the class-name
''' id, and returns an empty collection.
''' </summary>
Public Class NullRetriever
    Inherits ServiceRetrieverBase


    Public Overrides Function GetDefinitions(ByVal params As GetDefinitionParams) As Collection
        Dim defn As String = ""

        Dim results As New Collection
        _callback.Invoke("&nbsp;", _getDefinitionId(_sourceLocale), False, params.workerID, False)
        Return results

    End Function
End Class
