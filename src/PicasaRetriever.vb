Imports Google.GData
Imports Google.GData.Photos
Imports Google.GData.Client
Imports System.Threading
Imports System.Net

''' <summary>
''' Declares the retriever's names, image content type and locale-agnostic requirement through
''' RetrieverClass.
''' </summary>
<RetrieverClass("Picasa", "Picasa Pics", "picasa", EnumRetrieverContentTypes.Images, RetrieverLocaleRequirement.LocaleAgnostic, RegisteredRetrieverClassesEnum.Picasa, False)> _
Public Class PicasaRetriever
    Inherits DefinitionRetrieverBase

    Dim _picasaService As PicasaService
    ''' <summary>
    ''' Every uppercase token is replaced once per photo. CURRENT_DIV_ID is replaced last, so the
    ''' img id becomes the div id plus _IMG, which matches what the onerror and copy handlers
    ''' receive.
    ''' </summary>
    Const EMBED_TEMPLATE As String = "<div style='position:relative;'><img width=100% src='IMAGE_URL' id='CURRENT_DIV_ID_IMG' onerror='javascript:hideDiv(""CURRENT_DIV_ID"")'/><h4 class='imagecaption'><span><a href='IMAGE_PAGE_URL' class='imagecaptionspan'>VIEW_IN_BROWSER</a></span></h4><h4 class='imagecopy'><span><a href='javascript:copyImageToClipboard(""CURRENT_DIV_ID_IMG"")' class='imagecaptionspan'>COPY_IMAGE</a></span></h4></div><p><b>PHOTO_NAME</b> - AUTHOR<br/>PHOTO_SUMMARY</p>"
    ''' <summary>
    ''' $TERM$ appears twice, in the object's flashvars and in the embed's, and both get the escaped
    ''' search term.
    ''' </summary>
    Const COOLIRIS_EMBED_TEMPLATE As String = "<object id=""o""   classid=""clsid:D27CDB6E-AE6D-11cf-96B8-444553540000""   width=""100%""   height=""100%"">    <param name=""movie""      value=""http://apps.cooliris.com/embed/cooliris.swf"" />    <param name=""allowFullScreen"" value=""true"" />    <param name=""allowScriptAccess"" value=""always"" />    <param name=""flashvars""       value=""feed=api://picasaweb.google.com/?search=$TERM$&numRows=3&style=dark&tilt=10&showReflections=true&showSearch=false"" />    <embed type=""application/x-shockwave-flash""      src=""http://apps.cooliris.com/embed/cooliris.swf""      flashvars=""feed=api://picasaweb.google.com/?search=$TERM$&numRows=3&style=dark&tilt=10&showReflections=true&showSearch=false""      width=""100%""       height=""100%""       allowFullScreen=""true""      allowScriptAccess=""always"">    </embed></object>"
    Dim _evtStartTranslationThreads As ManualResetEvent

    Sub New(ByVal targetLanguage As String)
        MyBase.New(targetLanguage)
        ' One query service is created per instance and reused by every GetDefinitions call.
        _picasaService = New Google.GData.Photos.PicasaService("Pelbenor-Pelbenor-1")
    End Sub

    Public Overrides Function GetDefinitions(ByVal params As GetDefinitionParams) As Collection

        Dim term As String = params.term
        Dim workerId As Integer = params.workerID
        Dim sourceLocale As Locale = params.sourceLocale
        Dim targetLocale As Locale = params.targetLocale

        'do search with user string
        If (Settings.Instance.UseCoolirisWallPictures) Then
            ' With the wall setting on, a single embed for the escaped term is sent under the
            ' source-locale id instead of querying photos.
            Dim embedCode As String = COOLIRIS_EMBED_TEMPLATE.Replace("$TERM$", Uri.EscapeDataString(term))
            embedCode = _decorateDefinition(term, embedCode, _sourceLocale, _sourceLocale, "", True)
            _callback(embedCode, _getDefinitionId(_sourceLocale, _sourceLocale), True, params.workerID, True)
        Else
            ' Searches all public photos for the term, asking for at most ten entries.
            Dim myQuery As New PhotoQuery("http://picasaweb.google.com/data/feed/api/all")
            myQuery.Query = term
            myQuery.NumberToRetrieve = 10
            Dim myPicasaFeed As PicasaFeed = _picasaService.Query(myQuery)
            Dim photoIndex As Integer = 0
            Dim entry As PicasaEntry
            Dim translationLocale As Locale
            Dim localeEnumerator As Collections.IEnumerator
            ' Each photo is paired with the next LocaleMap entry so that its div id is distinct.
            ' The loop ends when either locales or photos run out, so ten entries and four locales
            ' send only four photos.
            localeEnumerator = LocaleMap.GetEnumerator
            For Each entry In myPicasaFeed.Entries
                If Not localeEnumerator.MoveNext Then Exit For
                Dim p As KeyValuePair(Of String, Locale) = localeEnumerator.Current
                translationLocale = p.Value
                Dim photo As New PhotoAccessor(entry)
                Dim albumQuery As New AlbumQuery(PicasaQuery.CreatePicasaUri("default"))
                albumQuery.Query = photo.AlbumId
                albumQuery.NumberToRetrieve = 1

                Dim embedCode As String = EMBED_TEMPLATE
                ' Expects at least one author and at least three thumbnails and links per entry;
                ' index 2 picks the third thumbnail and the third link.
                embedCode = embedCode.Replace("AUTHOR", WebUtility.HtmlEncode(entry.Authors(0).Name))
                embedCode = embedCode.Replace("PHOTO_NAME", WebUtility.HtmlEncode(photo.PhotoTitle))
                embedCode = embedCode.Replace("IMAGE_URL", WebUtility.HtmlEncode(entry.Media.Thumbnails(2).Url))
                embedCode = embedCode.Replace("IMAGE_PAGE_URL", WebUtility.HtmlEncode(entry.Links(2).AbsoluteUri))
                ' Resource labels are inserted as they are, while values from the feed are
                ' HTML-encoded.
                embedCode = embedCode.Replace("VIEW_IN_BROWSER", GetResourceManager.GetString("lblViewInBrowser.Text"))
                embedCode = embedCode.Replace("COPY_IMAGE", GetResourceManager.GetString("lblCopyImage.Text"))


                embedCode = embedCode.Replace("PHOTO_SUMMARY", WebUtility.HtmlEncode(photo.PhotoSummary))
                embedCode = embedCode.Replace("CURRENT_DIV_ID", _getDefinitionId(_sourceLocale, translationLocale))

                embedCode = _decorateDefinition(term, embedCode, _sourceLocale, translationLocale)

                ' Calls _continueOrWait with this div id before each partial callback, the same
                ' order the other per-item retrievers use.
                _continueOrWait(params.workerID, _getDefinitionId(_sourceLocale, translationLocale))
                _callback(embedCode, _getDefinitionId(_sourceLocale, translationLocale), True, params.workerID, True)

                photoIndex += 1
            Next
        End If
        ' This final empty, non-partial callback follows either branch, after all partial
        ' callbacks.
        _callback(String.Empty, String.Empty, False, params.workerID, False)
        Return New Collection
    End Function
End Class
