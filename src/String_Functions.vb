''' <summary>
''' Checks whether text can be stored as a given data-descriptor type and returns a result code
''' rather than the value; it also offers array copying and helpers that split text at the last
''' occurrence of a character. The conversion first parses the text, then range-checks the parsed
''' number for the type, and any exception on the way leaves the result at INVALID_DATA.
''' Test_String_Functions builds one batch per type, runs the batches in order through
''' Test_String_Functions_Run_Batch and stops at the first batch with a mismatch. A step counter
''' shared by reference across batches makes the returned failure number unique over the whole run,
''' with 0 meaning every entry matched.
''' </summary>
Module String_Functions

    ''' <summary>
    ''' Growable list of test entries with its own count. The array starts with one slot and
    ''' AddEntry resizes it to count+1 before writing, so after n adds it holds exactly n entries.
    ''' </summary>
    Private Class CTestStringFunctionsTestBatch
        Public testEntryCount As Integer
        Public testEntries(0) As TTestStringFunctionsTestBatchEntry

        Public Sub AddEntry(ByRef testStringText As String, testStringResult As TStringFunctionsResult, testStringType As TDataDescriptorDataType)
            ReDim Preserve testEntries(testEntryCount)
            ' The entries are structures; setting their fields through the array index changes the
            ' stored element in place, which a List of structures does not allow.
            testEntries(testEntryCount).testStringText = testStringText
            testEntries(testEntryCount).testStringResult = testStringResult
            testEntries(testEntryCount).testStringType = testStringType
            testEntryCount += 1
        End Sub

        Public Sub New()
            testEntryCount = 0
        End Sub
    End Class

    Private Structure TTestStringFunctionsTestBatchEntry
        Public testStringText As String
        Public testStringResult As TStringFunctionsResult
        Public testStringType As TDataDescriptorDataType
    End Structure

    ''' <summary>
    ''' Copies element by element up to the source length. With addDynamic, the target is resized on
    ''' every step, so it ends exactly as long as the source and a longer target is cut short; an
    ''' empty source leaves the target untouched. Without it, the target must already have enough
    ''' slots, and any slots beyond the source keep their old values.
    ''' </summary>
    Public Sub String_Functions_Copy_Array(ByRef sourceArray() As String, ByRef targetArray() As String, addDynamic As Boolean)
        Dim arrayItem As Integer

        For arrayItem = 0 To sourceArray.Length - 1
            If addDynamic Then
                ReDim Preserve targetArray(arrayItem)
            End If
            targetArray(arrayItem) = sourceArray(arrayItem)
        Next arrayItem
    End Sub

    Public Function String_Functions_Convert_Text_To_Data(ByRef sourceText As String, dataDescriptorDataType As TDataDescriptorDataType) As TStringFunctionsResult
        Dim returnValue As TStringFunctionsResult
        Dim convertedDouble As Double
        Dim convertedSingle As Single

        ' Starts as INVALID_DATA, so a type not listed below, a failed parse or any caught
        ' exception all return that code.
        returnValue = TStringFunctionsResult.STRING_FUNCTIONS_RESULT_INVALID_DATA

        Try
            Select Case dataDescriptorDataType
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32, _
                        TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_COIL
                    ' The parsed number is kept only for the range checks below; the caller gets
                    ' just the result code.
                    convertedDouble = CDbl(sourceText)
                    returnValue = TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING
                    ' A STRING entry is accepted only when the text is exactly one character long;
                    ' "" and "1.79" both give INVALID_DATA.
                    If sourceText.Length = 1 Then
                        returnValue = TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK
                    End If
            End Select
        Catch
            'Nothing to do
        End Try

        ' Range checks run only after a successful parse; STRING needs none.
        If returnValue = TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK Then
            Select Case dataDescriptorDataType
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8
                    '-128 to 255
                    If (convertedDouble > 255) Or (convertedDouble < -128) Then
                        returnValue = TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE
                    End If
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_COIL
                    ' A coil accepts only the numbers 0 and 1; because the parsed number is
                    ' compared, text such as "1.0" also passes.
                    If (convertedDouble <> 1) And (convertedDouble <> 0) Then
                        returnValue = TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE
                    End If
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                    '-32768 to 65535
                    If (convertedDouble > 65535) Or (convertedDouble < -32768) Then
                        returnValue = TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE
                    End If
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32
                    '-2147483648 to 4294967295
                    If (convertedDouble > &HFFFFFFFFUI) Or (convertedDouble < &H80000000I) Then
                        returnValue = TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE
                    End If
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT
                    ' Narrowing to Single turns a value beyond Single range into infinity, so
                    ' "403.40282347e+78" is caught by the next check.
                    convertedSingle = CSng(convertedDouble)
                    If Single.IsNaN(convertedSingle) Or Single.IsNegativeInfinity(convertedSingle) Or Single.IsPositiveInfinity(convertedSingle) Then
                        returnValue = TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE
                    End If
                    ' Catches underflow: nonzero text that narrows to 0, such as
                    ' "123.40282347e-347", gives OUT_OF_RANGE. Only the exact texts "0" and "0.0"
                    ' count as a real zero, so "0.00" also gives OUT_OF_RANGE.
                    If (sourceText <> "0") And (sourceText <> "0.0") And (convertedSingle = 0) Then
                        returnValue = TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE
                    End If
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE
                    If Double.IsNaN(convertedDouble) Or Double.IsInfinity(convertedDouble) Or Double.IsNegativeInfinity(convertedDouble) Or Double.IsPositiveInfinity(convertedDouble) Then
                        returnValue = TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE
                    End If
                    ' The same underflow rule applies to doubles: "123.40282347e-1347" parses to 0
                    ' and is rejected, and only "0" and "0.0" are accepted as zero.
                    If (sourceText <> "0") And (sourceText <> "0.0") And (convertedDouble = 0) Then
                        returnValue = TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE
                    End If
            End Select
        End If

        String_Functions_Convert_Text_To_Data = returnValue
    End Function

    ''' <summary>
    ''' Returns the text before the last occurrence of the character: "a.b.c" with '.' finds index 3
    ''' and gives "a.b". Returns "" when the character is absent or appears only at position 0.
    ''' </summary>
    Public Function String_Functions_Get_Before_Last_Instance(ByRef sourceText As String, instanceCharacter As Char) As String
        Dim index As Integer

        index = sourceText.LastIndexOf(instanceCharacter)
        If index <> -1 Then
            String_Functions_Get_Before_Last_Instance = Left(sourceText, index)
        Else
            String_Functions_Get_Before_Last_Instance = ""
        End If
    End Function

    Public Function String_Functions_Get_After_Last_Instance(ByRef sourceText As String, instanceCharacter As Char) As String
        Dim index As Integer

        index = sourceText.LastIndexOf(instanceCharacter)
        If index <> -1 Then
            ' Takes Length - index - 1 characters from the right: "a.b.c" gives 5 - 3 - 1 = 1, so
            ' "c". A character at the very end also gives "", the same as when it is absent.
            String_Functions_Get_After_Last_Instance = Right(sourceText, sourceText.Length - index - 1)
        Else
            String_Functions_Get_After_Last_Instance = ""
        End If
    End Function

    ''' <summary>
    ''' Runs the entries in order until the first mismatch, adding one to totalTestSteps for each
    ''' entry tried. It returns the running total at the failure, or 0 if all matched. With six
    ''' TUSIGN8 entries before it, a failure at the second TUSIGN16 entry returns 8.
    ''' </summary>
    Private Function Test_String_Functions_Run_Batch(ByRef testStringFunctionsBatch As CTestStringFunctionsTestBatch, ByRef totalTestSteps As Integer) As Integer
        Dim testEntryIndex As Integer
        Dim errorTestStep As Integer

        testEntryIndex = 0
        errorTestStep = 0
        While testEntryIndex < testStringFunctionsBatch.testEntryCount And errorTestStep = 0
            totalTestSteps += 1
            If String_Functions_Convert_Text_To_Data(testStringFunctionsBatch.testEntries(testEntryIndex).testStringText, testStringFunctionsBatch.testEntries(testEntryIndex).testStringType) <> testStringFunctionsBatch.testEntries(testEntryIndex).testStringResult Then
                errorTestStep = totalTestSteps
            Else
                testEntryIndex += 1
            End If
        End While

        Test_String_Functions_Run_Batch = errorTestStep
    End Function

    ''' <summary>
    ''' Returns 0 when every batch matches. Otherwise it returns the global step of the first
    ''' mismatch: 1 to 6 for TUSIGN8, 7 to 12 for TUSIGN16, 13 to 18 for TUSIGN32, 19 to 22 for
    ''' TFLOAT, 23 to 26 for TDOUBLE and 27 to 29 for STRING.
    ''' </summary>
    Public Function Test_String_Functions() As Integer
        Dim errorTestStep As Integer
        Dim totalSteps As Integer
        Dim unsignedShortByteTestBatch As CTestStringFunctionsTestBatch
        Dim unsignedIntTestBatch As CTestStringFunctionsTestBatch
        Dim unsignedLongTestBatch As CTestStringFunctionsTestBatch
        Dim floatTestBatch As CTestStringFunctionsTestBatch
        Dim doubleTestBatch As CTestStringFunctionsTestBatch
        Dim stringTestBatch As CTestStringFunctionsTestBatch

        totalSteps = 0
        errorTestStep = 0
        ' Each block runs only while no earlier batch has failed, so every later batch is skipped
        ' after the first mismatch.
        If errorTestStep = 0 Then
            unsignedShortByteTestBatch = New CTestStringFunctionsTestBatch
            With unsignedShortByteTestBatch
                .AddEntry("255", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8)
                .AddEntry("0", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8)
                .AddEntry("127", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8)
                .AddEntry("-128", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8)
                .AddEntry("256", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8)
                .AddEntry("-129", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8)
            End With
            errorTestStep = Test_String_Functions_Run_Batch(unsignedShortByteTestBatch, totalSteps)
        End If

        If errorTestStep = 0 Then
            unsignedIntTestBatch = New CTestStringFunctionsTestBatch
            With unsignedIntTestBatch
                .AddEntry("65535", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16)
                .AddEntry("0", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16)
                .AddEntry("32767", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16)
                .AddEntry("-32768", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16)
                .AddEntry("65536", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16)
                .AddEntry("-32769", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16)
            End With
            errorTestStep = Test_String_Functions_Run_Batch(unsignedIntTestBatch, totalSteps)
        End If

        If errorTestStep = 0 Then
            unsignedLongTestBatch = New CTestStringFunctionsTestBatch
            With unsignedLongTestBatch
                .AddEntry("4294967295", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32)
                .AddEntry("0", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32)
                .AddEntry("2147483647", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32)
                .AddEntry("-2147483648", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32)
                .AddEntry("4294967296", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32)
                .AddEntry("-2147483649", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32)
            End With
            errorTestStep = Test_String_Functions_Run_Batch(unsignedLongTestBatch, totalSteps)
        End If

        If errorTestStep = 0 Then
            floatTestBatch = New CTestStringFunctionsTestBatch
            With floatTestBatch
                .AddEntry("3.40282347e+38", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT)
                ' A small but normal Single value; the zero check must not mistake it for
                ' underflow.
                .AddEntry("3.40282347e-38", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT)
                .AddEntry("403.40282347e+78", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT)
                .AddEntry("123.40282347e-347", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT)
            End With
            errorTestStep = Test_String_Functions_Run_Batch(floatTestBatch, totalSteps)
        End If

        If errorTestStep = 0 Then
            doubleTestBatch = New CTestStringFunctionsTestBatch
            With doubleTestBatch
                .AddEntry("1.7976931348623157e+308", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE)
                .AddEntry("1.7976931348623157e-308", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE)
                ' The expected result is INVALID_DATA, not OUT_OF_RANGE, so this entry requires
                ' the parse itself to fail for an exponent far beyond Double range.
                .AddEntry("403.40282347e+7890", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_INVALID_DATA, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE)
                .AddEntry("123.40282347e-1347", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OUT_OF_RANGE, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE)
            End With
            errorTestStep = Test_String_Functions_Run_Batch(doubleTestBatch, totalSteps)
        End If

        If errorTestStep = 0 Then
            stringTestBatch = New CTestStringFunctionsTestBatch
            With stringTestBatch
                .AddEntry("1", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING)
                .AddEntry("1.79", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_INVALID_DATA, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING)
                .AddEntry("", TStringFunctionsResult.STRING_FUNCTIONS_RESULT_INVALID_DATA, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING)
            End With
            errorTestStep = Test_String_Functions_Run_Batch(stringTestBatch, totalSteps)
        End If

        Test_String_Functions = errorTestStep
    End Function

End Module
