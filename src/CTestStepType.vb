''' <summary>
''' Maps between TTestStepType values and their display names through a string table indexed by the
''' enum value, which the constructor fills. IsKnownTestStepType searches the table for an exact
''' text match and sets testStepType, falling back to UNKNOWN. GetTextForTestStepType reads the name
''' for the current testStepType back from the same table.
''' </summary>
Public Class CTestStepType
    ' Test step type
    Const TEST_STEP_TYPE_STRING_WRITE As String = "Write"
    Const TEST_STEP_TYPE_STRING_COMPARE_DIRECT As String = "Compare Direct"
    Const TEST_STEP_TYPE_STRING_COMPARE_PREDEFINED As String = "Compare Predefined"
    Const TEST_STEP_TYPE_STRING_COMPARE_DATA_MODIFIER As String = "Compare Data Modifier"
    Const TEST_STEP_TYPE_STRING_READ As String = "Read"
    Const TEST_STEP_TYPE_STRING_UNKNOWN As String = "Unknown"
    Const TEST_STEP_TYPE_STRING_WRITE_LAST As String = "Write Last"

    Public testStepType As TTestStepType

    ''' <summary>
    ''' The upper bound is UNKNOWN's value, so the table has one slot for each value from 0 to
    ''' UNKNOWN, and the constructor fills each one.
    ''' </summary>
    Dim testStepTypeStrings(TTestStepType.TEST_STEP_TYPE_UNKNOWN) As String

    Public Function IsKnownTestStepType(ByRef testStepTypeText As String) As Boolean

        Dim i As Integer = 0
        Dim knownTestStepType As Boolean = False

        ' Compare the string with the known test step types
        While i < TTestStepType.TEST_STEP_TYPE_UNKNOWN And Not knownTestStepType
            If testStepTypeText = testStepTypeStrings(i) Then
                knownTestStepType = True
                testStepType = CType(i, TTestStepType)
            Else
                i += 1
            End If
        End While

        If Not knownTestStepType Then testStepType = TTestStepType.TEST_STEP_TYPE_UNKNOWN

        Return knownTestStepType

    End Function

    Public Sub GetTextForTestStepType(ByRef testStepTypeText As String)

        ' Values above UNKNOWN have no table slot, so they get the fixed "Invalid test id" text.
        If testStepType <= TTestStepType.TEST_STEP_TYPE_UNKNOWN Then
            testStepTypeText = testStepTypeStrings(testStepType)
        Else
            testStepTypeText = "Invalid test id"
        End If

    End Sub

    Sub New()

        testStepTypeStrings(TTestStepType.TEST_STEP_TYPE_WRITE) = TEST_STEP_TYPE_STRING_WRITE
        testStepTypeStrings(TTestStepType.TEST_STEP_TYPE_COMPARE_DIRECT) = TEST_STEP_TYPE_STRING_COMPARE_DIRECT
        testStepTypeStrings(TTestStepType.TEST_STEP_TYPE_COMPARE_PREDEFINED) = TEST_STEP_TYPE_STRING_COMPARE_PREDEFINED
        testStepTypeStrings(TTestStepType.TEST_STEP_TYPE_COMPARE_DATA_MODIFIER) = TEST_STEP_TYPE_STRING_COMPARE_DATA_MODIFIER
        testStepTypeStrings(TTestStepType.TEST_STEP_TYPE_READ) = TEST_STEP_TYPE_STRING_READ
        testStepTypeStrings(TTestStepType.TEST_STEP_TYPE_WRITE_LAST) = TEST_STEP_TYPE_STRING_WRITE_LAST
        testStepTypeStrings(TTestStepType.TEST_STEP_TYPE_UNKNOWN) = TEST_STEP_TYPE_STRING_UNKNOWN
        ' A new instance starts as UNKNOWN until IsKnownTestStepType sets a match.
        testStepType = TTestStepType.TEST_STEP_TYPE_UNKNOWN

    End Sub

End Class
