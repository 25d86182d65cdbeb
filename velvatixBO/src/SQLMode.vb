''' <summary>
''' Names kinds of SQL commands or results, each with an explicit integer value.
''' </summary>
Friend Enum SQLMode
    rowStamp = 8
    Int = 0
    Dec = 1
    Str = 2
    DataTable = 3
    Update = 4
    SP = 5
    SchemaTable = 6
    InsertUpdate = 7
End Enum
