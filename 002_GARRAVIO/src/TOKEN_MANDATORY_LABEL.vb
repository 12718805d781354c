''' <summary>
''' Wraps one SID_AND_ATTRIBUTES, so its layout matches that structure exactly.
''' </summary>
Friend Structure TOKEN_MANDATORY_LABEL
    Friend Label As SID_AND_ATTRIBUTES
End Structure
