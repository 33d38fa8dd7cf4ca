''' <summary>
''' Stores one CSV line as ten text columns and gives client-aware access to them: two shared
''' columns first, then a four-column block for the first client ID and a four-column block for the
''' second. GetProtocolDetails, BlankProtocolDetails and IsBlankProtocolDetails read, clear or test
''' a whole block, chosen only by whether the ID equals CLIENT_CONTROLLER_ID_1, so any other ID maps
''' to the second block. CheckWholeNumberColumn builds on GetProtocolDetails to check one block
''' column and report faults to the output text box. GetColumnForProtocol and GetUniqueProtocolData
''' pick single columns through enum offsets.
''' </summary>
Public Class CInputCSVFileLine
    ''' <summary>
    ''' Indexes 0 to 9: 0 and 1 are the shared columns, 2 to 5 belong to CLIENT_CONTROLLER_ID_1 and
    ''' 6 to 9 to the other ID.
    ''' </summary>
    Public inputCSVFileColumns(9) As String

    Public lineType As TInputCSVFileLineType

    Public testStepType As TTestStepType

    Const INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT As Integer = 2

    ''' <summary>
    ''' The caller's array must have at least four slots, since indexes 0 to 3 are always written.
    ''' </summary>
    Public Sub GetProtocolDetails(ByRef protocolDetails() As String, ByVal clientControllerId As TClientControllerId)
        'Return the column values relating to the protocol details
        If clientControllerId = TClientControllerId.CLIENT_CONTROLLER_ID_1 Then
            protocolDetails(0) = inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 0)
            protocolDetails(1) = inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 1)
            protocolDetails(2) = inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 2)
            protocolDetails(3) = inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 3)
        Else
            'Second client type
            protocolDetails(0) = inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 4)
            protocolDetails(1) = inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 5)
            protocolDetails(2) = inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 6)
            protocolDetails(3) = inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 7)
        End If
    End Sub
    ''' <summary>
    ''' Clearing a block makes IsBlankProtocolDetails return True for the same ID.
    ''' </summary>
    Public Sub BlankProtocolDetails(ByVal clientControllerId As TClientControllerId)
        'Blank protocol specific columns
        If clientControllerId = TClientControllerId.CLIENT_CONTROLLER_ID_1 Then
            inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 0) = ""
            inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 1) = ""
            inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 2) = ""
            inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 3) = ""
        Else
            'Second client type
            inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 4) = ""
            inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 5) = ""
            inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 6) = ""
            inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 7) = ""
        End If
    End Sub
    ''' <summary>
    ''' VB's = treats Nothing as equal to "", so columns never filled in also count as blank.
    ''' </summary>
    Public Function IsBlankProtocolDetails(ByVal clientControllerId As TClientControllerId) As Boolean
        'Return true if all protocol specific columns are blank
        IsBlankProtocolDetails = False

        'Check protocol specific columns
        If clientControllerId = TClientControllerId.CLIENT_CONTROLLER_ID_1 Then
            If inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 0) = "" And _
                inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 1) = "" And _
                inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 2) = "" And _
                inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 3) = "" Then

                IsBlankProtocolDetails = True
            End If
        Else
            'Second client type
            If inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 4) = "" And _
                inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 5) = "" And _
                inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 6) = "" And _
                inputCSVFileColumns(INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + 7) = "" Then

                IsBlankProtocolDetails = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns True only for blank-allowed input or a number with no decimal point that is at most
    ''' maxValue; every other outcome writes exactly one error message and returns False.
    ''' </summary>
    Public Function CheckWholeNumberColumn(ByRef clientControllerName As String, ByRef clientControllerNameColumn As String, ByVal maxValue As Double, ByVal clientControllerId As TClientControllerId, ByVal clientControllerColumn As Integer, ByVal protocolColumnCount As Integer, ByRef outputControlArray As COutputControlArray, ByVal lineNumber As Integer, ByVal canBeBlank As Boolean) As Boolean
        'Check column contains valid integer (< maxValue)
        'Return True if OK, False if not OK
        Dim columnValue As Double
        ' protocolColumnCount must be at least 4 because GetProtocolDetails writes slots 0 to 3,
        ' and this call is outside the Try, so a smaller array throws to the caller.
        Dim protocolDetails(protocolColumnCount - 1) As String

        CheckWholeNumberColumn = False

        GetProtocolDetails(protocolDetails, clientControllerId)

        Try
            ' A clientControllerColumn outside the array throws here and is reported by the Catch
            ' as invalid data.
            If protocolDetails(clientControllerColumn) = "" Then
                If canBeBlank = False Then
                    outputControlArray.outputTextBox.AddErrorMessage(clientControllerName & " test line " & lineNumber.ToString & " " & clientControllerNameColumn & " column contains no data.")
                Else
                    CheckWholeNumberColumn = True
                End If
            Else
                ' Text that is not a number, such as "12ab" or "ab", throws and is reported by
                ' the Catch below.
                columnValue = CDbl(protocolDetails(clientControllerColumn))

                ' Reached only after CDbl succeeds, so "2.5" gives the floating point message
                ' rather than the invalid data one.
                If protocolDetails(clientControllerColumn).Contains(STRING_CONSTANTS_DECIMAL_POINT) Then
                    outputControlArray.outputTextBox.AddErrorMessage(clientControllerName & " test line " & lineNumber.ToString & " " & clientControllerNameColumn & " column contains floating point data.")
                Else
                    ' The limit is inclusive: with maxValue 10, "10" passes and "11" fails.
                    If columnValue > maxValue Then
                        outputControlArray.outputTextBox.AddErrorMessage(clientControllerName & " test line " & lineNumber.ToString & " " & clientControllerNameColumn & " column contains an invalid value.")
                    Else
                        CheckWholeNumberColumn = True
                    End If 'maxValue check
                End If 'Floating point check
            End If  'Blank check
        Catch
            outputControlArray.outputTextBox.AddErrorMessage(clientControllerName & " test line " & lineNumber.ToString & " " & clientControllerNameColumn & " column contains invalid data. This line will be removed from the test.")
        End Try
    End Function
    Public Sub GetColumnForProtocol(ByVal clientControllerId As TClientControllerId, ByVal inputCSVFileLineProtocolColumn As TInputCSVFileLineProtocolColumn, ByRef columnText As String)
        'Return the text for a certain protocol specific column
        Dim columnIndex As Integer

        If clientControllerId = TClientControllerId.CLIENT_CONTROLLER_ID_1 Then
            ' For the first ID the column enum value is added after the two shared columns, e.g.
            ' value 1 gives index 3.
            columnIndex = INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + inputCSVFileLineProtocolColumn
        Else
            ' The second ID also skips the first block, whose width is taken from the enum's
            ' column count.
            columnIndex = INPUT_CSV_FILE_LINE_NON_PROTOCOL_SPECIFIC_COLUMN_COUNT + TInputCSVFileLineProtocolColumn.INPUT_CSV_FILE_LINE_PROTOCOL_COLUMN_COUNT + inputCSVFileLineProtocolColumn
        End If

        columnText = inputCSVFileColumns(columnIndex)
    End Sub
    Public Sub New()
        lineType = TInputCSVFileLineType.INPUT_CSV_FILE_LINE_TYPE_UNKNOWN
        testStepType = TTestStepType.TEST_STEP_TYPE_UNKNOWN
    End Sub
    ''' <summary>
    ''' Overwrites slots 0 and 1 of an object the caller has already created; the source columns
    ''' come from the line column enum, not the block offsets used above.
    ''' </summary>
    Public Sub GetUniqueProtocolData(ByRef inputCSVFileUniqueProtocolData As CInputCSVFileUniqueProtocolData, ByVal clientControllerId As TClientControllerId)
        If clientControllerId = TClientControllerId.CLIENT_CONTROLLER_ID_1 Then
            inputCSVFileUniqueProtocolData.inputCSVFileUniqueProtocolData(TInputCSVFileLineUniqueProtocolColumn.INPUT_CSV_FILE_LINE_UNIQUE_PROTOCOL_COLUMN_0) = inputCSVFileColumns(TInputCSVFileLineColumn.INPUT_CSV_FILE_LINE_COLUMN_PROTOCOL_1_PARAMETER_1)
            inputCSVFileUniqueProtocolData.inputCSVFileUniqueProtocolData(TInputCSVFileLineUniqueProtocolColumn.INPUT_CSV_FILE_LINE_UNIQUE_PROTOCOL_COLUMN_1) = inputCSVFileColumns(TInputCSVFileLineColumn.INPUT_CSV_FILE_LINE_COLUMN_PROTOCOL_1_PARAMETER_2)
        Else
            'Second client type
            inputCSVFileUniqueProtocolData.inputCSVFileUniqueProtocolData(TInputCSVFileLineUniqueProtocolColumn.INPUT_CSV_FILE_LINE_UNIQUE_PROTOCOL_COLUMN_0) = inputCSVFileColumns(TInputCSVFileLineColumn.INPUT_CSV_FILE_LINE_COLUMN_PROTOCOL_2_PARAMETER_1)
            inputCSVFileUniqueProtocolData.inputCSVFileUniqueProtocolData(TInputCSVFileLineUniqueProtocolColumn.INPUT_CSV_FILE_LINE_UNIQUE_PROTOCOL_COLUMN_1) = inputCSVFileColumns(TInputCSVFileLineColumn.INPUT_CSV_FILE_LINE_COLUMN_PROTOCOL_2_PARAMETER_2)
        End If
    End Sub
End Class
