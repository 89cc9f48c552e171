''' <summary>
''' Gives each derived contract an XML round trip through XmlSerializer. Serialize writes the
''' instance's runtime type to a string. The shared Deserialize reads a string back as T, rejects
''' null or empty input with ArgumentNullException, and wraps any parse failure in
''' InvalidOperationException.
''' </summary>
<Serializable> _
Public MustInherit Class ContractBase(Of T)

    Public Sub New()
    End Sub

    Public Function Serialize() As String
        ' Uses the runtime type, so the fields of a subclass are also written.
        Dim serializer As New Xml.Serialization.XmlSerializer(Me.GetType())

        Using textWriter As New IO.StringWriter()
            serializer.Serialize(textWriter, Me)
            textWriter.Flush()
            Return textWriter.ToString()
        End Using
    End Function

    Public Shared Function Deserialize(ByVal xml As String) As T
        Dim serializer As New Xml.Serialization.XmlSerializer(GetType(T))

        If String.IsNullOrEmpty(xml) Then
            Throw New ArgumentNullException("xml")
        End If

        Using textReader As New IO.StringReader(xml)
            Try
                Return DirectCast(serializer.Deserialize(textReader), T)
            Catch ex As Exception
                Throw New InvalidOperationException("Failed to create object from xml string", ex)
            End Try
        End Using
    End Function
End Class
