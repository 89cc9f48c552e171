Imports System
Imports System.Threading
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Xml
Imports Google.API.Translate

Partial Public Class Utils
#Region "Supported GUI Locales"

    ''' <summary>
    ''' A new Collection is built on every read, so callers may change the one they get. It holds
    ''' five entries in the order en, es, ru, de, fr.
    ''' </summary>
    Public Shared ReadOnly Property SupportedGUILocales() As Collection
        Get
            Dim oLocales As New Collection()
            oLocales.Add(Utils.LocaleFromLanguageCode("en", False))
            oLocales.Add(Utils.LocaleFromLanguageCode("es", False))
            oLocales.Add(Utils.LocaleFromLanguageCode("ru", False))
            oLocales.Add(Utils.LocaleFromLanguageCode("de", False))
            oLocales.Add(Utils.LocaleFromLanguageCode("fr", False))
            Return oLocales
        End Get
    End Property

#End Region

#Region "Locale class"
    ''' <summary>
    ''' All properties are read-only. Only WikiKeywords can be replaced after construction, through
    ''' SetWikiKeywords.
    ''' </summary>
    Public Class Locale
        Private _country As String
        Private _language As String
        Private _languageInNative As String
        Private _languageCode As String

        Public Enum EnumTextDirection
            LTR
            RTL
        End Enum

        Private _textDirection As EnumTextDirection

        Public Sub New(ByVal languageCode As String, ByVal language As String, ByVal languageInNative As String, ByVal country As String, ByVal textDirection As EnumTextDirection)
            _languageCode = languageCode
            _language = language
            _languageInNative = languageInNative
            _country = country
            _textDirection = textDirection
        End Sub

        Private _WikiKeywords As StructWikipediaKeywords
        Public Sub SetWikiKeywords(ByRef keywords As StructWikipediaKeywords)
            ' Assigning a structure copies it, so later changes to the caller's variable do not
            ' reach this locale even though it is passed ByRef.
            _WikiKeywords = keywords
        End Sub
        Public ReadOnly Property WikiKeywords() As StructWikipediaKeywords
            Get
                Return _WikiKeywords
            End Get
        End Property
        Public ReadOnly Property Country() As String
            Get
                Return _country
            End Get
        End Property

        Public ReadOnly Property Language() As String
            Get
                Return _language
            End Get
        End Property

        Public ReadOnly Property LanguageInNative() As String
            Get
                Return _languageInNative
            End Get
        End Property

        Public ReadOnly Property TextDirection() As EnumTextDirection
            Get
                Return _textDirection
            End Get
        End Property

        Public ReadOnly Property LanguageCode() As String
            Get
                Return _languageCode
            End Get
        End Property

    End Class
#End Region

#Region "Wikipedia keywords"
    Public Structure StructWikipediaKeywords
        Public Media As String
        Public Special As String
        Public Talk As String
        Public User As String
        Public User_talk As String
        Public Wikipedia As String
        Public Wikipedia_talk As String
        Public Image As String
        Public Image_talk As String
        Public MediaWiki As String
        Public MediaWiki_talk As String
        Public Template As String
        Public Template_talk As String
        Public Help As String
        Public Help_talk As String
        Public Category As String
        Public Category_talk As String
        Public Portal As String
        Public Portal_talk As String
        Public File As String

        ''' <summary>
        ''' When the last three names are omitted, they default to "Portal", "Portal Talk" and
        ''' "File".
        ''' </summary>
        Public Sub New(ByVal aMedia As String, ByVal aSpecial As String, ByVal aTalk As String, ByVal aUser As String, ByVal aUser_talk As String, _
                       ByVal aWikipedia As String, ByVal aWikipedia_talk As String, ByVal aImage As String, ByVal aImage_talk As String, _
                       ByVal aMediaWiki As String, ByVal aMediaWiki_talk As String, ByVal aTemplate As String, ByVal aTemplate_talk As String, _
                       ByVal aHelp As String, ByVal aHelp_talk As String, ByVal aCategory As String, ByVal aCategory_talk As String, _
                       Optional ByVal aPortal As String = "Portal", Optional ByVal aPortal_talk As String = "Portal Talk", Optional ByVal aFile As String = "File")
            Media = aMedia
            Special = aSpecial
            Talk = aTalk
            User = aUser
            User_talk = aUser_talk
            Wikipedia = aWikipedia
            Wikipedia_talk = aWikipedia_talk
            Image = aImage
            Image_talk = aImage_talk
            MediaWiki = aMediaWiki
            MediaWiki_talk = aMediaWiki_talk
            Template = aTemplate
            Template_talk = aTemplate_talk
            Help = aHelp
            Help_talk = aHelp_talk
            Category = aCategory
            Category_talk = aCategory_talk
            Portal = aPortal
            Portal_talk = aPortal_talk
            File = aFile
        End Sub
    End Structure
