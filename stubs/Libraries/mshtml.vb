' Stand-in for the mshtml interop assembly: the three interfaces MainForm uses to read the browser's selection.
Namespace mshtml

    Public Interface IHTMLDocument2
        ReadOnly Property selection As IHTMLSelectionObject
    End Interface

    Public Interface IHTMLSelectionObject
        Function createRange() As Object
    End Interface

    Public Interface IHTMLTxtRange
        Property text As String
    End Interface

End Namespace
