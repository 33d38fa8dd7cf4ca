''' <summary>
''' Splits a delimited text line into column strings and counts its columns, with a one-character
''' separator passed in by the caller. The split writes either into an array the caller has already
''' sized or into one grown with ReDim Preserve as columns are found, and it reports how many
''' columns it wrote. A self-test first splits a semicolon line into a fixed four-slot array. Only
''' if that passes does it split a comma line into an array that starts as Nothing.
''' </summary>
Module CSV_Functions

    ''' <summary>
    ''' A line with n separators gives n+1 columns, counting empty text between separators: "a;;b"
    ''' gives "a", "", "b" and ";a" gives "", "a". An empty line gives 0 columns. With addDynamic
    ''' False, the array must already have a slot for every column or an index error is thrown. With
    ''' True, it ends exactly columnCount long.
    ''' </summary>
    Public Sub CSV_Functions_SplitCSVColumns(ByRef csvFileLine As String, ByRef csvFileLineColumns() As String, ByRef csvFileLineColumnCount As Integer, _
                                                addDynamic As Boolean, separatorCharacter As String)
        Dim currentLineItemIndex As Integer
        Dim currentLineColumn As String
        Dim separatorFound As Boolean

        currentLineItemIndex = 0
        csvFileLineColumnCount = 0
        While currentLineItemIndex < csvFileLine.Length
            currentLineColumn = ""
            separatorFound = False
            While Not currentLineItemIndex >= csvFileLine.Length And Not separatorFound
                ' A Char is compared with the separator string, so only a one-character separator
                ' can ever match.
                If csvFileLine(currentLineItemIndex) <> separatorCharacter Then
                    currentLineColumn = currentLineColumn & csvFileLine(currentLineItemIndex)
                    currentLineItemIndex += 1
                Else
                    separatorFound = True
                End If
            End While
            ' Steps over the separator that ended the column, or past the end when the line ran
            ' out.
            currentLineItemIndex += 1
            If addDynamic Then
                ReDim Preserve csvFileLineColumns(csvFileLineColumnCount)
            End If
            csvFileLineColumns(csvFileLineColumnCount) = currentLineColumn
            csvFileLineColumnCount += 1
        End While

        ' A trailing separator ends the outer loop with the index at the line length and
        ' separatorFound set, so one more empty column is added: "a;b;" gives "a", "b", "". A line
        ' that ends in text leaves separatorFound False and adds nothing.
        If currentLineItemIndex = csvFileLine.Length And separatorFound Then
            currentLineColumn = ""
            If addDynamic Then
                ReDim Preserve csvFileLineColumns(csvFileLineColumnCount)
            End If
            csvFileLineColumns(csvFileLineColumnCount) = currentLineColumn
            csvFileLineColumnCount += 1
        End If
    End Sub

    ''' <summary>
    ''' Counts the separators plus one, so "a;b;" gives 3 and an empty line gives 1.
    ''' </summary>
    Public Function CSV_Functions_GetColumnCount(ByRef csvFileLine As String, separatorCharacter As String) As Integer
        Dim currentLineItemIndex As Integer
        Dim columnCount As Integer 

        currentLineItemIndex = 0
        columnCount = 1
        While currentLineItemIndex < csvFileLine.Length
            If csvFileLine(currentLineItemIndex) = separatorCharacter Then
                columnCount += 1
            End If
            currentLineItemIndex += 1
        End While

        CSV_Functions_GetColumnCount = columnCount
    End Function

    Public Sub CSV_Functions_Test()
        'Declare Test Data
        Dim csvTestClientControllerFile_CSVFileLineDataStandard As String = "1.2;75;Test Text;2.6"
        Dim csvTestClientControllerFile_CSVFileLineDataDynamic As String = "Test Text,345,fgh,457.89,sdf,6574"

        'Declare Variables
        Dim csvTestDataDataStatic(3) As String
        Dim csvTestDataDataDynamic() As String = Nothing
        Dim csvTestDataStaticCount As Integer
        Dim csvTestDataDynamicCount As Integer
        ' Set to each check's number before that check is made, and to 0 once every check of a
        ' test passes, so a non-zero value is the first check that failed.
        Dim testStep As Integer

        'Initialise variables
        testStep = 1

        'Do Test 1: Load a line into a static memory structure
        CSV_Functions_SplitCSVColumns(csvTestClientControllerFile_CSVFileLineDataStandard, csvTestDataDataStatic, csvTestDataStaticCount, False, STRING_CONSTANTS_SEPARATOR_CHARACTER)
        If csvTestDataStaticCount = 4 Then
            testStep = 2
            If csvTestDataDataStatic(0) = "1.2" Then
                testStep = 3
                If csvTestDataDataStatic(1) = "75" Then
                    testStep = 4
                    If csvTestDataDataStatic(2) = "Test Text" Then
                        testStep = 5
                        If csvTestDataDataStatic(3) = "2.6" Then
                            testStep = 0 'Passed all testing conditions on Test 1
                        End If
                    End If
                End If
            End If
        End If

        'Do Test 2: Load a line into a dynamic memory structure
        If testStep = 0 Then
            testStep = 6
            CSV_Functions_SplitCSVColumns(csvTestClientControllerFile_CSVFileLineDataDynamic, csvTestDataDataDynamic, csvTestDataDynamicCount, True, STRING_CONSTANTS_ITEM_SEPARATOR_CHARACTER)
            If csvTestDataDynamicCount = 6 Then
                testStep = 7
                ' Confirms that dynamic growth leaves the array exactly as long as the column
                ' count, with no spare slot.
                If csvTestDataDataDynamic.Length = 6 Then
                    testStep = 8
                    If csvTestDataDataDynamic(0) = "Test Text" Then
                        testStep = 9
                        If csvTestDataDataDynamic(1) = "345" Then
                            testStep = 10
                            If csvTestDataDataDynamic(2) = "fgh" Then
                                testStep = 11
                                If csvTestDataDataDynamic(3) = "457.89" Then
                                    testStep = 12
                                    If csvTestDataDataDynamic(4) = "sdf" Then
                                        testStep = 13
                                        If csvTestDataDataDynamic(5) = "6574" Then
                                            testStep = 0 'Passed all testing conditions on Test 2
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

End Module
