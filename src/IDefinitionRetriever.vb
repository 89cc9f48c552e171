Public Interface IDefinitionRetriever
    Function GetDefinitions(ByVal params As GetDefinitionParams) As Collection
    Sub AsyncGetDefinition(ByVal term As String, ByVal workerId As Integer, ByVal progressCallBack As ProgressCallback)
    ''' <summary>
    ''' results are delivered piecewise, and hasMore tells the receiver whether further calls
    ''' follow.
    ''' </summary>
    Delegate Function ProgressCallback(ByVal results As String, ByVal definitionId As String, ByVal hasMore As Boolean, ByVal workerId As Integer, ByVal ShowFull As Boolean) As String
End Interface

''' <summary>
''' Assigning or passing this copies its fields, but evt still refers to the same event object.
''' </summary>
Public Structure GetDefinitionParams
    Dim term As String
    Dim translatedTerm As String
    Dim workerID As Integer
    Dim sourceLocale As Pelbenor.Utils.Locale
    Dim targetLocale As Pelbenor.Utils.Locale
    Dim evt As Threading.ManualResetEvent
End Structure
Enum TermInputWay
    ''' <summary>
    ''' Starts at 10, so Typed is 11 and PelbenorOpenedFromMenu is 12.
    ''' </summary>
    CapturedFromScreen = 10
    Typed
    PelbenorOpenedFromMenu
End Enum
