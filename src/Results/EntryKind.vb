Namespace Results
''' <summary>
''' With no values given, Named is 0 and Numbered is 1.
''' </summary>
Friend Enum EntryKind
    Named
    Numbered
End Enum
End Namespace
