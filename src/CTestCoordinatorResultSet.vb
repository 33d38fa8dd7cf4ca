''' <summary>
''' Holds two results side by side and decides whether they match. Callers fill each slot through
''' the AddResult overloads or AddAndConvertStringResult, which forward to the
''' CTestCoordinatorResult at the given index, and then call CompareResults. When the two type tags
''' differ, CompareResults first widens the narrower slot in place through UpscaleResults and
''' UpscaleResult, so comparing the results also changes them. GetResultText reads a slot back as
''' text, and Test runs a built-in sequence of widening and comparison cases on the same two slots.
''' </summary>
Public Class CTestCoordinatorResultSet
    ''' <summary>
    ''' Declared with upper bound 1, so the array has two elements, positions 0 and 1. The index
    ''' enum values are used directly as subscripts, and New fills both elements before any other
    ''' member runs.
    ''' </summary>
    Public results(1) As CTestCoordinatorResult

    ''' <summary>
    ''' Each overload forwards to the slot's AddResult for the same value type, so the compile-time
    ''' type of value picks the overload. An index at or above TEST_COORDINATOR_RESULT_COUNT is
    ''' ignored without any error.
    ''' </summary>
    Public Sub AddResult(ByRef value As Byte, ByVal testCoordinatorResultIndex As TTestCoordinatorResultIndex)
        If testCoordinatorResultIndex < TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_COUNT Then
            results(testCoordinatorResultIndex).AddResult(value)
        End If
    End Sub
    Public Sub AddResult(ByRef value As UInt16, ByVal testCoordinatorResultIndex As TTestCoordinatorResultIndex)
        If testCoordinatorResultIndex < TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_COUNT Then
            results(testCoordinatorResultIndex).AddResult(value)
        End If
    End Sub
    Public Sub AddResult(ByRef value As UInt32, ByVal testCoordinatorResultIndex As TTestCoordinatorResultIndex)
        If testCoordinatorResultIndex < TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_COUNT Then
            results(testCoordinatorResultIndex).AddResult(value)
        End If
    End Sub
    Public Sub AddResult(ByRef value As Single, ByVal testCoordinatorResultIndex As TTestCoordinatorResultIndex)
        If testCoordinatorResultIndex < TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_COUNT Then
            results(testCoordinatorResultIndex).AddResult(value)
        End If
    End Sub
    Public Sub AddResult(ByRef value As Double, ByVal testCoordinatorResultIndex As TTestCoordinatorResultIndex)
        If testCoordinatorResultIndex < TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_COUNT Then
            results(testCoordinatorResultIndex).AddResult(value)
        End If
    End Sub
    Public Sub AddResult(ByRef value As String, ByVal testCoordinatorResultIndex As TTestCoordinatorResultIndex)
        If testCoordinatorResultIndex < TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_COUNT Then
            results(testCoordinatorResultIndex).AddResult(value)
        End If
    End Sub
    ''' <summary>
    ''' Hands the text to the slot's AddAndConvertStringResult together with the requested data
    ''' type, so the slot does the conversion rather than this class. The same index guard as
    ''' AddResult applies.
    ''' </summary>
    Public Sub AddAndConvertStringResult(ByRef value As String, ByVal type As TDataDescriptorDataType, _
                                         ByVal testCoordinatorResultIndex As TTestCoordinatorResultIndex)
        If testCoordinatorResultIndex < TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_COUNT Then
            results(testCoordinatorResultIndex).AddAndConvertStringResult(value, type)
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when both slots have a known type and their values match after widening.
    ''' The default False covers an UNKNOWN type on either side and any type that no Case below
    ''' handles.
    ''' </summary>
    Public Function CompareResults() As Boolean
        CompareResults = False
        ' VB's And evaluates both sides here. A slot whose type is UNKNOWN skips widening and
        ' comparison entirely, so neither slot is changed and the result stays False.
        If (results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_UNKNOWN And _
           results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_UNKNOWN) Then
            ' Widening happens in place. For the type pairs that UpscaleResult converts, both
            ' slots then carry the wider type, so results(0).dataType alone is enough to choose
            ' the Case below. The narrower slot keeps its new type after this function returns.
            If (results(0).dataType <> results(1).dataType) Then
                UpscaleResults()
            End If
            ' Each Case reads the pair of fields that matches the shared type tag. A tag that no
            ' Case lists leaves the function returning False.
            Select Case results(0).dataType
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8
                    CompareResults = (results(0).dataTUSIGN8 = results(1).dataTUSIGN8)
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                    CompareResults = (results(0).dataTUSIGN16 = results(1).dataTUSIGN16)
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32
                    CompareResults = (results(0).dataTUSIGN32 = results(1).dataTUSIGN32)
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT
                    ' Single and Double values go through
                    ' Maths_Functions_CheckFloatingPointNearlyEqual instead of the exact = used
                    ' for the integer and string cases.
                    CompareResults = Maths_Functions_CheckFloatingPointNearlyEqual(results(0).dataTFLOAT, results(1).dataTFLOAT)
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE
                    CompareResults = Maths_Functions_CheckFloatingPointNearlyEqual(results(0).dataTDOUBLE, results(1).dataTDOUBLE)
                Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING
                    CompareResults = (results(0).dataSTRING = results(1).dataSTRING)
            End Select
        End If
    End Function

    ''' <summary>
    ''' Treats a greater TDataDescriptorDataType value as the wider type. If the element at position
    ''' 1 ranks higher, the INDEX_1 slot is raised to the INDEX_2 slot's type. Otherwise, including
    ''' when the types are equal, the INDEX_2 slot is raised to INDEX_1's type. CompareResults calls
    ''' this only when the tags differ, while Test calls it directly.
    ''' </summary>
    Private Sub UpscaleResults()
        If (results(1).dataType > results(0).dataType) Then
            UpscaleResult(TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
        Else
            UpscaleResult(TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
        End If
    End Sub

    ''' <summary>
    ''' Widens the slot at testCoordinatorResultIndex to the type of the other slot. The value is
    ''' copied from the field of its current type into the field of the source's type, and then the
    ''' type tag is overwritten. For example, a destination holding a TUSIGN8 5 with a TUSIGN32
    ''' source gets dataTUSIGN32 = 5 and tag TUSIGN32, so CompareResults then reads both slots
    ''' through dataTUSIGN32.
    ''' </summary>
    Private Sub UpscaleResult(ByVal testCoordinatorResultIndex As TTestCoordinatorResultIndex)
        Dim testCoordinatorResultIndexSource As TTestCoordinatorResultIndex
        Dim testCoordinatorResultTypeSource As TDataDescriptorDataType
        Dim testCoordinatorResultTypeDestination As TDataDescriptorDataType

        ' The source is always the slot that is not being widened; with only two slots, naming one
        ' fixes the other.
        If testCoordinatorResultIndex = TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1 Then
            testCoordinatorResultIndexSource = TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2
        Else
            testCoordinatorResultIndexSource = TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1
        End If
        ' Both tags are read before anything is changed. The destination's old tag chooses which
        ' narrow field the value is copied from.
        testCoordinatorResultTypeSource = results(testCoordinatorResultIndexSource).dataType
        testCoordinatorResultTypeDestination = results(testCoordinatorResultIndex).dataType

        ' Each outer Case is the wider source type, and each inner Case is a narrower destination
        ' type it can take. Integer values move into wider integers, Single or Double through VB
        ' widening conversions.
        Select Case testCoordinatorResultTypeSource
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                If testCoordinatorResultTypeDestination = TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8 Then
                    results(testCoordinatorResultIndex).dataTUSIGN16 = _
                    results(testCoordinatorResultIndex).dataTUSIGN8
                End If
            ' A TUSIGN32 source accepts both smaller unsigned sizes, so a Byte goes straight to
            ' UInt32 in one assignment without passing through UInt16.
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32
                Select Case testCoordinatorResultTypeDestination
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8
                        results(testCoordinatorResultIndex).dataTUSIGN32 = _
                        results(testCoordinatorResultIndex).dataTUSIGN8
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                        results(testCoordinatorResultIndex).dataTUSIGN32 = _
                        results(testCoordinatorResultIndex).dataTUSIGN16
                End Select
            ' Single has a 24-bit significand, so a UInt32 above 2^24 can lose low digits here;
            ' for example, 16777217 is stored as 16777216.
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT
                Select Case testCoordinatorResultTypeDestination
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8
                        results(testCoordinatorResultIndex).dataTFLOAT = _
                        results(testCoordinatorResultIndex).dataTUSIGN8
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                        results(testCoordinatorResultIndex).dataTFLOAT = _
                        results(testCoordinatorResultIndex).dataTUSIGN16
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32
                        results(testCoordinatorResultIndex).dataTFLOAT = _
                        results(testCoordinatorResultIndex).dataTUSIGN32
                End Select
            ' Double represents every Byte, UInt16, UInt32 and Single value exactly, so none of
            ' these conversions lose anything.
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE
                Select Case testCoordinatorResultTypeDestination
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8
                        results(testCoordinatorResultIndex).dataTDOUBLE = _
                        results(testCoordinatorResultIndex).dataTUSIGN8
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                        results(testCoordinatorResultIndex).dataTDOUBLE = _
                        results(testCoordinatorResultIndex).dataTUSIGN16
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32
                        results(testCoordinatorResultIndex).dataTDOUBLE = _
                        results(testCoordinatorResultIndex).dataTUSIGN32
                    Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT
                        results(testCoordinatorResultIndex).dataTDOUBLE = _
                        results(testCoordinatorResultIndex).dataTFLOAT
                End Select
        End Select
        ' This runs for every pair, including pairs with no Case above, such as when either side
        ' is a string. In those cases no value is copied and only the tag changes.
        results(testCoordinatorResultIndex).dataType = results(testCoordinatorResultIndexSource).dataType
    End Sub

    ''' <summary>
    ''' Creates one CTestCoordinatorResult per slot so that every indexed call finds an object. The
    ''' loop runs over the index values INDEX_1 to INDEX_2.
    ''' </summary>
    Public Sub New()
        Dim testCoordinatorResultIndex As TTestCoordinatorResultIndex

        For testCoordinatorResultIndex = TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1 To TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2
            results(testCoordinatorResultIndex) = New CTestCoordinatorResult
        Next
    End Sub
    ''' <summary>
    ''' Fills resultText from the chosen slot. For an index at or above
    ''' TEST_COORDINATOR_RESULT_COUNT, nothing is called and resultText keeps the caller's value.
    ''' </summary>
    Public Sub GetResultText(ByVal testCoordinatorResultIndex As TTestCoordinatorResultIndex, _
                             ByRef resultText As String)
        If testCoordinatorResultIndex < TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_COUNT Then
            results(testCoordinatorResultIndex).GetResultText(resultText)
        End If
    End Sub
    ''' <summary>
    ''' Self-check of widening and comparison that reuses this object's own two slots, so it
    ''' overwrites whatever results they held. Each widening case stores two different types, calls
    ''' UpscaleResults and checks only that both type tags became the expected wider type; the
    ''' sample values 5 and 65535 are never compared.
    ''' </summary>
    Public Sub Test()
        ' Stays 0 while every case passes and otherwise holds the number of the first failing
        ' case, because every later case is guarded by testCounter = 0.
        Dim testCounter As Integer = 0
        Dim uint8Value As Byte
        Dim uint16Value As UInt16
        Dim uint32Value As UInt32
        Dim singleValue As Single
        Dim doubleValue As Double
        'Test UINT8/UINT16
        uint8Value = 5
        uint16Value = 65535
        ' Case 1 puts a Byte in INDEX_1 and a UInt16 in INDEX_2. After widening, both tags must
        ' read TUSIGN16, or testCounter becomes 1.
        AddResult(uint8Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
        AddResult(uint16Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
        ' Calling UpscaleResults directly tests the widening step without the value comparison
        ' that CompareResults adds.
        UpscaleResults()
        If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16 _
        Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16 Then
            testCounter = 1
        End If
        'Test UINT16/UINT8
        If testCounter = 0 Then
            uint8Value = 5
            uint16Value = 65535
            ' The same pair placed in the opposite slots checks the other branch of
            ' UpscaleResults.
            AddResult(uint16Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(uint8Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16 _
            Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16 Then
                testCounter = 2
            End If
        End If
        'Test UINT16/UINT32
        If testCounter = 0 Then
            uint16Value = 5
            uint32Value = 65535
            AddResult(uint16Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(uint32Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32 _
            Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32 Then
                testCounter = 3
            End If
        End If
        'Test UINT32/UINT16
        If testCounter = 0 Then
            uint16Value = 5
            uint32Value = 65535
            AddResult(uint32Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(uint16Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32 _
            Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32 Then
                testCounter = 4
            End If
        End If
        'Test UINT32/FLOAT
        If testCounter = 0 Then
            uint32Value = 5
            singleValue = 65535
            ' An integer and a Single: the UInt32 slot must end tagged TFLOAT through the
            ' UInt32-to-Single assignment in UpscaleResult.
            AddResult(uint32Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(singleValue, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT _
            Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT Then
                testCounter = 5
            End If
        End If
        'Test FLOAT/UINT32
        If testCounter = 0 Then
            uint32Value = 5
            singleValue = 65535
            ' With the Single in INDEX_1, the else branch of UpscaleResults is expected to raise
            ' INDEX_2 to TFLOAT.
            AddResult(singleValue, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(uint32Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT _
            Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT Then
                testCounter = 6
            End If
        End If
        'Test DOUBLE/FLOAT
        If testCounter = 0 Then
            doubleValue = 5
            singleValue = 65535
            ' Double and Single pairs exercise the only conversion between two floating types,
            ' Single into Double.
            AddResult(doubleValue, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(singleValue, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE _
            Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE Then
                testCounter = 7
            End If
        End If
        'Test FLOAT/DOUBLE
        If testCounter = 0 Then
            doubleValue = 5
            singleValue = 65535
            AddResult(singleValue, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(doubleValue, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE _
           Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE Then
                testCounter = 8
            End If
        End If
        'Test UINT8/UINT32
        If testCounter = 0 Then
            uint8Value = 5
            uint32Value = 65535
            ' From here on, the pairs skip a step in width, such as Byte straight to UInt32, which
            ' UpscaleResult handles with a single assignment.
            AddResult(uint8Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(uint32Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32 _
            Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32 Then
                testCounter = 9
            End If
        End If
        'Test UINT32/UINT8
        If testCounter = 0 Then
            uint8Value = 5
            uint32Value = 65535
            AddResult(uint32Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(uint8Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32 _
            Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32 Then
                testCounter = 10
            End If
        End If
        'Test UINT8/FLOAT
        If testCounter = 0 Then
            uint8Value = 5
            singleValue = 65535
            AddResult(uint8Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(singleValue, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT _
            Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT Then
                testCounter = 11
            End If
        End If
        'Test UINT8/FLOAT reversed
        If testCounter = 0 Then
            uint8Value = 5
            singleValue = 65535
            AddResult(singleValue, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(uint8Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT _
            Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT Then
                testCounter = 12
            End If
        End If
        'Test UINT8/DOUBLE
        If testCounter = 0 Then
            uint8Value = 5
            doubleValue = 65535
            ' A Byte paired with a Double checks the widest jump, TUSIGN8 straight into
            ' dataTDOUBLE.
            AddResult(uint8Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(doubleValue, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE _
            Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE Then
                testCounter = 13
            End If
        End If
        'Test UINT8/DOUBLE reversed
        If testCounter = 0 Then
            uint8Value = 5
            doubleValue = 65535
            AddResult(doubleValue, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(uint8Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE _
            Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE Then
                testCounter = 14
            End If
        End If
        'Test UINT16/FLOAT
        If testCounter = 0 Then
            uint16Value = 5
            singleValue = 65535
            AddResult(uint16Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(singleValue, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT _
            Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT Then
                testCounter = 15
            End If
        End If
        'Test UINT16/FLOAT reversed
        If testCounter = 0 Then
            uint16Value = 5
            singleValue = 65535
            AddResult(singleValue, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(uint16Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT _
            Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT Then
                testCounter = 16
            End If
        End If
        'Test UINT16/DOUBLE
        If testCounter = 0 Then
            uint16Value = 5
            doubleValue = 65535
            AddResult(uint16Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(doubleValue, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE _
            Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE Then
                testCounter = 17
            End If
        End If
        'Test UINT16/DOUBLE reversed
        If testCounter = 0 Then
            uint16Value = 5
            doubleValue = 65535
            AddResult(doubleValue, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(uint16Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            UpscaleResults()
            If results(0).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE _
            Or results(1).dataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE Then
                testCounter = 18
            End If
        End If
        'Test UINT8/UINT8 compare
        If testCounter = 0 Then
            uint8Value = 10
            ' Both slots get the same Byte, so the tags match, no widening happens, and
            ' CompareResults must return True, or testCounter becomes 19.
            AddResult(uint8Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            AddResult(uint8Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            If CompareResults() = False Then
                testCounter = 19
            End If
            'Test UINT8/UINT8 compare failed
            uint8Value = 10
            ' This second check runs even when the first failed, so a failure here leaves 20 in
            ' place of 19. The values 10 and 11 must compare False.
            AddResult(uint8Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
            uint8Value = 11
            AddResult(uint8Value, TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
            If CompareResults() = True Then
                testCounter = 20
            End If
        End If
    End Sub
End Class
