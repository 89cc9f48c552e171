''' <summary>
''' Callback codes numbered from 1, so shared names sit one above PelbenorFormState.
''' </summary>
Enum RetrievalProcessCallbacks
    START_RETRIEVAL = 1
    WORD_CAPTURED
    NEW_DEFINITION
    CONTINUE_RETRIEVAL
    END_RETRIEVAL
    HIDE_FORM
    PROGRAM_NOT_SUPPORTED
End Enum
