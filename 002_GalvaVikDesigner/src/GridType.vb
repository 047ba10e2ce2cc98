''' <summary>
''' Kinds of designer grid, each mapped to its own prototype layout file.
''' </summary>
Public Enum GridType
    TableControlDataView = 0
    RecordControlDataView = 1
    Button = 2
    SearchandFilter = 3
    PageButton = 4
    EmptyPanel = 5
End Enum
