''' <summary>
''' Names of layout sections; LayoutSection parses layout names into these values.
''' </summary>
Public Enum SectionNameType
    SearchandFilter = 0
    Button = 1
    AboveNonRepeater = 2
    Repeater = 3
    BelowNonRepeater = 4
    PageButtons = 5
    EmptyPanel = 6
End Enum
