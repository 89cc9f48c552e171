Imports System.Threading

''' <summary>
''' Base of every definition retriever. AsyncGetDefinition runs GetDefinitions on the thread pool;
''' the retriever hands each definition, wrapped by _decorateDefinition, to _callback.
''' </summary>
Public MustInherit Class DefinitionRetrieverBase
    Implements IDefinitionRetriever

    Protected _sourceLocale As Utils.Locale
    Protected _callback As IDefinitionRetriever.ProgressCallback
    Protected _maxLines As Integer = 25

    Public Sub New(ByVal language As String)
        _sourceLocale = LocaleFromLanguageCode(language, False)
    End Sub

    Public MustOverride Function GetDefinitions(ByVal params As GetDefinitionParams) As Collection Implements IDefinitionRetriever.GetDefinitions

    Public Sub AsyncGetDefinition(ByVal term As String, ByVal workerId As Integer, ByVal progressCallBack As IDefinitionRetriever.ProgressCallback) Implements IDefinitionRetriever.AsyncGetDefinition
        Dim params As New GetDefinitionParams
        _callback = progressCallBack
        params.term = term
        params.workerID = workerId
        params.sourceLocale = _sourceLocale
        Utils.ThreadPool.QueueWorkItem(AddressOf _runGetDefinitions, params, Amib.Threading.WorkItemPriority.Normal)
    End Sub

    Private Function _runGetDefinitions(ByVal params As Object) As Object
        Try
            GetDefinitions(CType(params, GetDefinitionParams))
        Catch ex As StopRetrievalException
            Utils.Log("StopRetrievalException caught in " & TypeName(Me) & ". Exiting normally")
        Catch ex As Exception
            Utils.LogException(Me.GetType, System.Reflection.MethodBase.GetCurrentMethod, ex, True)
            _callback("", "", False, CType(params, GetDefinitionParams).workerID, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Lower case, as the favorites' ids are matched lower case: "youtuberetriever_en_fr".
    ''' </summary>
    Protected Overridable Function _getDefinitionId(ByVal sourceLocale As Utils.Locale, Optional ByVal targetLocale As Utils.Locale = Nothing) As String
        If targetLocale Is Nothing Then targetLocale = sourceLocale
        Return (TypeName(Me) & "_" & sourceLocale.LanguageCode & "_" & targetLocale.LanguageCode).ToLower
    End Function

    Protected Overridable Function _getDefinitionHeader(ByVal sourceLocale As Utils.Locale, ByVal targetLocale As Utils.Locale, ByVal term As String, ByVal divId As String) As String
        Dim classAttr As RetrieverClassAttribute = CType(Attribute.GetCustomAttribute(Me.GetType, GetType(RetrieverClassAttribute)), RetrieverClassAttribute)
        If classAttr Is Nothing Then Return ""
        Return "<img style='margin:2' src='" & Utils.WebRootPath & "/img/" & classAttr.ImageName & ".gif'>&nbsp;" & classAttr.DisplayName
    End Function

    Protected Overridable Function _getDefinitionFooter(ByVal sourceLocale As Utils.Locale, ByVal targetLocale As Utils.Locale, ByVal divId As String) As String
        Return ""
    End Function

    ''' <summary>
    ''' Wraps a definition in the div the page expects: header, favorite link, content, footer.
    ''' </summary>
    Protected Function _decorateDefinition(ByVal term As String, ByVal definition As String, ByVal sourceLocale As Utils.Locale, ByVal targetLocale As Utils.Locale, _
                                           Optional ByVal translatedTerm As String = "", Optional ByVal bShowFlag As Boolean = False) As String
        Dim divId As String = _getDefinitionId(sourceLocale, targetLocale)
        Dim header As String = _getDefinitionHeader(sourceLocale, targetLocale, term, divId)
        If bShowFlag Then header &= " " & FlagHTMLByLocale(targetLocale, False)
        If translatedTerm <> "" Then header &= " - " & Web.HttpUtility.HtmlEncode(translatedTerm.Replace("_", " "))
        Dim sCommand As String = If(FavoritesManager.Instance.IsDefinitionInFavorites(divId), "removefavorite", "addfavorite")
        Dim sLabel As String = If(sCommand = "addfavorite", "lblAddFavorite.Text", "lblRemoveFavorite.Text")
        Return "<div class='definition' id='" & divId & "'><div class='definitionheader'>" & header & _
               " <a class='favoritelink' href='pelbenorcmd://" & sCommand & "|" & RetrieverID & "|" & divId & "/'>" & GetResourceManager.GetString(sLabel) & "</a></div>" & _
               "<div class='definitioncontent'>" & definition & "</div>" & _getDefinitionFooter(sourceLocale, targetLocale, divId) & "</div>"
    End Function

    ''' <summary>
    ''' Stops the work of a retrieval that is no longer current, and holds it while the display
    ''' waits for "Give me more" or, for a definition that is no favorite, for the favorites.
    ''' </summary>
    Protected Sub _continueOrWait(ByVal workerId As Integer, ByVal definitionId As String)
        Dim rm As RetrievalManager = RetrievalManager.Instance
        Do
            If workerId <> rm.CurrentWorkerId Then Throw New StopRetrievalException()
            If Not rm.IsInFavorites(definitionId) AndAlso Not rm.EvtFavoritesFinished.WaitOne(200) Then Continue Do
            If rm.EvtContinueRetrieval.WaitOne(200) Then Exit Do
        Loop
        If workerId <> rm.CurrentWorkerId Then Throw New StopRetrievalException()
    End Sub

    Public ReadOnly Property RetrieverID() As String
        Get
            Return (TypeName(Me) & "_" & _sourceLocale.LanguageCode).ToLower
        End Get
    End Property

    Public ReadOnly Property IsFavorite() As Boolean
        Get
            Return FavoritesManager.Instance.IsRetrieverInFavorites(RetrieverID)
        End Get
    End Property
End Class