#End Region

    Public Shared Function FlagHTMLByLocale(ByRef l As Locale, Optional ByVal bAddParagraph As Boolean = True) As String
        Dim strPageContent As String = ""
        If bAddParagraph Then
            strPageContent = "<p>"
        End If
        ' Spaces in the country name become underscores, so "United States" resolves to
        ' flags\flag_United_States.jpg under WebRootPath. When bAddParagraph is True, the returned
        ' markup opens a <p> element and does not close it.
        strPageContent = strPageContent & "<img alt='" & l.Language & "' src='" & Utils.WebRootPath & "\flags\flag_" & l.Country.Replace(" ", "_") & ".jpg'/> "
        Return strPageContent
    End Function

    Public Shared Function FlagHTMLByCountryName(ByRef sCountry As String)

        Dim strPageContent As String = ""
        ' The fallback path sits inside a JavaScript string, so its backslashes are doubled.
        ' Otherwise sequences such as "\f" in "\flags" would be read as escapes. Clearing onerror
        ' first stops the handler from firing again if the generic flag is also missing.
        strPageContent = strPageContent & "<img alt='" & sCountry & "' src='" & Utils.WebRootPath & "\flags\flag_" & sCountry.Replace(" ", "_") & ".jpg' onerror=""this.onerror=null;this.src='" & Utils.WebRootPath.Replace("\", "\\") & "\\flags\\flag_generic.jpg'""/> "

        Return strPageContent

    End Function

#Region "Translator Language to Locale mapping"
    ''' <summary>
    ''' A code with no matching case returns Language.Unknown. Keep this table in step with
    ''' TranslateGoogleLanguageToLocale so that codes survive a round trip. "nn" maps to Norwegian
    ''' in both tables.
    ''' </summary>
    Public Shared Function TranslateLocaleToGoogleLanguage(ByVal localeToTranslate As Locale) As Google.API.Translate.Language
        Select Case localeToTranslate.LanguageCode
            Case "ar"
                Return Language.Arabic
            Case "bg"
                Return Language.Bulgarian
            Case "ca"
                Return Language.Catalan
            Case "zh"
                Return Language.Chinese
            Case "zh-cn"
                Return Language.ChineseSimplified
            Case "zh-tw"
                Return Language.ChineseTraditional
            Case "hr"
                Return Language.Croatian
            Case "cs"
                Return Language.Czech
            Case "da"
                Return Language.Danish
            Case "nl"
                Return Language.Dutch
            Case "en"
                Return Language.English
            Case "et"
                Return Language.Estonian
            Case "fil"
                Return Language.Filipino
            Case "fi"
                Return Language.Finnish
            Case "fr"
                Return Language.French
            Case "de"
                Return Language.German
            Case "el"
                Return Language.Greek
            Case "he"
                Return Language.Hebrew
            Case "hi"
                Return Language.Hindi
            Case "hu"
                Return Language.Hungarian
            Case "id"
                Return Language.Indonesian
            Case "it"
                Return Language.Italian
            Case "ja"
                Return Language.Japanese
            Case "ko"
                Return Language.Korean
            Case "lv"
                Return Language.Latvian
            Case "lt"
                Return Language.Lithuanian
            Case "nn"
                Return Language.Norwegian
            Case "fa"
                Return Language.Persian
            Case "pl"
                Return Language.Polish
            Case "pt"
                Return Language.Portuguese
            Case "ro"
                Return Language.Romanian
            Case "ru"
                Return Language.Russian
            Case "sk"
                Return Language.Slovak
            Case "sr"
                Return Language.Serbian
            Case "sl"
                Return Language.Slovenian
            Case "es"
                Return Language.Spanish
            Case "sv"
                Return Language.Swedish
            Case "th"
                Return Language.Thai
            Case "tr"
                Return Language.Turkish
            Case "uk"
                Return Language.Ukrainian
            Case "vi"
                Return Language.Vietnamese
            Case Else
                Return Language.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Languages not listed here, including Unknown, leave the code empty, and that empty code is
    ''' still passed to LocaleFromLanguageCode.
    ''' </summary>
    Public Shared Function TranslateGoogleLanguageToLocale(ByVal l As Google.API.Translate.Language) As Locale
        Dim sLocale As String = ""
        If l.Equals(Language.Arabic) Then
            sLocale = "ar"
        ElseIf l.Equals(Language.Bulgarian) Then
            sLocale = "bg"
        ElseIf l.Equals(Language.Catalan) Then
            sLocale = "ca"
        ElseIf l.Equals(Language.Chinese) Then
            sLocale = "zh"
        ElseIf l.Equals(Language.ChineseSimplified) Then
            sLocale = "zh-cn"
        ElseIf l.Equals(Language.ChineseTraditional) Then
            sLocale = "zh-tw"
        ElseIf l.Equals(Language.Croatian) Then
            sLocale = "hr"
        ElseIf l.Equals(Language.Czech) Then
            sLocale = "cs"
        ElseIf l.Equals(Language.Danish) Then
            sLocale = "da"
        ElseIf l.Equals(Language.Dutch) Then
            sLocale = "nl"
        ElseIf l.Equals(Language.English) Then
            sLocale = "en"
        ElseIf l.Equals(Language.Estonian) Then
            sLocale = "et"
        ElseIf l.Equals(Language.Filipino) Then
            sLocale = "fil"
        ElseIf l.Equals(Language.Finnish) Then
            sLocale = "fi"
        ElseIf l.Equals(Language.French) Then
            sLocale = "fr"
        ElseIf l.Equals(Language.German) Then
            sLocale = "de"
        ElseIf l.Equals(Language.Greek) Then
            sLocale = "el"
        ElseIf l.Equals(Language.Hebrew) Then
            sLocale = "he"
        ElseIf l.Equals(Language.Hindi) Then
            sLocale = "hi"
        ElseIf l.Equals(Language.Hungarian) Then
            sLocale = "hu"
        ElseIf l.Equals(Language.Indonesian) Then
            sLocale = "id"
        ElseIf l.Equals(Language.Italian) Then
            sLocale = "it"
        ElseIf l.Equals(Language.Japanese) Then
            sLocale = "ja"
        ElseIf l.Equals(Language.Korean) Then
            sLocale = "ko"
        ElseIf l.Equals(Language.Latvian) Then
            sLocale = "lv"
        ElseIf l.Equals(Language.Lithuanian) Then
            sLocale = "lt"
        ElseIf l.Equals(Language.Norwegian) Then
            sLocale = "nn"
        ElseIf l.Equals(Language.Persian) Then
            sLocale = "fa"
        ElseIf l.Equals(Language.Polish) Then
            sLocale = "pl"
        ElseIf l.Equals(Language.Portuguese) Then
            sLocale = "pt"
        ElseIf l.Equals(Language.Romanian) Then
            sLocale = "ro"
        ElseIf l.Equals(Language.Russian) Then
            sLocale = "ru"
        ElseIf l.Equals(Language.Slovak) Then
            sLocale = "sk"
        ElseIf l.Equals(Language.Serbian) Then
            sLocale = "sr"
        ElseIf l.Equals(Language.Slovenian) Then
            sLocale = "sl"
        ElseIf l.Equals(Language.Spanish) Then
            sLocale = "es"
        ElseIf l.Equals(Language.Swedish) Then
            sLocale = "sv"
        ElseIf l.Equals(Language.Thai) Then
            sLocale = "th"
        ElseIf l.Equals(Language.Turkish) Then
            sLocale = "tr"
        ElseIf l.Equals(Language.Ukrainian) Then
            sLocale = "uk"
        End If

        Return LocaleFromLanguageCode(sLocale, False)
    End Function
#End Region

    Public Shared Sub HandlePelbenorProtocol(ByVal commandLine As String)
        Dim term As String = commandLine.Substring("pelbenor://".Length)
        ' Only one trailing slash is removed. "Albert_Einstein/" becomes "Albert Einstein" after
        ' this step and the underscore step below.
        If term.EndsWith("/") Then
            term = term.Substring(0, term.Length - 1)
        End If
        term = PelbenorTextUtils.PelbenorDecodeString(term)
        ' This runs after decoding, so every underscore left in the title becomes a space.
        term = term.Replace("_", " ")
        term = term.Replace("&apos;", "'")
        RetrievalManager.Instance().RetrieveAndDisplay(term)
    End Sub
    Public Shared Sub HandlePelbenorCmdProtocol(ByVal commandLine As String)
        _handlePelbenorProtocolCommand(commandLine.Substring("pelbenorcmd://".Length, commandLine.Length - "pelbenorcmd://".Length - 1))
    End Sub

    Private Shared Sub _handlePelbenorProtocolCommand(ByVal strCommand As String)
        If strCommand.ToLower() = "showmore" Then
            Pelbenor.RetrievalManager.Instance.ShowMore()
        ElseIf strCommand.ToLower().StartsWith("addfavorite") Then
            ' The command must carry at least two "|" separated fields after its name, as in
            ' "addfavorite|a|b". Fewer fields throw IndexOutOfRangeException, and any extra fields
            ' are ignored.
            Dim vParams() As String = strCommand.Split("|"c)
            Pelbenor.FavoritesManager.Instance().AddFavorite(vParams(1), vParams(2))
        ElseIf strCommand.ToLower().StartsWith("removefavorite") Then
            Dim vParams() As String = strCommand.Split("|"c)
            Pelbenor.FavoritesManager.Instance.RemoveFavorite(vParams(1), vParams(2))
        ElseIf strCommand.ToLower() = "welcome" Then
        ElseIf strCommand.ToLower() = "showlanguages" Then
            Dim frmS = New dlgSettings()
            ' Tab index 0 is the languages page and index 1 is the sources page. These indices
            ' depend on the tab order in dlgSettings. ShowDialog blocks until the dialog closes.
            frmS.TabControl1.SelectTab(0)
            frmS.ShowDialog()
        ElseIf strCommand.ToLower() = "showsources" Then
            Dim frmS = New dlgSettings()
            frmS.TabControl1.SelectTab(1)
            frmS.ShowDialog()
        ElseIf strCommand.ToLower() = "restoreheightafterinvite" Then
            Dim oIAFM As InviteAFriendManager = New InviteAFriendManager()
            oIAFM.RestoreFormSize()
        End If
    End Sub

    Public Shared ReadOnly Property ThreadPool() As Amib.Threading.SmartThreadPool
        Get
            ' Double-checked locking makes concurrent first callers share one pool. The lock is
            ' taken only while the pool is still unset.
            If _threadPool Is Nothing Then
                SyncLock GetType(Utils)
                    If _threadPool Is Nothing Then
                        ' The arguments are idle timeout, maximum workers and minimum workers. 1 *
                        ' 60 * 1000 = 60000 ms, so idle threads above the minimum of 5 exit after
                        ' one minute, and at most 60 run at once.
                        _threadPool = New Amib.Threading.SmartThreadPool(1 * 60 * 1000, 60, 5)
                    End If
                End SyncLock
            End If
            ' This line writes a log entry on every access, not only when the pool is created.
            Utils.Log("Returning threadpool. Active: " & _threadPool.ActiveThreads & ", InUse: " & _threadPool.InUseThreads & ", Waiting: " & _threadPool.WaitingCallbacks)
            Return _threadPool
        End Get
    End Property
    Public Shared Sub TrimMemory()
        Try
            Dim proc As System.Diagnostics.Process
            proc = System.Diagnostics.Process.GetCurrentProcess
            ' Passing -1 for both sizes asks Windows to trim the process working set. Failures are
            ' logged and swallowed.
            SetProcessWorkingSetSize(proc.Handle, -1, -1)
        Catch ex As Exception
            LogException(MethodBase.GetCurrentMethod().DeclaringType(), MethodBase.GetCurrentMethod(), ex)
        End Try
    End Sub

    Public Shared Function GetDPICoefficient() As Double
        Dim dpiX As Integer
        Dim hDC As IntPtr = GetDC(New HandleRef)
        dpiX = GetDeviceCaps(hDC, 88)
        Dim success As Integer = ReleaseDC(IntPtr.Zero, hDC)
        ' 96 is the baseline Windows DPI. A reading of 120 gives 1.25 and 144 gives 1.5. The "/"
        ' operator yields a Double even though both operands are integers.
        Return dpiX / 96
    End Function


    ''' <summary>
    ''' Only the type name, method name and message are recorded, not the stack trace. Pass
    ''' bSendToServer = False where reporting would itself need the network, as InternetAvailable
    ''' does.
    ''' </summary>
    Public Shared Sub LogException(ByVal oType As Type, _
                            ByVal oMethod As MethodBase, _
                            ByVal e As Exception, _
                            Optional ByVal bSendToServer As Boolean = True)
        Dim sExceptionText As String = "Exception in " + oType.Name + "::" + oMethod.Name + ": " + e.Message
        _getLogger().Log(sExceptionText)
        If bSendToServer Then
            ServerCommunicator.Instance().ReportEvent(ServerCommunicator.EnumPelbenorEvents.Exception, sExceptionText)
        End If
    End Sub

End Class

Public Class PelbenorHTTPUtils
    Public Shared Function GetHTTPResponseXMLNavigator(ByVal sRequestURL As String, Optional bForce As Boolean = False) As System.Xml.XPath.XPathNavigator
        Dim webObj As System.Net.HttpWebResponse = GetHTTPResponseObj(sRequestURL)
        ' A failed request, already logged, gives an empty document, in which the caller finds no results.
        If webObj Is Nothing Then Return New XmlDocument().CreateNavigator()
        Dim receiveStream As System.IO.Stream = webObj.GetResponseStream()
        ' Setting XmlResolver to Nothing keeps the reader from fetching external DTDs or entities
        ' named in the response.
        Dim reader As XmlReader = New XmlTextReader(receiveStream) With {.XmlResolver = Nothing}
        Dim xmlDoc As XPath.XPathDocument
        Try
            ' XPathDocument loads the whole document into memory, so the returned navigator stays
            ' usable after the reader and response are closed below.
            xmlDoc = New XPath.XPathDocument(reader)
        Catch ex As Xml.XmlException
            Utils.LogException(MethodBase.GetCurrentMethod().DeclaringType, MethodBase.GetCurrentMethod(), ex)
            Throw ex
        Finally
            reader.Close()
            webObj.Close()
        End Try

        Dim xmlDocNavigator As XPath.XPathNavigator = xmlDoc.CreateNavigator()
        Return xmlDocNavigator
    End Function

    ''' <summary>
    ''' This returns "" on any failure, so callers cannot tell an empty page from an error.
    ''' StreamReader decodes as UTF-8 unless a byte order mark says otherwise, and it ignores the
    ''' response's charset header.
    ''' </summary>
    Public Shared Function GetHTTPResponseString(ByVal requestURL As String) As String
        Dim sourceDataTimeout As Integer = 0
        Try
            Utils.Log("in HTTPUtils::GetHTTPResponseString, requestURL = " + requestURL)
            Dim webRequestObj As System.Net.HttpWebRequest = System.Net.WebRequest.Create(requestURL)
            ' With KeepAlive off, the connection closes after each request instead of being
            ' pooled.
            webRequestObj.KeepAlive = False
            webRequestObj.UserAgent = Settings.Instance().UserAgent
            webRequestObj.Method = "GET"
            ' DefaultCredentials sends the current Windows user's credentials when the server or
            ' proxy asks for authentication.
            webRequestObj.Credentials = System.Net.CredentialCache.DefaultCredentials
            webRequestObj.Accept = "text/html, text/xml, application/xhtml+xml"
            Dim webObj As System.Net.HttpWebResponse = webRequestObj.GetResponse()
            Dim receiveStream As System.IO.Stream = webObj.GetResponseStream()
            Dim reader As System.IO.TextReader = New System.IO.StreamReader(receiveStream) 'reading as string 
            Dim readString As String = reader.ReadToEnd()
            reader.Close()
            receiveStream.Close()
            webObj.Close()
            Return readString
        Catch ex As Exception
            Utils.LogException(MethodBase.GetCurrentMethod().DeclaringType, MethodBase.GetCurrentMethod(), ex)
            Return ""
        End Try
    End Function

    Public Shared Function InternetAvailable() As Boolean
        Try
            Dim iphe As System.Net.IPHostEntry
            ' Only a DNS lookup is made. A name that resolves, from cache or otherwise, counts as
            ' online even if no HTTP request would succeed.
            iphe = System.Net.Dns.GetHostEntry("www.google.com")
            Return True
        Catch ex As Exception
            Utils.LogException(MethodBase.GetCurrentMethod().DeclaringType, MethodBase.GetCurrentMethod(), ex, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' This returns Nothing on any failure, including HTTP error statuses, which GetResponse raises
    ''' as WebException. On success the caller owns the response and must close it.
    ''' </summary>
    Public Shared Function GetHTTPResponseObj(ByVal requestURL As String) As System.Net.HttpWebResponse
        Dim sourceDataTimeout As Integer = 0
        Try
            Utils.Log("in HTTPUtils::GetHTTPResponseObj, requestURL = " + requestURL)
            Dim webRequestObj As System.Net.HttpWebRequest = System.Net.WebRequest.Create(requestURL)
            webRequestObj.UserAgent = Settings.Instance().UserAgent
            webRequestObj.KeepAlive = False
            webRequestObj.Method = "GET"
            webRequestObj.Credentials = System.Net.CredentialCache.DefaultCredentials
            webRequestObj.Accept = "text/html, text/xml, application/xhtml+xml"

            Dim webObj As System.Net.HttpWebResponse = webRequestObj.GetResponse()
            Return webObj
        Catch ex As Exception
            Utils.LogException(MethodBase.GetCurrentMethod().DeclaringType, MethodBase.GetCurrentMethod(), ex)
            Return Nothing
        End Try
    End Function

End Class
