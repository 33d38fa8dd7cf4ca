' Parses descriptor lines into typed entries and data lines into field texts, and works out the
' size of the resulting layout in bytes, registers and items. CDataDescriptor splits a line on the
' item separator into type and count pairs. Each pair passes through a chain of recognisers (skip,
' start left, start right, bit, normal) that fill one CDataDescriptorEntry, and accepted entries
' are appended to the descriptor's array. CDataDescriptorEntry keeps its own table of type names,
' used to turn type text into the enum and back. CDataField collects field texts from data lines,
' one entry per column or one per character of a quoted column. Errors go to the output text box
' carried by the COutputControlArray passed into each parsing call.
Option Strict On
Option Explicit On
''' <summary>
''' Holds one parsed descriptor as an array of entries plus a count. The array always has at least
''' one slot, so dataDescriptorCount, not the array length, tells how many entries are valid.
''' </summary>
Public Class CDataDescriptor
    Public dataDescriptorItems() As CDataDescriptorEntry = New CDataDescriptorEntry(0) {}
    ''' <summary>
    ''' Number of valid entries in dataDescriptorItems; every loop in this class runs from zero to
    ''' this value minus one.
    ''' </summary>
    Public dataDescriptorCount As Integer = 0
    ''' <summary>
    ''' Replaces the whole descriptor with the entries on one line, reading columns two at a time as
    ''' type then count. For example, a line with TUSIGN16, 2, TFLOAT, 1 gives four columns and two
    ''' entries. Returns False if a non-empty line has an odd column count or if any pair fails. A
    ''' failing pair does not stop later pairs from being checked and added.
    ''' </summary>
    Function AddDescriptorLine(ByRef descriptorLine As String, ByRef outputControlArray As COutputControlArray, ByVal descriptorLineNumber As Integer) As Boolean
        ' Add the descriptor information to the list of descriptors in the global array
        ' There might be multiple descriptor items on a line (i.e. short format descriptors)
        Dim descriptorLineColumns() As String = Nothing
        Dim descriptorLineColumnCount As Integer
        Dim descriptorLineColumnPosition As Integer = 0
        Dim descriptorEntryLine(1) As String
        Dim quotedText As Boolean = False

        ' Reset the descriptor array and assume success
        dataDescriptorCount = 0
        ' Clearing here means each call starts a fresh descriptor; entries from earlier lines are
        ' discarded, not merged.
        ReDim dataDescriptorItems(0)
        AddDescriptorLine = True

        ' Split the line into the column entries
        descriptorLineColumnCount = CSV_Functions_GetColumnCount(descriptorLine, STRING_CONSTANTS_ITEM_SEPARATOR_CHARACTER)
        ' Pairs need an even column count; an odd count goes to the error branch before any
        ' splitting.
        If descriptorLineColumnCount Mod 2 = 0 Then
            CSV_Functions_SplitCSVColumns(descriptorLine, descriptorLineColumns, descriptorLineColumnCount, True, STRING_CONSTANTS_ITEM_SEPARATOR_CHARACTER)
            ' Steps two columns at a time; the even-count check above keeps index plus one in
            ' range.
            Do While (descriptorLineColumnPosition < descriptorLineColumnCount)
                quotedText = False
                descriptorEntryLine(0) = descriptorLineColumns(descriptorLineColumnPosition + 0)
                descriptorEntryLine(1) = descriptorLineColumns(descriptorLineColumnPosition + 1)
                ' A string pair is marked by the indicator at the start of the type column and at
                ' the end of the count column, as in a quote before TUSIGN8 and after 10. Both
                ' halves then have their double-quote characters trimmed, so the recognisers see
                ' plain text.
                If (descriptorEntryLine(0).StartsWith(STRING_CONSTANTS_STRING_INDICATOR)) And (descriptorEntryLine(1).EndsWith(STRING_CONSTANTS_STRING_INDICATOR)) Then
                    quotedText = True
                    descriptorEntryLine(0) = descriptorEntryLine(0).Trim(Chr(34))
                    descriptorEntryLine(1) = descriptorEntryLine(1).Trim(Chr(34))
                End If
                ' quotedText makes the check require TUSIGN8 and turn the entry into a STRING.
                If CheckAndAddDescriptorEntry(descriptorEntryLine, outputControlArray, descriptorLineNumber, quotedText) = False Then
                    AddDescriptorLine = False
                End If
                ' Move to the next entry on the line
                descriptorLineColumnPosition += 2
            Loop
        Else
            ' When the count is odd, an empty line raises no message and keeps the True result,
            ' leaving an empty descriptor.
            If descriptorLine <> "" Then
                outputControlArray.outputTextBox.AddErrorMessage("Line " & descriptorLineNumber.ToString & " Data Descriptor has an invalid number of separators. See user manual for the correct format.")
                AddDescriptorLine = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Builds one new entry for a pair, runs the recogniser chain on it, applies the string rule
    ''' when the pair was quoted, and appends the entry only if every step passes. The recognisers
    ''' share this entry object and the caller's column array, which they may edit. Values they set
    ''' on a pair that fails are dropped along with the entry.
    ''' </summary>
    Private Function CheckAndAddDescriptorEntry(ByRef descriptorEntryLine() As String, ByRef outputControlArray As COutputControlArray, ByVal descriptorLineNumber As Integer, ByVal isStringType As Boolean) As Boolean
        Dim processResult As TDataDescriptorEntryProcessResult
        Dim dataDescriptorEntry As New CDataDescriptorEntry

        ' Assume success
        CheckAndAddDescriptorEntry = True

        ' Check the descriptor entry against the allowed data types
        processResult = IsSkipTypeDataDescriptorEntry(descriptorEntryLine, outputControlArray, descriptorLineNumber, dataDescriptorEntry)
        ' Order matters: each recogniser returns WRONG_ENTRY_TYPE only when the pair is not its
        ' kind. IsNormalTypeDataDescriptorEntry never returns it, so it must stay last as the
        ' catch-all. Any FAILED_PROCESSING result stops the chain, and the entry is not added and
        ' fails.
        If processResult = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_WRONG_ENTRY_TYPE Then processResult = IsStartLeftTypeDataDescriptorEntry(descriptorEntryLine, outputControlArray, descriptorLineNumber, dataDescriptorEntry)
        If processResult = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_WRONG_ENTRY_TYPE Then processResult = IsStartRightTypeDataDescriptorEntry(descriptorEntryLine, outputControlArray, descriptorLineNumber, dataDescriptorEntry)
        If processResult = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_WRONG_ENTRY_TYPE Then processResult = IsBitTypeDataDescriptorEntry(descriptorEntryLine, outputControlArray, descriptorLineNumber, dataDescriptorEntry)
        If processResult = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_WRONG_ENTRY_TYPE Then processResult = IsNormalTypeDataDescriptorEntry(descriptorEntryLine, outputControlArray, descriptorLineNumber, dataDescriptorEntry)
        ' A quoted pair passes only as TUSIGN8: a quoted TUSIGN8 with count 10 becomes a STRING
        ' entry of 10 items. A quoted skip pair has type UNKNOWN, so it is rejected here.
        If processResult = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_OK Then
            ' Check if the items are strings or standard data types
            If isStringType = True Then
                CheckAndAddDescriptorEntry = CheckStringDataDescriptor(outputControlArray, descriptorLineNumber, dataDescriptorEntry)
            End If
            If CheckAndAddDescriptorEntry = True Then
                AddDescriptorEntry(dataDescriptorEntry)
                CheckAndAddDescriptorEntry = True
            End If
        Else
            CheckAndAddDescriptorEntry = False
        End If
    End Function
    ''' <summary>
    ''' Grows the array to exactly dataDescriptorCount plus one slots and fills the last one. On the
    ''' first add the preallocated slot 0 is reused, so after any add the array length equals the
    ''' count.
    ''' </summary>
    Private Sub AddDescriptorEntry(ByVal dataDescriptorEntry As CDataDescriptorEntry)
        ' Add an extra (entry)
        ReDim Preserve dataDescriptorItems(dataDescriptorCount)
        ' Copy the selected entry
        dataDescriptorItems(dataDescriptorCount) = dataDescriptorEntry
        dataDescriptorCount += 1
    End Sub
    ''' <summary>
    ''' Sums byte size times count over all entries. For TUSIGN16 x2 and TFLOAT x1 this gives 2*2 +
    ''' 4*1 = 8. Skip entries (UNKNOWN, count 0) and coils add nothing, since those types have no
    ''' byte size.
    ''' </summary>
    Public Function GetDataDescriptionLength() As Integer
        ' Calculate the total byte count for all of the field entries

        Dim descriptorPosition As Integer
        GetDataDescriptionLength = 0
        For descriptorPosition = 0 To (dataDescriptorCount - 1)
            GetDataDescriptionLength += (GetDataDescriptionTypeByteLength(dataDescriptorItems(descriptorPosition).dataDescriptorDataType) * dataDescriptorItems(descriptorPosition).dataDescriptorDataTypeCount)
        Next
    End Function
    ''' <summary>
    ''' Sums register size times count over all entries. For TUSIGN8 x3 and TDOUBLE x1 this gives
    ''' 3*1 + 1*4 = 7, because each byte-wide item takes a whole register here.
    ''' </summary>
    Public Function GetDataDescriptorRegisterLength() As Integer
        ' Calculate the total register count for all of the field entries

        Dim descriptorPosition As Integer
        Dim descriptorLength As Integer
        GetDataDescriptorRegisterLength = 0
        ' A descriptor that starts with a coil reports only that entry's count as its register
        ' length, and all later entries are ignored. The coil type itself has no size in the type
        ' tables. An empty descriptor has no item 0 and gives 0.
        If dataDescriptorCount > 0 AndAlso dataDescriptorItems(0).dataDescriptorDataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_COIL Then
            GetDataDescriptorRegisterLength = dataDescriptorItems(0).dataDescriptorDataTypeCount
        Else
            For descriptorPosition = 0 To (dataDescriptorCount - 1)
                descriptorLength = GetDataDescriptorTypeRegisterLength(dataDescriptorItems(descriptorPosition).dataDescriptorDataType)
                descriptorLength *= dataDescriptorItems(descriptorPosition).dataDescriptorDataTypeCount
                GetDataDescriptorRegisterLength += descriptorLength
            Next
        End If
    End Function
    ''' <summary>
    ''' Registers per item: 8-bit and 16-bit values and string characters take one, 32-bit values
    ''' and floats take two, and doubles take four. Any other type, including UNKNOWN and COIL,
    ''' gives 0.
    ''' </summary>
    Private Function GetDataDescriptorTypeRegisterLength(ByVal dataDescriptorDataType As TDataDescriptorDataType) As Integer
        ' Get the length (in registers) of a data type

        GetDataDescriptorTypeRegisterLength = 0
        Select Case dataDescriptorDataType
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8
                GetDataDescriptorTypeRegisterLength = 1
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                GetDataDescriptorTypeRegisterLength = 1
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32
                GetDataDescriptorTypeRegisterLength = 2
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT
                GetDataDescriptorTypeRegisterLength = 2
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE
                GetDataDescriptorTypeRegisterLength = 4
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING
                GetDataDescriptorTypeRegisterLength = 1
            Case Else
        End Select
    End Function
    ''' <summary>
    ''' Bytes per item: 1, 2 and 4 for the unsigned widths, 4 for float, 8 for double and 1 per
    ''' string character. Any other type gives 0, and GetDataDescriptionLength multiplies this by
    ''' each entry's count.
    ''' </summary>
    Public Function GetDataDescriptionTypeByteLength(ByVal dataDescriptorDataType As TDataDescriptorDataType) As Integer
        ' Get the length (in bytes) of a data profile type

        GetDataDescriptionTypeByteLength = 0
        Select Case dataDescriptorDataType
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8
                GetDataDescriptionTypeByteLength = 1
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                GetDataDescriptionTypeByteLength = 2
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32
                GetDataDescriptionTypeByteLength = 4
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT
                GetDataDescriptionTypeByteLength = 4
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE
                GetDataDescriptionTypeByteLength = 8
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING
                GetDataDescriptionTypeByteLength = 1
            Case Else
        End Select
    End Function
    ''' <summary>
    ''' Two descriptors are equal when they hold the same number of entries and each pair of entries
    ''' matches in item count and, when that count is above zero, in data type. Operation and bit
    ''' number take no part in the comparison.
    ''' </summary>
    Public Function IsEqual(ByRef compareDataDescriptor As CDataDescriptor) As Boolean
        ' Return true is the given data descriptor is equal to this one
        Dim descriptorPosition As Integer
        Dim descriptorEntryPosition As Integer
        IsEqual = False
        If dataDescriptorCount = compareDataDescriptor.dataDescriptorCount Then
            IsEqual = True
            ' The loop stops at the first pair of entries that fails to match, leaving IsEqual
            ' False; descriptorPosition starts at zero by default.
            While (descriptorPosition < dataDescriptorCount) And (IsEqual = True)
                IsEqual = False
                If dataDescriptorItems(descriptorPosition).dataDescriptorDataTypeCount = compareDataDescriptor.dataDescriptorItems(descriptorPosition).dataDescriptorDataTypeCount Then
                    descriptorEntryPosition = 0
                    IsEqual = True
                    While (descriptorEntryPosition < dataDescriptorItems(descriptorPosition).dataDescriptorDataTypeCount) And (IsEqual = True)
                        IsEqual = False
                        If dataDescriptorItems(descriptorPosition).dataDescriptorDataTypeCount = compareDataDescriptor.dataDescriptorItems(descriptorPosition).dataDescriptorDataTypeCount Then
                            If dataDescriptorItems(descriptorPosition).dataDescriptorDataType = compareDataDescriptor.dataDescriptorItems(descriptorPosition).dataDescriptorDataType Then
                                IsEqual = True
                            End If
                        End If
                        descriptorEntryPosition += 1
                    End While
                End If
                descriptorPosition += 1
            End While
        End If
    End Function
    ''' <summary>
    ''' Counts single items rather than entries: TUSIGN16 x2 plus TFLOAT x1 gives 3. Skip entries
    ''' add 0.
    ''' </summary>
    Public Function GetTotalNumberOfItems() As Integer
        ' Calculate the total number of entries in the data descriptor

        Dim descriptorPosition As Integer
        GetTotalNumberOfItems = 0
        For descriptorPosition = 0 To (dataDescriptorCount - 1)
            GetTotalNumberOfItems += dataDescriptorItems(descriptorPosition).dataDescriptorDataTypeCount
        Next
    End Function
    ''' <summary>
    ''' A pair is a skip entry only when both columns equal the ignore constant. It then gets type
    ''' UNKNOWN, count 0 and the SKIP operation, so it adds nothing to any length or item total.
    ''' </summary>
    Public Function IsSkipTypeDataDescriptorEntry(ByRef dataDescriptorEntryLine() As String, ByRef outputControlArray As COutputControlArray, ByVal lineNumber As Integer, ByRef dataDescriptorEntry As CDataDescriptorEntry) As TDataDescriptorEntryProcessResult
        ' Check if the given descriptor entry is valid skip Data Profile entry (returns true) otherwise it returns a false

        ' Assume failure of entry recognition
        IsSkipTypeDataDescriptorEntry = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_WRONG_ENTRY_TYPE

        If dataDescriptorEntryLine(0) = STRING_CONSTANTS_ITEM_IGNORE And dataDescriptorEntryLine(1) = STRING_CONSTANTS_ITEM_IGNORE Then
            dataDescriptorEntry.dataDescriptorDataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_UNKNOWN
            dataDescriptorEntry.dataDescriptorDataTypeCount = 0
            dataDescriptorEntry.dataDescriptorOperation = TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_SKIP
            IsSkipTypeDataDescriptorEntry = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_OK
        End If
    End Function
    ''' <summary>
    ''' Recognised when the count column begins with the start-left marker. Once recognised, the
    ''' result can only be OK or FAILED_PROCESSING, so a bad count or type here ends the chain
    ''' instead of falling through to the normal recogniser.
    ''' </summary>
    Public Function IsStartLeftTypeDataDescriptorEntry(ByRef dataDescriptorEntryLine() As String, ByRef outputControlArray As COutputControlArray, ByVal lineNumber As Integer, ByRef dataDescriptorEntry As CDataDescriptorEntry) As TDataDescriptorEntryProcessResult
        ' Check if the given descriptor entry is valid start left Data Profile entry (returns true) otherwise it returns a false

        IsStartLeftTypeDataDescriptorEntry = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_WRONG_ENTRY_TYPE
        If dataDescriptorEntryLine(1).StartsWith(STRING_CONSTANTS_START_LEFT) Then
            IsStartLeftTypeDataDescriptorEntry = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_FAILED_PROCESSING
            ' Removes one leading character so the count conversion sees only the number, which
            ' means the marker is taken as one character long. The edit is made in the caller's
            ' array.
            dataDescriptorEntryLine(1) = dataDescriptorEntryLine(1).Substring(1)
            If GetCountInformationForDataDescriptorEntry(dataDescriptorEntryLine, outputControlArray, lineNumber, dataDescriptorEntry) = True Then
                If GetTypeInformationForDataDescriptorEntry(dataDescriptorEntryLine, outputControlArray, lineNumber, dataDescriptorEntry) = True Then
                    dataDescriptorEntry.dataDescriptorOperation = TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_START_LEFT
                    IsStartLeftTypeDataDescriptorEntry = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_OK
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Same steps as the start-left recogniser, but with the start-right marker and the START_RIGHT
    ''' operation; start-left is tried first.
    ''' </summary>
    Public Function IsStartRightTypeDataDescriptorEntry(ByRef dataDescriptorEntryLine() As String, ByRef outputControlArray As COutputControlArray, ByVal lineNumber As Integer, ByRef dataDescriptorEntry As CDataDescriptorEntry) As TDataDescriptorEntryProcessResult
        ' Check if the given descriptor entry is valid start right Data Profile entry (returns true) otherwise it returns a false
        IsStartRightTypeDataDescriptorEntry = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_WRONG_ENTRY_TYPE
        If dataDescriptorEntryLine(1).StartsWith(STRING_CONSTANTS_START_RIGHT) Then
            IsStartRightTypeDataDescriptorEntry = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_FAILED_PROCESSING
            dataDescriptorEntryLine(1) = dataDescriptorEntryLine(1).Substring(1)
            If GetCountInformationForDataDescriptorEntry(dataDescriptorEntryLine, outputControlArray, lineNumber, dataDescriptorEntry) = True Then
                If GetTypeInformationForDataDescriptorEntry(dataDescriptorEntryLine, outputControlArray, lineNumber, dataDescriptorEntry) = True Then
                    dataDescriptorEntry.dataDescriptorOperation = TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_START_RIGHT
                    IsStartRightTypeDataDescriptorEntry = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_OK
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Recognised when the type column begins with BIT. Characters 3 and 4 hold a two-digit bit
    ''' number and the rest is the type name: BIT03TUSIGN16 with count 1 gives bit 3 of a TUSIGN16
    ''' entry.
    ''' </summary>
    Private Function IsBitTypeDataDescriptorEntry(ByRef dataDescriptorEntryLine() As String, ByRef outputControlArray As COutputControlArray, ByVal lineNumber As Integer, ByRef dataDescriptorEntry As CDataDescriptorEntry) As TDataDescriptorEntryProcessResult
        ' Check if the given descriptor entry is valid bit Data Profile entry (returns true) otherwise it returns a false
        Dim entryText As String
        Dim typeNameText As String
        Dim bitNumber As Byte
        Dim entryCount As Integer
        Dim bitNumberInvalid As Boolean = True

        ' Assume failure of entry recognition and processing
        IsBitTypeDataDescriptorEntry = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_WRONG_ENTRY_TYPE

        entryText = dataDescriptorEntryLine(0)
        If entryText.StartsWith("BIT") Then
            IsBitTypeDataDescriptorEntry = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_FAILED_PROCESSING
            ' At least one type character must follow the BIT prefix and the two-digit number;
            ' shorter text fails processing without a message.
            If entryText.Length > 5 Then
                typeNameText = entryText.Substring(5, entryText.Length - 5)
                ' entryText is reused for the two number characters once the type name has been
                ' taken from it.
                entryText = entryText.Substring(3, 2)
                If String_Functions_Convert_Text_To_Data(entryText, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8) = TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK Then
                    ' Converted as a Byte only after the helper has accepted the text as an 8-bit
                    ' value.
                    bitNumber = CType(entryText, Byte)
                    ' Only bits 0 to 15 are accepted; other values fail processing without a
                    ' message.
                    If bitNumber < 16 Then
                        dataDescriptorEntry.dataDescriptorBitNumber = bitNumber
                        bitNumberInvalid = False
                    End If
                End If
                ' bitNumberInvalid becomes False only when the bit number converted and is below 16.
                If bitNumberInvalid = False Then
                    If GetCountInformationForDataDescriptorEntry(dataDescriptorEntryLine, outputControlArray, lineNumber, dataDescriptorEntry) = True Then
                        ' A bit entry must have a count of exactly 1. Any other count leaves the
                        ' result at FAILED_PROCESSING, and the entry fails.
                        entryCount = CInt(dataDescriptorEntryLine(1))
                        If entryCount = 1 Then
                            ' The type column is replaced by the name after the bit number so the
                            ' shared type lookup can read it; this changes the caller's array.
                            dataDescriptorEntryLine(0) = typeNameText
                            If GetTypeInformationForDataDescriptorEntry(dataDescriptorEntryLine, outputControlArray, lineNumber, dataDescriptorEntry) = True Then
                                IsBitTypeDataDescriptorEntry = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_OK
                                dataDescriptorEntry.dataDescriptorOperation = TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_BIT
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Starts at FAILED_PROCESSING rather than WRONG_ENTRY_TYPE, so unrecognised type text ends
    ''' with the unknown-type message from the type lookup.
    ''' </summary>
    Public Function IsNormalTypeDataDescriptorEntry(ByRef dataDescriptorEntryLine() As String, ByRef outputControlArray As COutputControlArray, ByVal lineNumber As Integer, ByRef dataDescriptorEntry As CDataDescriptorEntry) As TDataDescriptorEntryProcessResult
        ' Check if the given descriptor entry is valid normal Data Profile entry (returns true) otherwise it returns a false
        IsNormalTypeDataDescriptorEntry = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_FAILED_PROCESSING
        ' The count is read before the type, so a bad count is reported and the type is never
        ' checked.
        If GetCountInformationForDataDescriptorEntry(dataDescriptorEntryLine, outputControlArray, lineNumber, dataDescriptorEntry) = True Then
            If GetTypeInformationForDataDescriptorEntry(dataDescriptorEntryLine, outputControlArray, lineNumber, dataDescriptorEntry) = True Then
                dataDescriptorEntry.dataDescriptorOperation = TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_NORMAL
                IsNormalTypeDataDescriptorEntry = TDataDescriptorEntryProcessResult.DATA_DESCRIPTOR_ENTRY_PROCESS_RESULT_OK
            End If
        End If
    End Function
    ''' <summary>
    ''' Looks the type text up in the entry's own name table. On a match it stores the type;
    ''' otherwise it reports the text with the line number and leaves the entry's type unchanged.
    ''' </summary>
    Public Function GetTypeInformationForDataDescriptorEntry(ByRef dataDescriptorEntryLine() As String, ByRef outputControlArray As COutputControlArray, ByVal lineNumber As Integer, ByRef dataDescriptorEntry As CDataDescriptorEntry) As Boolean
        ' Get the type of a data descriptor entry (returns True if successful and returns the type by reference in the dataDescriptorType)

        Dim entryType As TDataDescriptorDataType
        Dim typeText As String

        GetTypeInformationForDataDescriptorEntry = False
        typeText = dataDescriptorEntryLine(0)
        entryType = dataDescriptorEntry.GetDataDescriptorEntryType(typeText)
        If entryType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_UNKNOWN Then
            dataDescriptorEntry.dataDescriptorDataType = entryType
            GetTypeInformationForDataDescriptorEntry = True
        Else
            outputControlArray.outputTextBox.AddErrorMessage("Unknown type " & typeText & " specified on line " & lineNumber.ToString)
        End If
    End Function
    ''' <summary>
    ''' Reads the count column as an Integer. Text the conversion rejects is caught and reported
    ''' with the line number, gives False and leaves the entry's count unchanged. No range check is
    ''' made, so zero or negative values are stored as read.
    ''' </summary>
    Public Function GetCountInformationForDataDescriptorEntry(ByRef dataDescriptorEntryLine() As String, ByRef outputControlArray As COutputControlArray, ByVal lineNumber As Integer, ByRef dataDescriptorEntry As CDataDescriptorEntry) As Boolean
        ' Get the count of a data descriptor entry (returns True if successful and returns the count by reference in the dataDescriptorEntry)
        Dim dataDescriptorEntryCount As Integer

        ' Assume success
        GetCountInformationForDataDescriptorEntry = True
        Try
            dataDescriptorEntryCount = CType(dataDescriptorEntryLine(1), Integer)
        Catch
            outputControlArray.outputTextBox.AddErrorMessage("Invalid count information found in line " & lineNumber.ToString)
            GetCountInformationForDataDescriptorEntry = False
        End Try
        If GetCountInformationForDataDescriptorEntry = True Then
            dataDescriptorEntry.dataDescriptorDataTypeCount = dataDescriptorEntryCount
        End If
    End Function
    ''' <summary>
    ''' Applies to quoted pairs only. A TUSIGN8 entry is retyped as STRING and keeps its count as
    ''' the number of characters; any other type reports an error and gives False.
    ''' </summary>
    Public Function CheckStringDataDescriptor(ByRef outputControlArray As COutputControlArray, ByVal lineNumber As Integer, ByRef dataDescriptorEntry As CDataDescriptorEntry) As Boolean
        ' Checks the given type was a TUSIGN8 type

        CheckStringDataDescriptor = True
        If dataDescriptorEntry.dataDescriptorDataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8 Then
            ' Not a TUSIGN8 type
            outputControlArray.outputTextBox.AddErrorMessage("Invalid type specified for string data on " & lineNumber.ToString)
            CheckStringDataDescriptor = False
        Else
            ' Specified a string on a TUSIGN8 type
            dataDescriptorEntry.dataDescriptorDataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING
        End If
    End Function
    ''' <summary>
    ''' Re-creates the one-slot array, with the count still at zero.
    ''' </summary>
    Public Sub New()
        ' Constructor

        MyBase.New()
        ReDim dataDescriptorItems(0)
    End Sub
End Class
''' <summary>
''' One descriptor entry: data type, item count, operation kind and bit number, plus a name table
''' that turns type text into the enum and back.
''' </summary>
Public Class CDataDescriptorEntry
    ' Class for holding the program's data descriptor entry items

    Public dataDescriptorDataType As TDataDescriptorDataType
    Public dataDescriptorDataTypeCount As Integer
    ''' <summary>
    ''' Type names indexed by enum value; the constructor resizes and fills it, so each instance
    ''' holds its own copy.
    ''' </summary>
    Private dataDescriptorStrings(0) As String
    Public dataDescriptorOperation As TDataDescriptorOperation
    Public dataDescriptorBitNumber As Integer

    ''' <summary>
    ''' Compares the text with every table slot below UNKNOWN and does not stop on a match, so if
    ''' two slots held the same name, the higher index would win. Text with no match gives UNKNOWN.
    ''' </summary>
    Public Function GetDataDescriptorEntryType(ByRef dataDescriptorEntryText As String) As TDataDescriptorDataType
        ' Returns the type (if the type is known)

        Dim typeIndex As Integer = 0
        Dim typeFound As Boolean = False
        Do While (typeIndex < TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_UNKNOWN)
            If dataDescriptorEntryText = dataDescriptorStrings(typeIndex) Then
                GetDataDescriptorEntryType = CType(typeIndex, TDataDescriptorDataType)
                typeFound = True
            End If
            typeIndex += 1
        Loop
        If typeFound = False Then GetDataDescriptorEntryType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_UNKNOWN
    End Function
    ''' <summary>
    ''' Writes the name for this entry's type into the given string. For UNKNOWN or any higher
    ''' value, the string is left as the caller passed it.
    ''' </summary>
    Public Sub GetDataDescriptorTypeText(ByRef dataDescriptorTypeText As String)
        ' Get the type string for the type found

        If dataDescriptorDataType < TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_UNKNOWN Then
            dataDescriptorTypeText = dataDescriptorStrings(dataDescriptorDataType)
        End If
    End Sub
    Public Sub New()
        ' Constructor

        MyBase.New()

        ' Eight slots, indexed by enum value; any slot not assigned below stays Nothing.
        ReDim dataDescriptorStrings(7)
        dataDescriptorStrings(TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8) = "TUSIGN8"
        dataDescriptorStrings(TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16) = "TUSIGN16"
        dataDescriptorStrings(TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32) = "TUSIGN32"
        dataDescriptorStrings(TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT) = "TFLOAT"
        dataDescriptorStrings(TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE) = "TDOUBLE"
        dataDescriptorStrings(TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING) = "STRING"
        dataDescriptorStrings(TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_COIL) = "TCOIL"
        ' A new entry starts with type UNKNOWN and a zero count, so it reads as unfilled until a
        ' recogniser sets it.
        dataDescriptorDataType = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_UNKNOWN

        dataDescriptorDataTypeCount = 0
        dataDescriptorBitNumber = 0
    End Sub
End Class
''' <summary>
''' Field texts accumulate across calls to AddDataFieldLine. Only test clears them, by resizing the
''' array and zeroing the count.
''' </summary>
Public Class CDataField
    ' Class for holding the application's data field information

    Public dataFieldEntries() As CDataFieldEntry = New CDataFieldEntry(0) {}
    Public dataFieldEntryCount As Integer = 0
    ''' <summary>
    ''' Splits a data line on the item separator. A column that starts with the string indicator is
    ''' stripped of double quotes and stored one character per entry, so a quoted AB gives entries A
    ''' and B. Any other column is stored whole.
    ''' </summary>
    Public Sub AddDataFieldLine(ByRef dataFieldLine As String)
        ' Add a line of data field to the current data field entries

        Dim dataFieldLineColumns() As String = Nothing
        Dim dataFieldLineColumnCount As Integer
        Dim dataFieldColumnPosition As Integer
        Dim dataFieldEntryEditPosition As Integer

        CSV_Functions_SplitCSVColumns(dataFieldLine, dataFieldLineColumns, dataFieldLineColumnCount, True, STRING_CONSTANTS_ITEM_SEPARATOR_CHARACTER)
        For dataFieldColumnPosition = 0 To (dataFieldLineColumnCount - 1)
            If dataFieldLineColumns(dataFieldColumnPosition).StartsWith(STRING_CONSTANTS_STRING_INDICATOR) Then
                ' Trim(Chr(34)) removes every leading and trailing double quote, not just one at
                ' each end.
                dataFieldLineColumns(dataFieldColumnPosition) = dataFieldLineColumns(dataFieldColumnPosition).Trim(Chr(34))
                For dataFieldEntryEditPosition = 0 To (dataFieldLineColumns(dataFieldColumnPosition).Length - 1)
                    AddDataFieldEntry(dataFieldLineColumns(dataFieldColumnPosition).Chars(dataFieldEntryEditPosition))
                Next
            Else
                AddDataFieldEntry(dataFieldLineColumns(dataFieldColumnPosition))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Uses the same growth scheme as the descriptor array: slot 0 is reused on the first add, and
    ''' after that the array length equals the count.
    ''' </summary>
    Public Sub AddDataFieldEntry(ByRef dataFieldEntryText As String)
        ' Add a new data field entry

        ' Add an extra item
        ReDim Preserve dataFieldEntries(dataFieldEntryCount)
        dataFieldEntries(dataFieldEntryCount) = New CDataFieldEntry
        dataFieldEntries(dataFieldEntryCount).dataFieldEntryText = dataFieldEntryText
        dataFieldEntryCount += 1
    End Sub
    Public Sub New()
        ' Constructor

        MyBase.New()
    End Sub
    ''' <summary>
    ''' Self-check of AddDataFieldLine over three inputs. Each check runs only while the earlier
    ''' ones passed, so testPassed ends as the number of the first failing check, or 0 when all
    ''' pass. It works on this instance's own entries and leaves the last case's entries in place.
    ''' </summary>
    Public Sub test()
        ' Test data field and data descriptor
        Dim testPassed As Integer = 0

        ' An unquoted column containing spaces stays one entry; only quoted columns are split into
        ' characters.
        AddDataFieldLine("57.5,200,This is a string entry,378")
        If testPassed = 0 Then
            If dataFieldEntryCount <> 4 Then testPassed = 1
        End If
        If testPassed = 0 Then
            If dataFieldEntries(0).dataFieldEntryText <> "57.5" Then testPassed = 2
        End If
        If testPassed = 0 Then
            If dataFieldEntries(1).dataFieldEntryText <> "200" Then testPassed = 3
        End If
        If testPassed = 0 Then
            If dataFieldEntries(2).dataFieldEntryText <> "This is a string entry" Then testPassed = 4
        End If
        If testPassed = 0 Then
            ' Compared as a number, so this check needs the text to convert to Double.
            If CType(dataFieldEntries(3).dataFieldEntryText, Double) <> 378 Then testPassed = 5
        End If

        ' Resetting the array and the count by hand clears the entries before the next case.
        ReDim dataFieldEntries(0)
        dataFieldEntryCount = 0
        AddDataFieldLine("1")
        If testPassed = 0 Then
            If dataFieldEntryCount <> 1 Then testPassed = 6
        End If
        If testPassed = 0 Then
            If dataFieldEntries(0).dataFieldEntryText <> "1" Then testPassed = 7
        End If

        ReDim dataFieldEntries(0)
        dataFieldEntryCount = 0
        AddDataFieldLine("7639.92")
        If testPassed = 0 Then
            If dataFieldEntryCount <> 1 Then testPassed = 8
        End If
        If testPassed = 0 Then
            If dataFieldEntries(0).dataFieldEntryText <> "7639.92" Then testPassed = 9
        End If

    End Sub
End Class
''' <summary>
''' Holds the text of one data field, or of one character of a quoted field.
''' </summary>
Public Class CDataFieldEntry
    ' Class for holding a program's data field entry items
    Public dataFieldEntryText As String = ""
    Public Sub New()
        ' Constructor

        MyBase.New()
    End Sub

End Class
