''' <summary>
''' Keeps the retrievers of the active sources: one per target locale for a source that needs a
''' source locale, one for any other. RefreshRetrievers rebuilds them after the settings change.
''' </summary>
Public Class RetrieversManager
    Private Shared _Instance As RetrieversManager
    Private _retrievers As List(Of DefinitionRetrieverBase)

    Public Shared Function Instance() As RetrieversManager
        SyncLock GetType(RetrieversManager)
            If _Instance Is Nothing Then _Instance = New RetrieversManager()
        End SyncLock
        Return _Instance
    End Function

    Public Sub RefreshRetrievers()
        Dim retrievers As New List(Of DefinitionRetrieverBase)
        For Each attr As RetrieverClassAttribute In Settings.Instance.ActiveSources
            If (attr.LocaleRequirement And RetrieverLocaleRequirement.RequiresSourceLocale) <> 0 Then
                For Each l As Utils.Locale In Settings.Instance.TargetLocales
                    retrievers.Add(RetrieverFactory.Instance.CreateRetriever(attr.RegisteredClass, l.LanguageCode))
                Next
            Else
                retrievers.Add(RetrieverFactory.Instance.CreateRetriever(attr.RegisteredClass, "en"))
            End If
        Next
        _retrievers = retrievers
    End Sub

    Public Function GetRetrieversByType(ByVal contentType As EnumRetrieverContentTypes) As List(Of DefinitionRetrieverBase)
        If _retrievers Is Nothing Then RefreshRetrievers()
        Return _retrievers.FindAll(Function(r) CType(Attribute.GetCustomAttribute(r.GetType, GetType(RetrieverClassAttribute)), RetrieverClassAttribute).ContentType = contentType)
    End Function
End Class
