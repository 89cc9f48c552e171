''' <summary>
''' Thrown inside a retriever when the retrieval it works for is no longer the current one.
''' </summary>
Public Class StopRetrievalException
    Inherits Exception
End Class
