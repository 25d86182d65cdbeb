''' <summary>
''' Stages of a part; Ready has value zero, the enum's default.
''' </summary>
Public Enum PartStages
    KeyEntry = 1
    Amend = 2
    Ready = 0
End Enum
