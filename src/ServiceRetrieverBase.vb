''' <summary>
''' Base for the service-message retrievers. It fixes English as the source language, uses the
''' runtime class name as the definition id whatever the locales, and heads every definition with
''' the bold localized service-message label.
''' </summary>
Public MustInherit Class ServiceRetrieverBase
    Inherits DefinitionRetrieverBase


    Sub New()
        MyBase.New("en")
    End Sub

    Protected Overrides Function _getDefinitionId(ByVal sourceLocale As Locale, Optional ByVal targetLocale As Locale = Nothing) As String
        Return TypeName(Me)
    End Function

    Protected Overrides Function _getDefinitionHeader(ByVal sourceLocale As Locale, ByVal targetLocale As Locale, ByVal term As String, ByVal divId As String) As String
        Return "<b>" & GetResourceManager.GetString("lblServiceMessage.Text") & "</b>"
    End Function
End Class
