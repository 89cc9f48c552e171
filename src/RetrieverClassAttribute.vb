''' <summary>
''' Marks a class as a definition retriever the program can offer: RetrieverFactory registers
''' every class carrying it under its RegisteredClass value.
''' </summary>
<AttributeUsage(AttributeTargets.Class, Inherited:=False)> _
Public Class RetrieverClassAttribute
    Inherits Attribute

    Public ReadOnly Property Name As String
    Public ReadOnly Property DisplayName As String
    Public ReadOnly Property ImageName As String
    Public ReadOnly Property ContentType As EnumRetrieverContentTypes
    Public ReadOnly Property LocaleRequirement As RetrieverLocaleRequirement
    Public ReadOnly Property RegisteredClass As RegisteredRetrieverClassesEnum
    Public ReadOnly Property EnabledByDefault As Boolean

    Public Sub New(ByVal name As String, ByVal displayName As String, ByVal imageName As String, ByVal contentType As EnumRetrieverContentTypes, _
                   ByVal localeRequirement As RetrieverLocaleRequirement, ByVal registeredClass As RegisteredRetrieverClassesEnum, ByVal enabledByDefault As Boolean)
        Me.Name = name
        Me.DisplayName = displayName
        Me.ImageName = imageName
        Me.ContentType = contentType
        Me.LocaleRequirement = localeRequirement
        Me.RegisteredClass = registeredClass
        Me.EnabledByDefault = enabledByDefault
    End Sub
End Class
