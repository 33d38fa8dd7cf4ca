''' <summary>
''' Column positions in a data descriptor entry, counted from 0, with COUNT last.
''' </summary>
Public Enum TDataDescriptorEntryColumn
    DATA_DESCRIPTOR_ENTRY_COLUMN_TYPE = 0
    DATA_DESCRIPTOR_ENTRY_COLUMN_TYPE_COUNT
    DATA_DESCRIPTOR_ENTRY_COLUMN_COUNT
End Enum
