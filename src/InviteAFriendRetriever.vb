''' <summary>
''' Shows an embedded invitation script in place of a definition only when the total query count is
''' a multiple of 100, and otherwise sends an empty result. English is fixed as the language, and
''' the header is the same bold service-message label the service retrievers use.
''' </summary>
Public Class InviteAFriendRetriever
    Inherits DefinitionRetrieverBase

    Const EMBED_TEMPLATE = "<script id=""invitebox-script"" type=""text/javascript"">   (function() {var ib = document.createElement('script'); ib.type = 'text/javascript'; ib.async = true;ib.src = ('https:' == document.location.protocol ? 'https://' : 'http://') + 'invitebox.com/invitation/562/invitebox.js?key=YOUR_INVITEBOX_KEY';  var s = document.getElementsByTagName('script')[0]; s.parentNode.insertBefore(ib, s);})();</script>"

    Sub New()
        MyBase.New("en")
    End Sub

    Protected Overrides Function _getDefinitionHeader(ByVal sourceLocale As Locale, ByVal targetLocale As Locale, ByVal term As String, ByVal divId As String) As String
        Return "<b>" & GetResourceManager.GetString("lblServiceMessage.Text") & "</b>"
    End Function


    Public Overrides Function GetDefinitions(ByVal params As GetDefinitionParams) As Collection

        Dim results As Collection

        ' A TotalNumQueries of 200 leaves remainder 0 and shows the script; 201 sends the empty,
        ' non-partial callback instead.
        If Settings.Instance().TotalNumQueries Mod 100 = 0 Then


            Dim definition = EMBED_TEMPLATE.Replace("%DEFINITION_ID%", _getDefinitionId(_sourceLocale, _sourceLocale))
            _continueOrWait(params.workerID, _getDefinitionId(_sourceLocale, _sourceLocale))

            _callback(definition, _getDefinitionId(_sourceLocale, _sourceLocale), True, params.workerID, True)
        Else
            _callback("", "", False, params.workerID, False)
        End If


    End Function

End Class
