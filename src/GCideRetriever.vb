Imports System.Xml.XPath
Public Class GCideRetriever
    Inherits DefinitionRetrieverBase



    ''' <summary>
    ''' Loaded once from gcide.xml under the web root on first use, then shared by every instance
    ''' and every call.
    ''' </summary>
    Private Shared _XPathDoc As XPathDocument

    Private Shared Function _getXpathDoc() As XPathDocument
        If (_XPathDoc Is Nothing) Then
            _XPathDoc = New XPathDocument( _
            CStr(Utils.WebRootPath) & "\gcide.xml")
        End If
        Return _XPathDoc
    End Function

    ''' <summary>
    ''' Quotes s as an XPath string literal. It uses single quotes unless s contains one, then
    ''' double quotes, and otherwise concat. So a'b"c becomes concat('a',"'",'b"c'), and Nothing
    ''' becomes ''.
    ''' </summary>
    Private Shared Function _xpathLiteral(ByVal s As String) As String
        If s Is Nothing Then s = ""
        If Not s.Contains("'") Then Return "'" & s & "'"
        If Not s.Contains("""") Then Return """" & s & """"
        Return "concat('" & s.Replace("'", "',""'"",'") & "')"
    End Function

    Sub New(ByVal targetLanguage As String)
        MyBase.New(targetLanguage)
    End Sub

    Public Overrides Function GetDefinitions(ByVal params As GetDefinitionParams) As Collection


        Dim targetLocale As Locale = LocaleFromLanguageCode("en", False)


        Dim navigator As XPathNavigator
        navigator = _getXpathDoc.CreateNavigator()
        Dim definition As String
        Dim term As String = params.term
        Dim paragraphNodes As XPathNodeIterator = navigator.Select("//p/hw[.=" & _xpathLiteral(term) & "]/ancestor::p")

        ' Headword matching is exact and case-sensitive, so a miss is retried once with the term
        ' in title case.
        If (paragraphNodes.Count = 0) Then
            paragraphNodes = navigator.Select("//p/hw[.=" & _xpathLiteral(PelbenorTextUtils.ToTitleCase(term)) & "]/ancestor::p")
        End If

        ' Joins the first matching paragraph with the siblings that follow it. It stops at the
        ' next sibling that opens with a headword, or at the last sibling, so one entry's senses
        ' stay together.
        If paragraphNodes.Count > 0 Then
            paragraphNodes.MoveNext()
            definition &= paragraphNodes.Current.InnerXml
            While (True)
                If Not paragraphNodes.Current.MoveToNext() Then Exit While
                If (paragraphNodes.Current.InnerXml.StartsWith("<hw>")) Then
                    Exit While
                End If
                definition &= paragraphNodes.Current.InnerXml
            End While
            definition = _decorateDefinition(term, definition, targetLocale, targetLocale)
            _callback.Invoke(definition, _getDefinitionId(targetLocale, targetLocale), False, params.workerID, False)
        Else
            ' A miss still calls back, with an empty definition under the same id.
            _callback.Invoke("", _getDefinitionId(targetLocale, targetLocale), False, params.workerID, False)
        End If
        Return New Collection
    End Function


End Class
