''' <summary>
''' Reads the project's input CSV file whole and turns it into the contents of a CInputCSVFile,
''' writing progress and errors to the output text box. OpenInputCSVFile reads the bytes and hands
''' them to ExtractInputCSVFile. That method runs the stages in order: split into lines, check
''' column counts, split lines into columns, load the header from the first line, classify the
''' remaining lines, then add comments and test steps and let each in-use client check its own data.
''' Each early stage runs only while the result is still OK. The line-type list is indexed by line
''' position minus one, so it must be built before comments and test steps are taken out.
''' </summary>
Public Class CInputCSVParser

    ''' <summary>
    ''' The result is OK, FILE_EMPTY, FILE_NOT_FOUND, FOLDER_NOT_FOUND, or whatever
    ''' ExtractInputCSVFile returns. Any other exception leaves this method once the Finally block
    ''' has closed the stream.
    ''' </summary>
    Public Function OpenInputCSVFile(ByRef projectData As CProjectData, _
                                     ByRef inputCSVFile As CInputCSVFile, _
                                     ByRef outputControlArray As COutputControlArray, _
                                     ByRef clientControllerList As CClientControllerList) As TInputCSVParserResult

        Dim inputCSVFileStream As IO.FileStream = Nothing
        Dim inputCSVFileLength As Long
        Dim inputCSVFileBuffer() As Byte
        Dim inputCSVParserResult As TInputCSVParserResult

        inputCSVParserResult = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_OK

        outputControlArray.outputTextBox.StartNew("Opening input CSV file " & projectData.projectPath & projectData.projectFileName & STRING_CONSTANTS_ELLIPSIS, Color.Black)
        outputControlArray.outputTextBox.AddBlankLine()

        Try
            ' The file is opened from projectPath and projectFileName joined as they stand, with
            ' no separator added between them.
            inputCSVFileStream = New IO.FileStream(projectData.projectPath & projectData.projectFileName, IO.FileMode.Open, IO.FileAccess.Read)
            If inputCSVFileStream.Length > 0 Then
                outputControlArray.outputTextBox.AddMessage(projectData.projectFileName & " contains " & inputCSVFileStream.Length.ToString & " characters, checking now . . . . .")
                outputControlArray.outputTextBox.AddBlankLine()
                inputCSVFileLength = inputCSVFileStream.Length
                ' An upper bound of Length - 1 gives a buffer of exactly Length bytes.
                ReDim inputCSVFileBuffer(inputCSVFileLength - 1)
                inputCSVFileStream.Read(inputCSVFileBuffer, 0, inputCSVFileLength)
                inputCSVParserResult = ExtractInputCSVFile(inputCSVFileBuffer, inputCSVFileLength, projectData, inputCSVFile, outputControlArray, clientControllerList)
            Else
                ' A zero-length file is reported without parsing, and inputCSVFile keeps whatever
                ' it held before, because only ExtractInputCSVFile clears it.
                inputCSVParserResult = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_FILE_EMPTY
            End If

        Catch fileNotFound As IO.FileNotFoundException
            inputCSVParserResult = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_FILE_NOT_FOUND
            outputControlArray.outputTextBox.AddErrorMessage("Input CSV file " & _
                                                             projectData.projectPath & "\" & _
                                                             projectData.projectFileName & " not found . . . . .")
        Catch directoryNotFound As IO.DirectoryNotFoundException
            inputCSVParserResult = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_FOLDER_NOT_FOUND
            outputControlArray.outputTextBox.AddErrorMessage("Input CSV file " & _
                                                             projectData.projectPath & "\" & _
                                                             projectData.projectFileName & " path invalid . . . . .")
        Finally
            ' Runs on every path, including exceptions not caught above, so the file handle is
            ' released before any exception reaches the caller.
            If inputCSVFileStream IsNot Nothing Then inputCSVFileStream.Close()
        End Try

        Return inputCSVParserResult

    End Function

    ''' <summary>
    ''' Each stage passes its result on, and later stages are skipped once one fails. Comments and
    ''' test steps are still both added in the last block, even if one of its checks sets
    ''' MISSING_DATA.
    ''' </summary>
    Public Function ExtractInputCSVFile(ByRef inputCSVFileBuffer() As Byte, _
                                     ByVal inputCSVFileBufferLength As Integer, _
                                     ByRef projectData As CProjectData, _
                                     ByRef inputCSVFile As CInputCSVFile, _
                                     ByRef outputControlArray As COutputControlArray, _
                                     ByRef clientControllerList As CClientControllerList) As TInputCSVParserResult

        Dim inputCSVParserResult As TInputCSVParserResult
        Dim inputCSVFileLines() As String = Nothing
        Dim inputCSVFileLineCount As Integer
        Dim inputCSVFileColumns() As CInputCSVFileLine = Nothing

        inputCSVFileLineCount = 0

        ' Cleared before parsing, so after a failed parse inputCSVFile holds only what this file
        ' produced, never data from an earlier file.
        inputCSVFile.RemoveAll()

        ' Extract the lines
        inputCSVParserResult = ExtractInputCSVFileLines(inputCSVFileBuffer, inputCSVFileBufferLength, inputCSVFileLines, inputCSVFileLineCount, outputControlArray)
        ' Check the columns
        If inputCSVParserResult = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_OK Then inputCSVParserResult = CheckInputCSVFileColumns(inputCSVFileLines, inputCSVFileLineCount, outputControlArray)

        ' Get the columns from each line
        If inputCSVParserResult = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_OK Then
            ' Element 0 of the column array is the file's first line, which is parsed as the
            ' header. If AddHeaderLine fails, no line types, comments or steps are added.
            GetInputCSVFileColumns(inputCSVFileLines, inputCSVFileColumns)
            ' Convert the column strings into useful numbers and add them to the InputCSVFile
            If Not inputCSVFile.AddHeaderLine(inputCSVFileColumns(0), outputControlArray, clientControllerList) Then inputCSVParserResult = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_MISSING_DATA
        End If
        ' Work through the lines, to extract the step instructions, comments, etc
        If inputCSVParserResult = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_OK Then
            ' Determine the line types
            DetermineInputCSVFileLineTypes(inputCSVFileColumns, inputCSVFile)
            ' Add the comments
            ExtractInputCSVFileComments(inputCSVFileColumns, inputCSVFile)
            ' Add the test steps
            If Not ExtractInputCSVFileTestSteps(inputCSVFileColumns, inputCSVFile, outputControlArray) Then inputCSVParserResult = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_MISSING_DATA
            ' Each client that the header names checks its own command, register, slot or index
            ' columns.
            If Not CheckClientsUniqueTestData(inputCSVFile, outputControlArray, clientControllerList) Then inputCSVParserResult = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_MISSING_DATA
        End If
        Return inputCSVParserResult

    End Function


    ''' <summary>
    ''' Turns bytes into one character each, drops every line feed and treats each carriage return
    ''' as the end of a line. For example, bytes for "a,b" CR LF "c" become the text "a,b" CR "c",
    ''' which gives the lines "a,b" and "c", a count of 2. New lines are appended after the count
    ''' the caller passes in.
    ''' </summary>
    Public Function ExtractInputCSVFileLines(ByRef inputCSVFileBuffer() As Byte, _
                                     ByVal inputCSVFileBufferLength As Integer, _
                                     ByRef inputCSVFileLineList() As String, _
                                     ByRef inputCSVFileLineCount As Integer, _
                                     ByRef outputControlArray As COutputControlArray) As TInputCSVParserResult

        Dim i As Integer = 0
        Dim extractCSVFileLine As String = ""
        Dim extractCSVFileResult As String = ""
        Dim endOfLine As Boolean = False
        Dim inputCSVParserResult As TInputCSVParserResult

        inputCSVParserResult = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_OK

        ' Get a string from the buffer (get rid of LF)
        While i < inputCSVFileBufferLength
            ' Chr maps each single byte to one character, so a character stored in several bytes
            ' is not decoded as one.
            If inputCSVFileBuffer(i) <> STRING_CONSTANTS_LINE_FEED_CHARACTER Then extractCSVFileResult += Chr(inputCSVFileBuffer(i))
            i += 1
        End While

        ' Now the tricky bit, extract the lines of text from the string
        i = 0
        ' The loop stops only at the end of the text. Text with no line in it, such as a file of
        ' line feeds alone, is reported as empty below.
        While i < extractCSVFileResult.Length And inputCSVParserResult = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_OK
            extractCSVFileLine = ""
            endOfLine = False
            While Not endOfLine And i < extractCSVFileResult.Length
                ' If an end of string is found, then add the line to the list and continue
                If extractCSVFileResult.Chars(i) = Chr(STRING_CONSTANTS_CARRIAGE_RETURN_CHARACTER) Then
                    endOfLine = True
                    ' The array grows by one element per line, keeping the earlier lines in file
                    ' order.
                    ReDim Preserve inputCSVFileLineList(inputCSVFileLineCount)
                    ' Two carriage returns in a row store an empty line, so blank lines are kept
                    ' and counted. For example, "a" CR CR "b" gives "a", "" and "b".
                    inputCSVFileLineList(inputCSVFileLineCount) = extractCSVFileLine
                    inputCSVFileLineCount += 1
                Else
                    extractCSVFileLine += extractCSVFileResult.Chars(i)
                End If
                i += 1
            End While
        End While

        ' May be a trailing string if no CRLF, but not if >CRLF
        If extractCSVFileLine <> "" And Not endOfLine Then
            ReDim Preserve inputCSVFileLineList(inputCSVFileLineCount)
            inputCSVFileLineList(inputCSVFileLineCount) = extractCSVFileLine
            inputCSVFileLineCount += 1
        End If

        outputControlArray.outputTextBox.AddMessage("Found " & inputCSVFileLineCount.ToString & " lines, checking columns . . . . .")
        ' No lines at all, for example a file of line feeds only, is reported as FILE_EMPTY, which
        ' stops the later stages.
        If inputCSVFileLineCount = 0 Then inputCSVParserResult = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_FILE_EMPTY

        Return inputCSVParserResult

    End Function

    ''' <summary>
    ''' Checks every line rather than stopping at the first bad one, so all wrong column counts are
    ''' reported together. A line with the wrong count is accepted only when its raw text starts
    ''' with the comment marker.
    ''' </summary>
    Public Function CheckInputCSVFileColumns(ByRef inputCSVFileLineList() As String, ByVal inputCSVFileLineCount As Integer, ByRef outputControlArray As COutputControlArray) As TInputCSVParserResult

        Dim i As Integer = 0
        Dim inputCSVFileColumnCount As Integer
        Dim inputCSVParserResult As TInputCSVParserResult

        inputCSVParserResult = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_OK

        For i = 0 To inputCSVFileLineCount - 1
            ' Check number of columns
            inputCSVFileColumnCount = CSV_Functions.CSV_Functions_GetColumnCount(inputCSVFileLineList(i), STRING_CONSTANTS_SEPARATOR_CHARACTER)
            If inputCSVFileColumnCount <> TInputCSVFileLineColumn.INPUT_CSV_FILE_LINE_COLUMN_COUNT Then
                If Not inputCSVFileLineList(i).StartsWith(STRING_CONSTANTS_COMMENT) Then
                    ' The line number is 1-based. Str puts a leading space before a positive
                    ' number, which gives the space after "Line" and after the comma.
                    outputControlArray.outputTextBox.AddErrorMessage("Line" & Str(i + 1) & " has " & inputCSVFileColumnCount.ToString & " columns," & Str(TInputCSVFileLineColumn.INPUT_CSV_FILE_LINE_COLUMN_COUNT) & " expected")
                    inputCSVParserResult = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_MISSING_DATA
                End If
            End If
        Next i

        Return inputCSVParserResult

    End Function

    ''' <summary>
    ''' Works from the raw array's Length, not a separate count. Each raw line becomes a new
    ''' CInputCSVFileLine at the same index, so index 0 is still the header. The column count from
    ''' the split is not used.
    ''' </summary>
    Public Sub GetInputCSVFileColumns(ByRef inputCSVFileRawLines() As String, ByRef inputCSVFileLines() As CInputCSVFileLine)

        Dim inputCSVFileColumnCount As Integer
        Dim i As Integer
        Dim inputCSVFileLine As CInputCSVFileLine


        If inputCSVFileRawLines.Length > 0 Then
            ' Should be at least one line to process
            For i = 0 To inputCSVFileRawLines.Length - 1
                inputCSVFileLine = New CInputCSVFileLine()
                CSV_Functions.CSV_Functions_SplitCSVColumns(inputCSVFileRawLines(i), inputCSVFileLine.inputCSVFileColumns, inputCSVFileColumnCount, False, STRING_CONSTANTS_SEPARATOR_CHARACTER)
                ' The output array grows one element per line, keeping the lines already split.
                ReDim Preserve inputCSVFileLines(i)
                inputCSVFileLines(i) = inputCSVFileLine
            Next i
        End If

    End Sub

    Public Sub DetermineInputCSVFileLineTypes(ByRef inputCSVFileLines() As CInputCSVFileLine, ByRef inputCSVFile As CInputCSVFile)

        Dim i As Integer

        If inputCSVFileLines.Length > 1 Then
            ' Should at least be the header line and at least 1 test step
            For i = 1 To inputCSVFileLines.Length - 1
                ' First column determines what kind of line it is
                If inputCSVFileLines(i).inputCSVFileColumns(0).StartsWith(STRING_CONSTANTS_COMMENT) Then
                    inputCSVFile.AddLineType(TInputCSVFileLineType.INPUT_CSV_FILE_LINE_TYPE_COMMENT_LINE)
                Else
                    inputCSVFile.AddLineType(TInputCSVFileLineType.INPUT_CSV_FILE_LINE_TYPE_TEST_LINE)
                End If
            Next i
        End If

    End Sub

    Public Sub ExtractInputCSVFileComments(ByRef inputCSVFileLines() As CInputCSVFileLine, ByRef inputCSVFile As CInputCSVFile)

        Dim i As Integer

        ' inputCSVFileLineTypes(i - 1) matches line i because the types start after the header.
        ' The i + 1 passed on is the 1-based line number in the file.
        For i = 1 To inputCSVFileLines.Length - 1
            ' Select only comment lines
            If inputCSVFile.inputCSVFileLineTypes(i - 1) = TInputCSVFileLineType.INPUT_CSV_FILE_LINE_TYPE_COMMENT_LINE Then inputCSVFile.AddCommentLine(inputCSVFileLines(i), i + 1)
        Next i

    End Sub

    ''' <summary>
    ''' Looks at the two client slots named in the header. A slot is skipped when it is not in use
    ''' or its name is not found in the controller list, and AndAlso keeps the lookup from running
    ''' for unused slots. Both slots are checked even if the first one fails.
    ''' </summary>
    Private Function CheckClientsUniqueTestData(ByRef inputCSVFile As CInputCSVFile, _
                                                ByRef outputControlArray As COutputControlArray, _
                                                ByRef clientControllerList As CClientControllerList) As Boolean

        Dim i As Integer
        Dim clientController As CClientController = Nothing
        Dim allUniqueTestDataOK As Boolean = True

        For i = 0 To 1
            If inputCSVFile.inputCSVFileHeaderLine.clientInUse(i) AndAlso clientControllerList.GetClientControllerByName(inputCSVFile.inputCSVFileHeaderLine.clientNames(i), clientController) Then
                If Not clientController.CheckUniqueTestData(inputCSVFile, outputControlArray) Then allUniqueTestDataOK = False
            End If
        Next i

        Return allUniqueTestDataOK

    End Function

    ''' <summary>
    ''' Adds each test line with the header and its 1-based file line number. It keeps going after a
    ''' failure, so every bad step is reported in one pass.
    ''' </summary>
    Private Function ExtractInputCSVFileTestSteps(ByRef inputCSVFileLines() As CInputCSVFileLine, _
                                                  ByRef inputCSVFile As CInputCSVFile, _
                                                  ByRef outputControlArray As COutputControlArray) As Boolean

        Dim i As Integer
        Dim allTestStepsOK As Boolean = True

        For i = 1 To inputCSVFileLines.Length - 1
            ' Select only test lines
            If inputCSVFile.inputCSVFileLineTypes(i - 1) = TInputCSVFileLineType.INPUT_CSV_FILE_LINE_TYPE_TEST_LINE Then
                If Not inputCSVFile.AddTestLine(inputCSVFileLines(i), inputCSVFile.inputCSVFileHeaderLine, outputControlArray, i + 1) Then allTestStepsOK = False
            End If
        Next i

        Return allTestStepsOK

    End Function

End Class
