''' <summary>
''' Two column positions, 0 and 1, of a unique-protocol CSV line, then COUNT.
''' </summary>
Public Enum TInputCSVFileLineUniqueProtocolColumn
    INPUT_CSV_FILE_LINE_UNIQUE_PROTOCOL_COLUMN_0 = 0
    INPUT_CSV_FILE_LINE_UNIQUE_PROTOCOL_COLUMN_1
    INPUT_CSV_FILE_LINE_UNIQUE_PROTOCOL_COLUMN_COUNT
End Enum
