''' <summary>
''' Retrieval form states numbered from zero: start, word captured, definition, continue, end.
''' </summary>
Enum PelbenorFormState
    START_RETRIEVAL = 0
    WORD_CAPTURED
    NEW_DEFINITION
    CONTINUE_RETRIEVAL
    END_RETRIEVAL
End Enum
