''' <summary>
''' Knows every retriever class of the program (each class with a RetrieverClassAttribute, keyed
''' by its RegisteredRetrieverClassesEnum value) and creates them.
''' </summary>
Public Class RetrieverFactory
    Private Shared _Instance As RetrieverFactory
    Private ReadOnly _registeredClasses As New Dictionary(Of RegisteredRetrieverClassesEnum, Type)

    Private Sub New()
        For Each t As Type In GetType(RetrieverFactory).Assembly.GetTypes()
            Dim attr As RetrieverClassAttribute = CType(Attribute.GetCustomAttribute(t, GetType(RetrieverClassAttribute)), RetrieverClassAttribute)
            If attr IsNot Nothing Then _registeredClasses(attr.RegisteredClass) = t
        Next
    End Sub

    Public Shared Function Instance() As RetrieverFactory
        SyncLock GetType(RetrieverFactory)
            If _Instance Is Nothing Then _Instance = New RetrieverFactory()
        End SyncLock
        Return _Instance
    End Function

    Public Function GetRegisteredRetrieverClasses() As Dictionary(Of RegisteredRetrieverClassesEnum, Type)
        Return _registeredClasses
    End Function

    ''' <summary>
    ''' Nothing for a value that no class of this program registers.
    ''' </summary>
    Public Function CreateRetriever(ByVal retrieverClass As RegisteredRetrieverClassesEnum, ByVal language As String) As DefinitionRetrieverBase
        If Not _registeredClasses.ContainsKey(retrieverClass) Then Return Nothing
        Return CType(Activator.CreateInstance(_registeredClasses(retrieverClass), language), DefinitionRetrieverBase)
    End Function
End Class
