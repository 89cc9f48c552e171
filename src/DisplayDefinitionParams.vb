''' <summary>
''' Holds the values used to display one definition: its text and id, whether more definitions, work
''' in progress or results so far exist, and whether to show full height. The parameterised
''' constructor leaves DefinitionOrdinalNumber at 0.
''' </summary>
Public Class DisplayDefinitionParams
    Public Definition As String = ""
    Public DefinitionId As String = ""
    Public DefinitionOrdinalNumber As Int32 = 0
    Public MoreDefinitionsAvailable As Boolean = False
    Public Working As Boolean = False
    Public ResultsFoundSoFar As Boolean = False
    Public ShowFullHeight As Boolean = False


    Public Sub New(ByVal sDefinition As String, ByVal sDefinitionID As String, ByVal bMoreDefinitionsavailable As Boolean, ByVal bWorking As Boolean, ByVal bResultsFoundSoFar As Boolean, ByVal bShowFullHeight As Boolean)
        Definition = sDefinition
        DefinitionId = sDefinitionID
        MoreDefinitionsAvailable = bMoreDefinitionsavailable
        Working = bWorking
        ResultsFoundSoFar = bResultsFoundSoFar
        ShowFullHeight = bShowFullHeight
    End Sub

    Public Sub New()
    End Sub

End Class
