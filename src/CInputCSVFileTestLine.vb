''' <summary>
''' Holds one validated test-step line: the parameter name, the step type, and for each of the two
''' protocols its unique data, data descriptor and data field, plus the source line number quoted in
''' every message.
''' </summary>
Public Class CInputCSVFileTestLine

    ' PUBLIC

    Public inputCSVFileTestLineData(1) As CDataField
    ''' <summary>
    ''' Each per-protocol array has two slots, 0 and 1, indexed by client controller id. Slot n of
    ''' the data, descriptor and unique data arrays all belong to the same protocol.
    ''' </summary>
    Public inputCSVFileTestLineDataDescriptor(1) As CDataDescriptor
    Public inputCSVFileTestLineTestType As New CTestStepType
    Public inputCSVFileTestLineUniqueProtocolData(1) As CInputCSVFileUniqueProtocolData
    Public inputCSVFileTestLineParameterName As String
    Public inputCSVFileTestLineSourceLineNumber As Integer

    ''' <summary>
    ''' Returns True only if the line has a known step type, every descriptor parsed, and all four
    ''' rule checks passed. Any failure leaves one or more messages in outputControlArray's text
    ''' box.
    ''' </summary>
    Public Function AddInputCSVFileTestLine(ByRef inputCSVFileLine As CInputCSVFileLine,
                                            ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine,
                                            inputCSVFileLineNumber As Integer,
                                            ByRef outputControlArray As COutputControlArray) As Boolean
        ' Add a CSV test line to the test line structure
        Dim clientId As Integer
        Dim newDataString As String
        Dim newDescriptorString As String
        Dim parameterNameString As String = Nothing
        Dim testTypeString As String = Nothing
        newDescriptorString = Nothing
        newDataString = Nothing

        AddInputCSVFileTestLine = True
        ' Stored first so that every message, including the unknown type message just below,
        ' quotes this line.
        inputCSVFileTestLineSourceLineNumber = inputCSVFileLineNumber
        ' Column 0 is the parameter name and column 1 the test type. The remaining columns are
        ' read per protocol by GetColumnForProtocol.
        parameterNameString = inputCSVFileLine.inputCSVFileColumns(TInputCSVFileLineColumn.INPUT_CSV_FILE_LINE_COLUMN_PARAMETER_NAME)
        testTypeString = inputCSVFileLine.inputCSVFileColumns(TInputCSVFileLineColumn.INPUT_CSV_FILE_LINE_COLUMN_TEST_STEP_TYPE)

        ' Name the parameter test line
        If parameterNameString = "" Then
            ' A Visual Basic string comparison with "" is also true for Nothing, so a missing
            ' first column gets this name as well.
            parameterNameString = "Unnamed Test Step"
        End If
        inputCSVFileTestLineParameterName = parameterNameString

        ' Check the test type
        ' else the rest of the test line contents are irrelevent
        If Not inputCSVFileTestLineTestType.IsKnownTestStepType(testTypeString) Then
            ' An unknown type stops all further work on the line. The protocol columns are not
            ' read, so the per-protocol objects keep whatever they held before this call.
            AddInputCSVFileTestLine = False
            outputControlArray.outputTextBox.AddErrorMessage("Unknown test type " + testTypeString + " found on line " + inputCSVFileTestLineSourceLineNumber.ToString)
        End If

        If AddInputCSVFileTestLine Then
            ' Add the unique information to the parameter test line
            For clientId = TClientControllerId.CLIENT_CONTROLLER_ID_1 To TClientControllerId.CLIENT_CONTROLLER_ID_2
                ' Unique protocol data is collected for both protocols whether or not they are in
                ' use. The header line, which says which ones are in use, is only consulted by the
                ' later checks.
                inputCSVFileLine.GetUniqueProtocolData(inputCSVFileTestLineUniqueProtocolData(clientId), clientId)
            Next clientId

            ' Add the data descriptor information to the parameter test line
            clientId = TClientControllerId.CLIENT_CONTROLLER_ID_1
            ' The loop stops at the first descriptor that fails, so the second protocol's
            ' descriptor is not parsed once the first fails. The data loop below is skipped in
            ' that case too.
            Do While clientId < TClientControllerId.CLIENT_CONTROLLER_ID_COUNT And AddInputCSVFileTestLine
                inputCSVFileLine.GetColumnForProtocol(clientId, TInputCSVFileLineProtocolColumn.INPUT_CSV_FILE_LINE_PROTOCOL_COLUMN_DATA_DESCRIPTOR,
                                                      newDescriptorString)
                AddInputCSVFileTestLine = inputCSVFileTestLineDataDescriptor(clientId).AddDescriptorLine(newDescriptorString, outputControlArray,
                                                                                                         inputCSVFileLineNumber)
                clientId = clientId + 1
            Loop

            ' Add the data  information to the parameter test line
            clientId = TClientControllerId.CLIENT_CONTROLLER_ID_1
            ' Data fields are only stored here. Whether they are present, match the descriptor
            ' count and convert to the descriptor's types is decided by the later checks.
            Do While clientId < TClientControllerId.CLIENT_CONTROLLER_ID_COUNT And AddInputCSVFileTestLine
                inputCSVFileLine.GetColumnForProtocol(clientId, TInputCSVFileLineProtocolColumn.INPUT_CSV_FILE_LINE_PROTOCOL_COLUMN_DATA_FIELD,
                                                      newDataString)
                inputCSVFileTestLineData(clientId).AddDataFieldLine(newDataString)
                clientId = clientId + 1
            Loop
        End If

        ' Check the descriptors and data fields against the business rules governing the test type
        If AddInputCSVFileTestLine Then
            ' The four checks below each run only if everything before them passed, so only the
            ' first failing stage adds its messages. Changing their order changes which messages a
            ' user sees and which later checks can assume earlier rules hold.
            AddInputCSVFileTestLine = CheckDescriptorsAndDataFieldsAgainstTestTypes(inputCSVFileHeaderLine, outputControlArray)
        End If

        ' Check the data fields against the data descriptors
        If AddInputCSVFileTestLine Then
            ' Runs only after the presence rules have passed, so a missing descriptor or field is
            ' reported once as missing and not again as a count mismatch. The cross-compatibility
            ' check below depends on this count check passing first.
            AddInputCSVFileTestLine = CheckDataFieldsAgainstDataDescriptors(inputCSVFileHeaderLine, outputControlArray)
        End If

        ' Check the data fields x data descriptor compatibility
        If AddInputCSVFileTestLine Then
            ' This check must stay after the count check above. It reads one data field entry per
            ' descriptor sub-item, so it relies on the counts having matched for every protocol in
            ' use. The presence rules also leave an unused Write or Compare Predefined protocol
            ' with neither a descriptor nor a field, so the presence test inside only lets used
            ' protocols through.
            AddInputCSVFileTestLine = CheckDataFieldsAndDataDescriptorsCrossCompatibility(inputCSVFileHeaderLine, outputControlArray)
        End If

        ' Check the datadescriptor operator compatability
        If AddInputCSVFileTestLine Then
            AddInputCSVFileTestLine = CheckDataDescriptorOperationCompatibility(inputCSVFileHeaderLine, outputControlArray)
        End If

    End Function

    ''' <summary>
    ''' An id of 2 or more leaves the caller's variable unchanged, so callers should not rely on it
    ''' being assigned.
    ''' </summary>
    Public Sub GetProtocolDataField(ByVal clientControllerId As TClientControllerId, ByRef dataField As CDataField)
        ' Return a reference to inputCSVFileTestLineData for a specified clientControllerId
        If clientControllerId < TClientControllerId.CLIENT_CONTROLLER_ID_COUNT Then
            dataField = inputCSVFileTestLineData(clientControllerId)
        End If
    End Sub

    ''' <summary>
    ''' An id of 2 or more leaves the caller's variable unchanged.
    ''' </summary>
    Public Sub GetProtocolDataDescriptor(ByVal clientControllerId As TClientControllerId, ByRef dataDescriptor As CDataDescriptor)
        ' Return a reference to inputCSVFileTestLineDataDescriptor for a specified clientControllerId
        If clientControllerId < TClientControllerId.CLIENT_CONTROLLER_ID_COUNT Then
            dataDescriptor = inputCSVFileTestLineDataDescriptor(clientControllerId)
        End If
    End Sub

    ''' <summary>
    ''' An id of 2 or more leaves the caller's variable unchanged.
    ''' </summary>
    Public Sub GetUniqueProtocolData(ByVal clientControllerId As TClientControllerId,
                                     ByRef inputCSVFileUniqueProtocolData As CInputCSVFileUniqueProtocolData)
        ' Return a reference to inputCSVFileTestLineUniqueProtocolData for a specified clientControllerId
        If clientControllerId < TClientControllerId.CLIENT_CONTROLLER_ID_COUNT Then
            inputCSVFileUniqueProtocolData = inputCSVFileTestLineUniqueProtocolData(clientControllerId)
        End If
    End Sub

    ' PUBLIC BUT CAN BE PRIVATE

    Public Function CheckDataFieldsAgainstDataDescriptors(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine,
                                                          ByRef outputControlArray As COutputControlArray) As Boolean
        ' Ensure that the total number of descriptor items and the number of data field items match
        ' This test is only valid for write and test against reference test line types
        Dim clientNumber As Integer

        ' Initialise the returned result
        CheckDataFieldsAgainstDataDescriptors = True

        ' Only Write and Compare Predefined carry data to be matched against descriptors. For
        ' every other type this function returns True without checking.
        If inputCSVFileTestLineTestType.testStepType = TTestStepType.TEST_STEP_TYPE_WRITE Or
           inputCSVFileTestLineTestType.testStepType = TTestStepType.TEST_STEP_TYPE_COMPARE_PREDEFINED Then
            For clientNumber = 0 To 1
                ' Protocols not in use are skipped. The presence rules have already required them
                ' to be empty for these step types.
                If inputCSVFileHeaderLine.clientInUse(clientNumber) Then
                    If inputCSVFileTestLineDataDescriptor(clientNumber).GetTotalNumberOfItems <> inputCSVFileTestLineData(clientNumber).dataFieldEntryCount Then
                        ' Data and Data Descriptors do not match
                        ShowMessageForDataAndDataDescriptorMismatch(inputCSVFileHeaderLine, outputControlArray, clientNumber)
                        ' The loop keeps going after a mismatch, so both protocols in use can
                        ' report in one pass.
                        CheckDataFieldsAgainstDataDescriptors = False
                    End If
                End If
            Next clientNumber
        End If

    End Function

    ' PRIVATE

    Private Function CheckDataFieldsAndDataDescriptorsCrossCompatibility(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine,
                                                                         ByRef outputControlArray As COutputControlArray) As Boolean
        ' Test whether or not the data type specified in the Data Descriptor fits the Data Field
        ' This test is only valid for write and test against reference test line types
        ' Two comparisons are being made here
        '   1)  Data Descriptor 1 x Data Field 1
        '   2)  Data Descriptor 2 x Data Field 2
        Dim clientNumber As Integer
        Dim dataFieldEntryNumber As Integer
        Dim dataDescriptorItemNumber As Integer
        Dim dataDescriptorSubItemNumber As Integer
        Dim functionResult As TStringFunctionsResult
        Const CLIENT_DATA_DESCRIPTOR_DATA_FIELD_TEST_TOT As Integer = 1

        ' Initialise the returned result
        CheckDataFieldsAndDataDescriptorsCrossCompatibility = True

        If inputCSVFileTestLineTestType.testStepType = TTestStepType.TEST_STEP_TYPE_WRITE Or
           inputCSVFileTestLineTestType.testStepType = TTestStepType.TEST_STEP_TYPE_COMPARE_PREDEFINED Then
            ' The constant is the last protocol index, so this loop covers protocol indices 0 and
            ' 1.
            For clientNumber = 0 To CLIENT_DATA_DESCRIPTOR_DATA_FIELD_TEST_TOT
                ' A protocol missing either part is skipped, because the presence rules decide
                ' whether that absence is an error.
                If DataDescriptorIsPresent(clientNumber) And DataFieldIsPresent(clientNumber) Then
                    ' Reset for each protocol, because each protocol's entries are numbered from 0
                    ' in its own data field.
                    dataFieldEntryNumber = 0
                    For dataDescriptorItemNumber = 0 To inputCSVFileTestLineDataDescriptor(clientNumber).dataDescriptorCount - 1
                        For dataDescriptorSubItemNumber = 0 To inputCSVFileTestLineDataDescriptor(clientNumber).
                                                                dataDescriptorItems(dataDescriptorItemNumber).dataDescriptorDataTypeCount - 1
                            ' Walks the field entries in step with the descriptor. For example, if
                            ' item 0 has two sub-items and item 1 has one, entries 0 and 1 are
                            ' converted with item 0's data type and entry 2 with item 1's. Every
                            ' sub-item of an item is checked against that item's single data type.
                            functionResult = String_Functions_Convert_Text_To_Data(inputCSVFileTestLineData(clientNumber).dataFieldEntries(dataFieldEntryNumber).
                                                                                   dataFieldEntryText,
                                                                                   inputCSVFileTestLineDataDescriptor(clientNumber).dataDescriptorItems(dataDescriptorItemNumber).
                                                                                   dataDescriptorDataType)
                            ' Every failing entry is reported, not just the first. Item and
                            ' sub-item numbers are shown counting from 1.
                            If functionResult <> TStringFunctionsResult.STRING_FUNCTIONS_RESULT_OK Then
                                ShowMessageForIncompatibleDataDescriptorAndData(inputCSVFileHeaderLine, outputControlArray,
                                                                                clientNumber, dataDescriptorItemNumber + 1, dataDescriptorSubItemNumber + 1)
                                CheckDataFieldsAndDataDescriptorsCrossCompatibility = False
                            End If
                            ' Advances once per sub-item, not once per item, so entries line up
                            ' with the flattened list of descriptor sub-items.
                            dataFieldEntryNumber = dataFieldEntryNumber + 1
                        Next dataDescriptorSubItemNumber
                    Next dataDescriptorItemNumber
                End If
            Next clientNumber
        End If

    End Function

    ''' <summary>
    ''' Chooses the presence rules for the step type. The result starts False, and the Select has no
    ''' Case Else, so a step type not listed below returns False without adding any message.
    ''' </summary>
    Public Function CheckDescriptorsAndDataFieldsAgainstTestTypes(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine,
                                                                  ByRef outputControlArray As COutputControlArray) As Boolean
        ' Check to see that data fields and data descriptors are present/absent for each protocol according to the
        ' business rules for each test type
        ' This is checked even if not actually used (to catch spelling errors)
        ' This test returns and false when the error is one that may be confusing to the user and will generate the error
        ' messages but returns true when the error is logic associated with a correct logic path and the error messages
        ' will be generated with a later test
        ' If the error message has already been generated, the later test may produce a duplicate but it will be totally
        ' clear to the user and in some cases not to generate the message again would result in a nonsensical error message
        ' See below for the different test paths

        CheckDescriptorsAndDataFieldsAgainstTestTypes = False

        ' A header with no protocols stops here with one message, before any per-protocol rule is
        ' tried.
        If inputCSVFileHeaderLine.clientCount = 0 Then
            ShowMessageForNoProtocol(outputControlArray)
        Else
            Select Case inputCSVFileTestLineTestType.testStepType
                Case TTestStepType.TEST_STEP_TYPE_WRITE, TTestStepType.TEST_STEP_TYPE_COMPARE_PREDEFINED
                    CheckDescriptorsAndDataFieldsAgainstTestTypes = CheckDescriptorsAndDataFieldsForAtLeastOneProtocol(inputCSVFileHeaderLine, outputControlArray)
                Case TTestStepType.TEST_STEP_TYPE_COMPARE_DIRECT, TTestStepType.TEST_STEP_TYPE_COMPARE_DATA_MODIFIER
                    CheckDescriptorsAndDataFieldsAgainstTestTypes = CheckDescriptorsForAtLeastTwoProtocols(inputCSVFileHeaderLine, outputControlArray)
                Case TTestStepType.TEST_STEP_TYPE_READ, TTestStepType.TEST_STEP_TYPE_WRITE_LAST
                    CheckDescriptorsAndDataFieldsAgainstTestTypes = CheckDescriptorsForAtLeastOneProtocol(inputCSVFileHeaderLine, outputControlArray)
            End Select
        End If

    End Function

    ''' <summary>
    ''' Rule set for Write and Compare Predefined. A protocol that is not in use must have neither a
    ''' data descriptor nor a data field. A protocol in use must have both or neither. At least one
    ''' protocol must have something. For example, with both protocols in use, "Test
    ''' 0;Write;;;;;;;99;TUSIGN16,1" passes, while a protocol with only a descriptor or only data
    ''' fails.
    ''' </summary>
    Public Function CheckDescriptorsAndDataFieldsForAtLeastOneProtocol(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine,
                                                                       ByRef outputControlArray As COutputControlArray) As Boolean
        ' Check to see that data fields and data descriptors are present/absent for at least one protocol according to the
        ' business rules for each test type, this is checked even if not actually used (to catch spelling errors)
        ' This test returns and false when the error is the missing or incorrect Descripotr/Field and will generate the error
        ' messages but true when the error is something else and the they will be generated with a later test

        Dim clientIndex As Integer
        ' Both protocols' results are kept in arrays so the all-empty test after the loop can see
        ' both at once.
        Dim dataDescriptorPresent(1) As Boolean
        Dim dataFieldPresent(1) As Boolean

        ' Initialise the returned value
        CheckDescriptorsAndDataFieldsForAtLeastOneProtocol = True

        ' Step through both the protocols testing the data field and data descriptor presence/absence
        ' The meaning of the test is
        '   # For each protocol specified one of the combinations below should exist
        '       ## A Data Descriptor and not a Data Field
        '       ## A Data Field and not a Data Descriptor
        '   # If a protocol is not in use only one of the combination below is allowed
        '       ## A Data Field but not a Data Descriptor
        For clientIndex = 0 To 1
            dataDescriptorPresent(clientIndex) = DataDescriptorIsPresent(clientIndex)
            dataFieldPresent(clientIndex) = DataFieldIsPresent(clientIndex)

            ' Each protocol yields at most one message here. The three branches cover every
            ' non-empty combination, so a protocol that is not in use and has neither column set
            ' adds nothing.
            If Not inputCSVFileHeaderLine.clientInUse(clientIndex) Then
                ' Protocol is not used
                If dataDescriptorPresent(clientIndex) And dataFieldPresent(clientIndex) Then
                    ShowMessageForUnusedProtocolDataDescriptorAndDataField(outputControlArray, clientIndex)
                    CheckDescriptorsAndDataFieldsForAtLeastOneProtocol = False
                ElseIf dataDescriptorPresent(clientIndex) And Not dataFieldPresent(clientIndex) Then
                    ShowMessageForUnusedProtocolDataDescriptor(outputControlArray, clientIndex)
                    CheckDescriptorsAndDataFieldsForAtLeastOneProtocol = False
                ElseIf Not dataDescriptorPresent(clientIndex) And dataFieldPresent(clientIndex) Then
                    ShowMessageForUnusedProtocolDataField(outputControlArray, clientIndex)
                    CheckDescriptorsAndDataFieldsForAtLeastOneProtocol = False
                End If
            Else
                ' Protocol is used
                If dataDescriptorPresent(clientIndex) And Not dataFieldPresent(clientIndex) Then
                    ShowMessageForMissingProtocolDataField(inputCSVFileHeaderLine, outputControlArray, clientIndex)
                    CheckDescriptorsAndDataFieldsForAtLeastOneProtocol = False
                ElseIf Not dataDescriptorPresent(clientIndex) And dataFieldPresent(clientIndex) Then
                    ShowMessageForMissingProtocolDataDescriptor(inputCSVFileHeaderLine, outputControlArray, clientIndex)
                    CheckDescriptorsAndDataFieldsForAtLeastOneProtocol = False
                End If
            End If
        Next clientIndex

        ' The all-empty test runs only when no per-protocol error was found, so a line never gets
        ' both a specific message and this general one. By this point an unused protocol is
        ' already known to be empty, so this test only fails when no protocol in use has anything.
        If CheckDescriptorsAndDataFieldsForAtLeastOneProtocol Then
            If Not dataDescriptorPresent(TClientControllerId.CLIENT_CONTROLLER_ID_1) And Not dataFieldPresent(TClientControllerId.CLIENT_CONTROLLER_ID_1) And
               Not dataDescriptorPresent(TClientControllerId.CLIENT_CONTROLLER_ID_2) And Not dataFieldPresent(TClientControllerId.CLIENT_CONTROLLER_ID_2) Then
                ShowMessageForMissingAllProtocolDataDescriptorAndDataField(outputControlArray)
                CheckDescriptorsAndDataFieldsForAtLeastOneProtocol = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Rule set for Compare Direct and Compare Data Modifier. Both protocols must be in use, and
    ''' each must have a data descriptor and no data field. For example, "Test 0;Compare
    ''' Direct;3;0;;TUSIGN16,1;;;;TUSIGN16,1" passes with both in use, and every line fails when
    ''' only one protocol is in use.
    ''' </summary>
    Public Function CheckDescriptorsForAtLeastTwoProtocols(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine,
                                                           ByRef outputControlArray As COutputControlArray) As Boolean
        ' Check to see that data fields and data descriptors are present/absent for both protocols according to the
        ' business rules for each test type
        ' This is checked even if not actually used (to catch spelling errors)
        ' This test returns and false when the error is the missing or incorrect Descripotr/Field and will generate the error
        ' messages but true when the error is something else and the they will be generated with a later test

        Dim clientIndex As Integer
        Dim dataDescriptorPresent As Boolean
        Dim dataFieldPresent As Boolean

        ' Initialise the returned result
        CheckDescriptorsForAtLeastTwoProtocols = True

        ' Step through both the protocols testing the data field and data descriptor presence/absence
        ' The meaning of the test is
        '   # Both protocols MUST exist
        '       ## A Data Field must not exist without a Data Descriptor
        For clientIndex = 0 To 1
            dataDescriptorPresent = DataDescriptorIsPresent(clientIndex)
            dataFieldPresent = DataFieldIsPresent(clientIndex)

            ' The in-use test comes first, so stray columns of an unused protocol are not reported
            ' for these types. The field test comes before the descriptor test, so a used protocol
            ' with both reports only the field. Each protocol gives at most one message.
            If Not inputCSVFileHeaderLine.clientInUse(clientIndex) Then
                ' Protocol is not used
                ' Flagged up in the header test
                ShowMessageForMissingProtocol(inputCSVFileHeaderLine, outputControlArray)
                ' With both protocols unused this message appears twice. A header with no
                ' protocols never reaches here, because the caller stops on a zero client count.
                CheckDescriptorsForAtLeastTwoProtocols = False
            ElseIf dataFieldPresent Then
                ' Protocol is used
                ShowMessageForUnusedProtocolDataField(outputControlArray, clientIndex)
                CheckDescriptorsForAtLeastTwoProtocols = False
            ElseIf Not dataDescriptorPresent Then
                ' Protocol is used
                ShowMessageForMissingProtocolDataDescriptor(inputCSVFileHeaderLine, outputControlArray, clientIndex)
                CheckDescriptorsForAtLeastTwoProtocols = False
            End If
        Next clientIndex

    End Function

    ''' <summary>
    ''' Rule set for Read and Write Last. A protocol that is not in use must have neither a
    ''' descriptor nor a field. A protocol in use must not have a data field, but may lack a
    ''' descriptor. At least one descriptor must be present overall.
    ''' </summary>
    Public Function CheckDescriptorsForAtLeastOneProtocol(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine,
                                                          ByRef outputControlArray As COutputControlArray) As Boolean
        ' Check to see that data fields and data descriptors are present/absent for both protocols according to the
        ' business rules for each test type
        ' This is checked even if not actually used (to catch spelling errors)
        ' This test returns and false when the error is the missing or incorrect Descripotr/Field and will generate the error
        ' messages but true when the error is something else and the they will be generated with a later test

        Dim clientIndex As Integer
        ' Kept per protocol so the descriptor test after the loop can see both protocols together.
        Dim dataDescriptorPresent(1) As Boolean
        Dim dataFieldPresent(1) As Boolean

        ' Initialise the returned value
        CheckDescriptorsForAtLeastOneProtocol = True

        ' Step through both the protocols testing the data field and data descriptor presence/absence
        ' The meaning of the test is
        '   # Both protocols testing the data field and data descriptor presence/absence
        For clientIndex = 0 To 1
            dataDescriptorPresent(clientIndex) = DataDescriptorIsPresent(clientIndex)
            dataFieldPresent(clientIndex) = DataFieldIsPresent(clientIndex)

            If Not inputCSVFileHeaderLine.clientInUse(clientIndex) Then
                If dataDescriptorPresent(clientIndex) And dataFieldPresent(clientIndex) Then
                    ShowMessageForUnusedProtocolDataDescriptorAndDataField(outputControlArray, clientIndex)
                    CheckDescriptorsForAtLeastOneProtocol = False
                ElseIf dataDescriptorPresent(clientIndex) And Not dataFieldPresent(clientIndex) Then
                    ShowMessageForUnusedProtocolDataDescriptor(outputControlArray, clientIndex)
                    CheckDescriptorsForAtLeastOneProtocol = False
                ElseIf Not dataDescriptorPresent(clientIndex) And dataFieldPresent(clientIndex) Then
                    ShowMessageForUnusedProtocolDataField(outputControlArray, clientIndex)
                    CheckDescriptorsForAtLeastOneProtocol = False
                End If
            Else
                ' A used protocol's descriptor is optional here, and only a data field is an
                ' error. For example, "Test 0;Read;3;0;67;TUSIGN16,1;;;;" fails on the 67.
                If dataFieldPresent(clientIndex) Then
                    ShowMessageForUnusedProtocolDataField(outputControlArray, clientIndex)
                    CheckDescriptorsForAtLeastOneProtocol = False
                End If
            End If
        Next clientIndex

        ' Unused protocols are already known to have no descriptor by this point. This test
        ' therefore demands a descriptor on at least one protocol in use. With both in use, "Test
        ' 0;Read;;;;;;;;TUSIGN16,1" passes on protocol 2's descriptor alone.
        If CheckDescriptorsForAtLeastOneProtocol Then
            If Not dataDescriptorPresent(TClientControllerId.CLIENT_CONTROLLER_ID_1) And Not dataDescriptorPresent(TClientControllerId.CLIENT_CONTROLLER_ID_2) Then
                ShowMessageForMissingAllProtocolDataDescriptor(outputControlArray)
                CheckDescriptorsForAtLeastOneProtocol = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns True for any step type not handled below. For the handled types, the descriptor and
    ''' field presence cases that the presence rules report are not checked again here.
    ''' </summary>
    Private Function CheckDataDescriptorOperationCompatibility(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine,
                                                               ByRef outputControlArray As COutputControlArray) As Boolean
        ' Ensure that the data descriptor operators can be processed for the specified test type

        ' The initialisation logic is thus
        ' The inital data descriptor operation starts with the '<' so assume it is legitimate unless explicitly flagged NOK

        CheckDataDescriptorOperationCompatibility = True
        Dim clientNumber As Integer

        ' Test according to test step type
        If inputCSVFileTestLineTestType.testStepType = TTestStepType.TEST_STEP_TYPE_READ Or
           inputCSVFileTestLineTestType.testStepType = TTestStepType.TEST_STEP_TYPE_WRITE_LAST Then
            ' Data descriptor operations must be normal only
            ' Should only be tested on protocols that are in use
            ' But only if the data descriptor is present, else flagged elsewhere
            For clientNumber = 0 To 1
                ' For Read and Write Last only a descriptor is needed, so any used protocol that
                ' has one is checked.
                If inputCSVFileHeaderLine.clientInUse(clientNumber) Then
                    If DataDescriptorIsPresent(clientNumber) Then
                        If Not CheckDataDescriptorOperatorsAreNormal(inputCSVFileHeaderLine, outputControlArray, clientNumber) Then
                            CheckDataDescriptorOperationCompatibility = False
                        End If
                    End If
                End If
            Next clientNumber
        ElseIf inputCSVFileTestLineTestType.testStepType = TTestStepType.TEST_STEP_TYPE_WRITE Or
               inputCSVFileTestLineTestType.testStepType = TTestStepType.TEST_STEP_TYPE_COMPARE_PREDEFINED Then
            ' Data descriptor operations must be normal only
            ' But only if both the data descriptor and the data are present, else flagged elsewhere
            ' Should only be tested on protocols that are in use
            For clientNumber = 0 To 1
                If inputCSVFileHeaderLine.clientInUse(clientNumber) Then
                    ' For Write and Compare Predefined both parts must be present. Visual Basic
                    ' And evaluates both calls, and neither call changes any state.
                    If DataDescriptorIsPresent(clientNumber) And DataFieldIsPresent(clientNumber) Then
                        If Not CheckDataDescriptorOperatorsAreNormal(inputCSVFileHeaderLine, outputControlArray, clientNumber) Then
                            CheckDataDescriptorOperationCompatibility = False
                        End If
                    End If
                End If
            Next clientNumber
        ElseIf inputCSVFileTestLineTestType.testStepType = TTestStepType.TEST_STEP_TYPE_COMPARE_DIRECT Then
            ' Data descriptor operations must be normal only
            ' This applies to both protocols
            For clientNumber = 0 To 1
                ' Both protocols are checked without an in-use test. This branch only runs after
                ' the Compare Direct presence rules passed, and those rules require both protocols
                ' in use with a descriptor each.
                If Not CheckDataDescriptorOperatorsAreNormal(inputCSVFileHeaderLine, outputControlArray, clientNumber) Then
                    CheckDataDescriptorOperationCompatibility = False
                End If
            Next clientNumber
        ElseIf inputCSVFileTestLineTestType.testStepType = TTestStepType.TEST_STEP_TYPE_COMPARE_DATA_MODIFIER Then
            CheckDataDescriptorOperationCompatibility = CheckDataDescriptorOperatorsComparePredefined(inputCSVFileHeaderLine, outputControlArray)
        End If

    End Function

    ''' <summary>
    ''' Checks every descriptor item rather than stopping at the first. An empty descriptor runs no
    ''' loop and returns True.
    ''' </summary>
    Private Function CheckDataDescriptorOperatorsAreNormal(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine,
                                                           ByRef outputControlArray As COutputControlArray,
                                                           clientControllerId As TClientControllerId) As Boolean
        ' Fail if ANY of the data descriptor operators are not TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_NORMAL
        Dim dataDescriptorArrayIndex As Integer = Nothing
        CheckDataDescriptorOperatorsAreNormal = True

        ' Step through the data descriptors
        For dataDescriptorArrayIndex = 0 To inputCSVFileTestLineDataDescriptor(clientControllerId).dataDescriptorCount - 1
            ' If the data descriptor operator is of an unexpected type then fail
            If inputCSVFileTestLineDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorArrayIndex).dataDescriptorOperation <>
               TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_NORMAL Then
                ' One item with any operation other than normal is enough to fail the whole
                ' protocol.
                CheckDataDescriptorOperatorsAreNormal = False
            End If
        Next dataDescriptorArrayIndex

    End Function

    Private Function CheckDataDescriptorOperatorsComparePredefined(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine,
                                                                   ByRef outputControlArray As COutputControlArray) As Boolean
        ' Check to see that the data descriptors operations in a Compare (Predefined) Test
        ' The second data descriptor sub-item is ignored as the data has already been written to the clients
        ' and this data has to be compared against whatever is in this set of data

        Dim dataDescriptorArrayIndex As Integer = Nothing
        CheckDataDescriptorOperatorsComparePredefined = True

        ' Step through the data descriptors
        For dataDescriptorArrayIndex = 0 To inputCSVFileTestLineDataDescriptor(0).dataDescriptorCount - 1
            If inputCSVFileTestLineDataDescriptor(0).dataDescriptorItems(dataDescriptorArrayIndex).dataDescriptorOperation =
               TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_START_LEFT Then

            End If
        Next dataDescriptorArrayIndex

    End Function

    ''' <summary>
    ''' Present means at least one descriptor item was parsed. An id of 2 or more counts as absent
    ''' rather than indexing past the two-slot array.
    ''' </summary>
    Private Function DataDescriptorIsPresent(clientControllerId As TClientControllerId) As Boolean
        ' Test to see if a data descriptor exists
        DataDescriptorIsPresent = False
        If clientControllerId < TClientControllerId.CLIENT_CONTROLLER_ID_COUNT Then
            If inputCSVFileTestLineDataDescriptor(clientControllerId).dataDescriptorCount > 0 Then
                DataDescriptorIsPresent = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Present means at least one data entry was stored. An id of 2 or more counts as absent.
    ''' </summary>
    Private Function DataFieldIsPresent(clientControllerId As TClientControllerId) As Boolean
        ' Test to see if a data field exists
        DataFieldIsPresent = False
        If clientControllerId < TClientControllerId.CLIENT_CONTROLLER_ID_COUNT Then
            If inputCSVFileTestLineData(clientControllerId).dataFieldEntryCount > 0 Then
                DataFieldIsPresent = True
            End If
        End If
    End Function

    Private Sub ShowMessageForUnusedProtocolDataDescriptor(ByRef outputControlArray As COutputControlArray, clientControllerId As TClientControllerId)
        If clientControllerId < TClientControllerId.CLIENT_CONTROLLER_ID_COUNT Then
            ' The protocol is shown counting from 1, so id 0 appears as protocol 1.
            outputControlArray.outputTextBox.AddErrorMessage("A Data Descriptor is specified for protocol " + (clientControllerId + 1).ToString +
                                                             " on line number " + inputCSVFileTestLineSourceLineNumber.ToString + " but this is not in use.")
        End If
    End Sub

    Private Sub ShowMessageForUnusedProtocolDataField(ByRef outputControlArray As COutputControlArray, clientControllerId As TClientControllerId)
        If clientControllerId < TClientControllerId.CLIENT_CONTROLLER_ID_COUNT Then
            outputControlArray.outputTextBox.AddErrorMessage("A Data Field is specified for protocol " + (clientControllerId + 1).ToString +
                                                             " on line number " + inputCSVFileTestLineSourceLineNumber.ToString + " but this is not in use.")
        End If
    End Sub

    Private Sub ShowMessageForUnusedProtocolDataDescriptorAndDataField(ByRef outputControlArray As COutputControlArray, clientControllerId As TClientControllerId)
        If clientControllerId < TClientControllerId.CLIENT_CONTROLLER_ID_COUNT Then
            outputControlArray.outputTextBox.AddErrorMessage("A Data Descriptor and a Data Field are specified for protocol " + (clientControllerId + 1).ToString +
                                                             " on line number " + inputCSVFileTestLineSourceLineNumber.ToString + " but this is not in use.")
        End If
    End Sub

    Private Sub ShowMessageForMissingProtocolDataDescriptor(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine,
                                                            ByRef outputControlArray As COutputControlArray, clientControllerId As TClientControllerId)
        If clientControllerId < TClientControllerId.CLIENT_CONTROLLER_ID_COUNT Then
            ' Uses the header's client name, so the name array must hold an entry for this id.
            outputControlArray.outputTextBox.AddErrorMessage("No Data Descriptor is specified for " + inputCSVFileHeaderLine.clientNames(clientControllerId) +
                                                             " on line number " + inputCSVFileTestLineSourceLineNumber.ToString)
        End If
    End Sub

    Private Sub ShowMessageForMissingProtocolDataField(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine,
                                                       ByRef outputControlArray As COutputControlArray, clientControllerId As TClientControllerId)
        If clientControllerId < TClientControllerId.CLIENT_CONTROLLER_ID_COUNT Then
            outputControlArray.outputTextBox.AddErrorMessage("No Data Field is specified for " + inputCSVFileHeaderLine.clientNames(clientControllerId) +
                                                             " on line number " + inputCSVFileTestLineSourceLineNumber.ToString)
        End If
    End Sub

    Private Sub ShowMessageForMissingProtocolDataDescriptorAndDataField(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine,
                                                                        ByRef outputControlArray As COutputControlArray, clientControllerId As TClientControllerId)
        If clientControllerId < TClientControllerId.CLIENT_CONTROLLER_ID_COUNT Then
            outputControlArray.outputTextBox.AddErrorMessage("No Data Descriptor or Data Field is specified for " + inputCSVFileHeaderLine.clientNames(clientControllerId) +
                                                             " on line number " + inputCSVFileTestLineSourceLineNumber.ToString)
        End If
    End Sub

    Private Sub ShowMessageForMissingProtocol(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine,
                                              ByRef outputControlArray As COutputControlArray)
        Dim testTypeString As String = Nothing
        inputCSVFileTestLineTestType.GetTextForTestStepType(testTypeString)
        ' The step type text is fetched from the current step type, so this message is only
        ' meaningful after a known type was accepted.
        outputControlArray.outputTextBox.AddErrorMessage("A test of type " + testTypeString + " is defined for line number " +
                                                         inputCSVFileTestLineSourceLineNumber.ToString +
                                                         " but only one protocol is defined for this project.")
    End Sub

    Private Sub ShowMessageForNoProtocol(ByRef outputControlArray As COutputControlArray)
        outputControlArray.outputTextBox.AddErrorMessage("No protocols are defined for testing!")
    End Sub

    Private Sub ShowMessageForMissingAllProtocolDataDescriptorAndDataField(ByRef outputControlArray As COutputControlArray)
        outputControlArray.outputTextBox.AddErrorMessage("No Data Descriptor or Data Field are specified on line number " + inputCSVFileTestLineSourceLineNumber.ToString)
    End Sub

    Private Sub ShowMessageForMissingAllProtocolDataDescriptor(ByRef outputControlArray As COutputControlArray)
        outputControlArray.outputTextBox.AddErrorMessage("No Data Descriptor is specified on line number " + inputCSVFileTestLineSourceLineNumber.ToString)
    End Sub

    Public Sub ShowMessageForDataAndDataDescriptorMismatch(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, ByRef outputControlArray As COutputControlArray,
                                                           clientControllerId As TClientControllerId)
        outputControlArray.outputTextBox.AddErrorMessage("Data and Data Descriptors do not match for " + inputCSVFileHeaderLine.clientNames(clientControllerId) +
                                                         " on line number " + inputCSVFileTestLineSourceLineNumber.ToString)
    End Sub

    ''' <summary>
    ''' The item and sub-item numbers arrive already counted from 1.
    ''' </summary>
    Private Sub ShowMessageForIncompatibleDataDescriptorAndData(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, ByRef outputControlArray As COutputControlArray,
                                                                clientControllerId As TClientControllerId, descriptorItem As Integer, descriptorSubItem As Integer)
        outputControlArray.outputTextBox.AddErrorMessage("The data specified on line " + inputCSVFileTestLineSourceLineNumber.ToString +
                                                         " for data descriptor element " + descriptorItem.ToString + " and sub-element " +
                                                         descriptorSubItem.ToString + " for protocol " +
                                                         inputCSVFileHeaderLine.clientNames(clientControllerId) + " is incompatible.")
    End Sub

    ''' <summary>
    ''' All per-protocol objects are created here, so the checks and getters can read their counts
    ''' without testing for Nothing. This holds even when a line is rejected before its columns are
    ''' read.
    ''' </summary>
    Public Sub New()
        ' Ensure that all objects exist from the outset
        Dim clientIndex As TClientControllerId

        ' Initialise the results
        For clientIndex = TClientControllerId.CLIENT_CONTROLLER_ID_1 To TClientControllerId.CLIENT_CONTROLLER_ID_2
            inputCSVFileTestLineUniqueProtocolData(clientIndex) = New CInputCSVFileUniqueProtocolData
            inputCSVFileTestLineDataDescriptor(clientIndex) = New CDataDescriptor
            inputCSVFileTestLineData(clientIndex) = New CDataField
        Next clientIndex

    End Sub

    ''' <summary>
    ''' Runs the presence and absence batches in order, and each batch runs only while every earlier
    ''' one has matched. Returns 0 when all steps match, otherwise the running number of the first
    ''' step that did not.
    ''' </summary>
    Public Function TestDataAndDataDescriptorPresenceOrAbsenceBusinessRules() As Integer
        ' This test function is provided to test the following functions
        '   CheckDataFieldsAgainstDataDescriptors
        '   CheckDescriptorsAndDataFieldsAgainstTestTypes
        '       CheckDescriptorsAndDataFieldsForAtLeastOneProtocol
        '       CheckDescriptorsForAtLeastTwoProtocols
        '       CheckDescriptorsForAtLeastOneProtocol
        Dim functionResult As Integer
        Dim inputCSVFileHeaderLine As New CInputCSVFileHeaderLine
        Dim inputCSVFileTestLineTestBatch As CTestInputCSVFileTestLineTestBatch
        Dim outputControlArray As COutputControlArray
        Dim outputTextBox As COutputTextBox
        ' This control is not added to any form here. Messages from steps that are expected to
        ' fail collect in it and nowhere else.
        Dim outputRichTextBox As New RichTextBox
        ' Passed by reference to every batch run, so it counts steps across all batches in this
        ' function.
        Dim debugCount As Integer = 0
        functionResult = 0
        inputCSVFileTestLineTestBatch = Nothing
        outputTextBox = New COutputTextBox(outputRichTextBox)
        outputControlArray = New COutputControlArray(outputTextBox)

        If functionResult = 0 Then
            ' Protocol 1 (+ve data), Protocol 2 non-existent  (+ve data)
            inputCSVFileHeaderLine.clientCount = 1
            ' clientCount and clientInUse are set separately because the code reads them
            ' separately. A zero count is rejected before clientInUse is looked at.
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = False
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;0;TUSIGN16,1;;;;", True)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;;TUSIGN16,1;;;;", False)
            ' Tests with no data (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;1;;;;;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;;;;;;", False)
            ' Tests with data (-ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;0;TUSIGN16,1;;;700;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;;TUSIGN16,1;;;;TUSIGN32,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;1;TUSIGN16,1;;;789;", False)
            ' Run the batch test for Protocol 1 (+ve data), Protocol 2 non-existent
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Protocol 1 non-existent, Protocol 2 (+ve data)
            inputCSVFileHeaderLine.clientCount = 1
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = False
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data (+ve data descriptor) Protocol 1 non-existent
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;;;;;0;TUSIGN16,1", True)
            ' Tests with no data descriptor and no data (+ve data descriptor) Protocol 1 non-existent
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;;;;;;;;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;;;;;;;79;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;;;;;;;;", False)

            ' Tests with data (-ve data descriptor) Protocol 1 non-existent
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;0;TUSIGN16,1;;;700;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;;;;TUSIGN16,1;;;45;TUSIGN32,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;1;;;;789;TUSIGN16,1", False)
            ' Run the batch test for Protocol 1 non-existent, Protocol 2 (+ve data)
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Protocol 1 (+ve data), Protocol 2 (+ve data)  (+ve data)
            inputCSVFileHeaderLine.clientCount = 2
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2) = "Test Client 2"
            ' With both protocols in use, a protocol left completely empty is accepted, while a
            ' protocol with only a descriptor or only data is rejected.
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data and data descriptors for both protocols
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;0;TUSIGN8,1;;;0;TUSIGN16,1", True)
            ' Tests with a data descriptor or data missing for protocol 1
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;;;;TUSIGN16,1;;;9;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;;;99;;;;79;TUSIGN16,1", False)
            ' Tests with no data and no data descriptor for protocol 1
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;;;;;;;99;TUSIGN16,1", True)
            ' Tests with a data descriptor or data missing for protocol 2
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;0;TUSIGN16,1;;;700;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;;;99;TUSIGN16,1;;;;TUSIGN32,1", False)
            ' Tests with no data and no data descriptor for protocol 2
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;;;99;TUSIGN16,1;;;;", True)
            ' Tests with no data and no data descriptor for both protocols
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;;;;;;", False)
            ' Run the batch test for Protocol 1 (+ve data), Protocol 2 (+ve data)
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Write Last
            ' Protocol 1 (+ve data), Protocol 2 non-existent
            inputCSVFileHeaderLine.clientCount = 1
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = False
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with a data descriptor and no data (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;3;0;;TUSIGN16,1;;;;", True)
            ' Tests with no data descriptor
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;3;0;77;;;;;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;3;0;;;;;;", False)
            ' Tests with data or data descriptors for protocol 2 (-ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;3;0;;TUSIGN16,1;;;11;TUSIGN8,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;3;0;;TUSIGN16,1;;;700;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;3;0;;TUSIGN16,1;;;;TUSIGN32,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;3;0;1;TUSIGN16,1;;;789;TFLOAT,1", False)
            ' Run the batch test for Protocol 1 (+ve data), Protocol 2 non-existent
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Write Last
            ' Protocol 1 non-existent, Protocol 2 (+ve data)
            inputCSVFileHeaderLine.clientCount = 1
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = False
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with a data descriptor and no data (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;3;0;;;;;;TUSIGN16,1", True)
            ' Tests with data or no data descriptor
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;;;;;;;44;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;;;;;;;79;TDOUBLE,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;;;;;;;;", False)
            ' Tests with data or data descriptors for protocol 1 (-ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;3;0;0;TUSIGN16,1;;;;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;;;;TUSIGN16,1;;;;TUSIGN32,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;3;0;1;;;;;TUSIGN16,1", False)
            ' Run the batch test for Protocol 1 non-existent, Protocol 2 (+ve data)
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Write Last
            ' Protocol 1 (+ve data), Protocol 2 (+ve data)
            inputCSVFileHeaderLine.clientCount = 2
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2) = "Test Client 2"
            ' With both protocols in use, a descriptor on either protocol alone is enough, and any
            ' data field causes rejection.
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data descriptors and no data (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;3;0;;TUSIGN8,1;;;;TUSIGN16,1", True)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;;;44;;;;;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;;;;;;;;TUSIGN16,1", True)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;;;;TUSIGN16,1;;;;", True)
            ' Tests with data (-ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;3;0;;TUSIGN16,1;;;700;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;;;;TUSIGN16,1;;;445;TUSIGN32,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;;;99;;;;567;", False)
            ' Tests with no data and no data descriptor
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write Last;;;;;;;;", False)
            ' Run the batch test for Protocol 1 (+ve data), Protocol 2 (+ve data)
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Protocol 1 (+ve data), Protocol 2 non-existent  (+ve data)
            inputCSVFileHeaderLine.clientCount = 1
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = False
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;0;TUSIGN16,1;;;;", True)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;;TUSIGN16,1;;;;", False)
            ' Tests with no data (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;1;;;;;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;;;;;;", False)
            ' Tests with data (-ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;0;TUSIGN16,1;;;700;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;;TUSIGN16,1;;;;TUSIGN32,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;1;TUSIGN16,1;;;789;", False)
            ' Run the batch test for Protocol 1 (+ve data), Protocol 2 non-existent
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Protocol 1 non-existent, Protocol 2 (+ve data)
            inputCSVFileHeaderLine.clientCount = 1
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = False
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data (+ve data descriptor) Protocol 1 non-existent
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;;;;;0;TUSIGN16,1", True)
            ' Tests with no data descriptor and no data (+ve data descriptor) Protocol 1 non-existent
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;;;;;;;;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;;;;;;;79;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;;;;;;;;", False)
            ' Tests with data (-ve data descriptor) Protocol 1 non-existent
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;0;TUSIGN16,1;;;700;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;;;;TUSIGN16,1;;;45;TUSIGN32,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;1;;;;789;TUSIGN16,1", False)
            ' Run the batch test for Protocol 1 non-existent, Protocol 2 (+ve data)
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Protocol 1 (+ve data), Protocol 2 (+ve data)  (+ve data)
            inputCSVFileHeaderLine.clientCount = 2
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2) = "Test Client 2"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data and data descriptors for both protocols
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;0;TUSIGN8,1;;;0;TUSIGN16,1", True)
            ' Tests with a data descriptor or data missing for protocol 1
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;;;;TUSIGN16,1;;;9;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;;;99;;;;79;TUSIGN16,1", False)
            ' Tests with no data and no data descriptor for protocol 1
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;;;;;;;99;TUSIGN16,1", True)
            ' Tests with a data descriptor or data missing for protocol 2
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;0;TUSIGN16,1;;;700;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;;;99;TUSIGN16,1;;;;TUSIGN32,1", False)
            ' Tests with no data and no data descriptor for protocol 2
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;;;99;TUSIGN16,1;;;;", True)
            ' Tests with no data and no data descriptor for both protocols
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;;;;;;", False)
            ' Run the batch test for Protocol 1 (+ve data), Protocol 2 (+ve data)
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Compare Data Modifier
            ' Protocol 1 Valid, Protocol 2 Invalid
            inputCSVFileHeaderLine.clientCount = 1
            ' With only one protocol in use, every Compare Data Modifier line is expected to fail
            ' whatever its columns hold, because this type needs both protocols in use.
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = False
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2) = ""
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Data Modifier;3;0;;TUSIGN16,1;;;;", False)
            ' Run the batch test for Protocol 1 (+ve data), Protocol 2 non-existent
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Compare Data Modifier
            ' Protocol 1 Invalid, Protocol 2 Valid
            inputCSVFileHeaderLine.clientCount = 1
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = False
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = ""
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2) = "Test Client 2"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Data Modifier;3;0;;;;;;TUSIGN16,1", False)
            ' Run the batch test for Protocol 1 non-existent, Protocol 2 (+ve data)
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Compare Data Modifier
            ' Protocol 1 valid, Protocol 2 valid
            inputCSVFileHeaderLine.clientCount = 2
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2) = "Test Client 2"
            ' Only the line with a descriptor on each protocol and no data on either is expected
            ' to pass.
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Data Modifier;3;0;;TUSIGN16,1;;;;TUSIGN16,1", True)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Data Modifier;3;0;;TUSIGN16,1;;;;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Data Modifier;3;0;;TUSIGN16,1;;;34;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Data Modifier;3;0;;;;;;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Data Modifier;3;0;34;TUSIGN8,1;;;;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Data Modifier;3;0;;;;;;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Data Modifier;3;0;34;;;;543;", False)
            ' Run the batch test for Protocol 1 valid, Protocol 2 valid
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Compare direct
            ' Protocol 1 Valid, Protocol 2 Invalid
            inputCSVFileHeaderLine.clientCount = 1
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = False
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2) = ""
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Direct;3;0;;TUSIGN16,1;;;;", False)
            ' Run the batch test for Protocol 1 (+ve data), Protocol 2 non-existent
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Compare direct
            ' Protocol 1 Invalid, Protocol 2 Valid
            inputCSVFileHeaderLine.clientCount = 1
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = False
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = ""
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2) = "Test Client 2"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Direct;3;0;;;;;;TUSIGN16,1", False)
            ' Run the batch test for Protocol 1 non-existent, Protocol 2 (+ve data)
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Compare direct
            ' Protocol 1 valid, Protocol 2 valid
            inputCSVFileHeaderLine.clientCount = 2
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2) = "Test Client 2"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Direct;3;0;;TUSIGN16,1;;;;TUSIGN16,1", True)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Direct;3;0;;TUSIGN16,1;;;;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Direct;3;0;;TUSIGN16,1;;;34;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Direct;3;0;;;;;;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Direct;3;0;34;TUSIGN8,1;;;;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Direct;3;0;;;;;;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Direct;3;0;34;;;;543;", False)
            ' Run the batch test for Protocol 1 valid, Protocol 2 valid
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Read
            ' Protocol 1 (+ve data, no skip, checked), Protocol 2 non-existent  (+ve data, no skip)
            inputCSVFileHeaderLine.clientCount = 1
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = False
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with format with data descriptor (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;3;0;;TUSIGN16,1;;;;", True)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;3;0;67;TUSIGN16,1;;;;", False)
            ' Tests with no data descriptor (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;3;0;;;;;;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;3;0;578;;;;;", False)
            ' Tests with data (-ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;3;0;;TUSIGN16,1;;;700;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;3;0;;TUSIGN16,1;;;;TUSIGN32,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;3;0;;TUSIGN16,1;;;789;", False)
            ' Run the batch test for Protocol 1 (+ve data), Protocol 2 non-existent
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Read
            ' Protocol 1 non-existent, Protocol 2 (+ve data, no skip, checked)
            inputCSVFileHeaderLine.clientCount = 1
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = False
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data (+ve data descriptor) Protocol 1 non-existent
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;3;0;;;;;;TUSIGN16,1", True)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;;;;;;;612;TUSIGN16,1", False)
            ' Tests with no data descriptor and no data (+ve data descriptor) Protocol 1 non-existent
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;;;;;;;;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;;;;;;;157;", False)
            ' Tests with data (-ve data descriptor) Protocol 1 non-existent
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;3;0;0;TUSIGN16,1;;;;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;;;;TUSIGN16,1;;;;TUSIGN32,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;3;0;1;;;;;TUSIGN16,1", False)
            ' Run the batch test for Protocol 1 non-existent, Protocol 2 (+ve data)
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Read
            ' Protocol 1 (+ve data, no skip, checked), Protocol 2 (+ve data, no skip, checked)
            inputCSVFileHeaderLine.clientCount = 2
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2) = "Test Client 2"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data descriptors (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;3;0;;TUSIGN8,1;;;;TUSIGN16,1", True)
            ' Read accepts a descriptor on just one protocol when both are in use. A data value on
            ' any protocol is rejected.
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;;;;;;;;TUSIGN16,1", True)
            ' Tests with some data for protocol 1 (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;;;99;;;;;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;;;77;TUSIGN8,1;;;;TUSIGN16,1", False)
            ' Tests with data (-ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;3;0;;TUSIGN16,1;;;700;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;;;;TUSIGN16,1;;;;", True)
            ' Tests with no data and no data descriptor for both protocols
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Read;3;0;;;;;;", False)
            ' Run the batch test for Protocol 1 (+ve data), Protocol 2 (+ve data)
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        TestDataAndDataDescriptorPresenceOrAbsenceBusinessRules = functionResult
    End Function

    ''' <summary>
    ''' Runs the descriptor and data count batches for Write and Compare Predefined. Each batch runs
    ''' only while every earlier one has matched.
    ''' </summary>
    Public Function TestDataAndDataDescriptorCompatibilityBusinessRules() As Integer
        ' This test function is provided to test the following functions
        '   CheckDataFieldsAgainstDataDescriptors
        Dim functionResult As Integer
        Dim inputCSVFileHeaderLine As New CInputCSVFileHeaderLine
        Dim inputCSVFileTestLineTestBatch As CTestInputCSVFileTestLineTestBatch
        Dim outputControlArray As COutputControlArray
        Dim outputTextBox As COutputTextBox
        Dim outputRichTextBox As New RichTextBox
        Dim debugCount As Integer = 0
        functionResult = 0
        inputCSVFileTestLineTestBatch = Nothing
        outputTextBox = New COutputTextBox(outputRichTextBox)
        outputControlArray = New COutputControlArray(outputTextBox)

        If functionResult = 0 Then
            ' Write
            ' Protocol 1 (+ve data, no skip, checked), Protocol 2 non-existent  (+ve data, no skip)
            inputCSVFileHeaderLine.clientCount = 1
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = False
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with no skip (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;0;TUSIGN16,1;;;;", True)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;0;TUSIGN16,2;;;;", False)
            ' Tests with more data points than data descriptors (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;0,1;TUSIGN16,1;;;;", False)
            ' Tests with equal data points to data descriptors (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;0,1,2,3;TUSIGN16,1,TUSIGN16,1,TUSIGN8,1,TUSIGN8,1;;;;", True)
            ' Run the batch test for Protocol 1 (+ve data), Protocol 2 non-existent
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Write
            ' Protocol 1 non-existent, Protocol 2 (+ve data, no skip, checked)
            inputCSVFileHeaderLine.clientCount = 1
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = False
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 2"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with no skip (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;;;;;0;TFLOAT,1", True)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;;;;;99;TUSIGN16,2", False)
            ' Tests with more data points than data descriptors (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;;;;;45,45;TUSIGN16,1", False)
            ' Tests with equal data points to data descriptors (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;;;;;0,1,2,3;TUSIGN16,1,TUSIGN16,1,TUSIGN8,1,TUSIGN8,1", True)
            ' Run the batch test for Protocol 1 non-existent, Protocol 2 (+ve data)
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Write
            ' Protocol 1 (+ve data, no skip, checked), Protocol 2 (+ve data, no skip, checked)
            inputCSVFileHeaderLine.clientCount = 2
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2) = "Test Client 2"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;99;TUSIGN16,1;;;0;TFLOAT,1", True)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;56;TUSIGN8,2;;;99;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;45,12;TUSIGN8,1;;;45,45;TUSIGN16,2", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;12,23,35;TUSIGN32,3;;;0;TUSIGN16,1,TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;12;TUSIGN8,1;;;0,6,4;TUSIGN8,2", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;12,34;TUSIGN8,2;;;;", True)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;;;;;23;TDOUBLE,1", True)
            ' Run the batch test for Protocol 1 (+ve data), Protocol 2 (+ve data)
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Compare (Predefined)
            ' Protocol 1 (+ve data, no skip, checked), Protocol 2 non-existent  (+ve data, no skip)
            inputCSVFileHeaderLine.clientCount = 1
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = False
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with no skip (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;0;TUSIGN16,1;;;;", True)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;0;TUSIGN16,2;;;;", False)
            ' Tests with more data points than data descriptors (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;0,1;TUSIGN16,1;;;;", False)
            ' Tests with equal data points to data descriptors (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;0,1,2,3;TUSIGN16,1,TUSIGN16,1,TUSIGN8,1,TUSIGN8,1;;;;", True)
            ' Run the batch test for Protocol 1 (+ve data), Protocol 2 non-existent
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Compare (Predefined)
            ' Protocol 1 non-existent, Protocol 2 (+ve data, no skip, checked)
            inputCSVFileHeaderLine.clientCount = 1
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = False
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 2"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with no skip (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;;;;;0;TFLOAT,1", True)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;;;;;99;TUSIGN16,2", False)
            ' Tests with more data points than data descriptors (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;;;;;45,45;TUSIGN16,1", False)
            ' Tests with equal data points to data descriptors (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;;;;;0,1,2,3;TUSIGN16,1,TUSIGN16,1,TUSIGN8,1,TUSIGN8,1", True)
            ' Run the batch test for Protocol 1 non-existent, Protocol 2 (+ve data)
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Compare (Predefined)
            ' Protocol 1 (+ve data, no skip, checked), Protocol 2 (+ve data, no skip, checked)
            inputCSVFileHeaderLine.clientCount = 2
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2) = "Test Client 2"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Tests with data (+ve data descriptor)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;99;TUSIGN16,1;;;0;TFLOAT,1", True)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;56;TUSIGN8,2;;;99;TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;45,12;TUSIGN8,1;;;45,45;TUSIGN16,2", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;12,23,35;TUSIGN32,3;;;0;TUSIGN16,1,TUSIGN16,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;12;TUSIGN8,1;;;0,6,4;TUSIGN8,2", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;12,34;TUSIGN8,2;;;;", True)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Compare Predefined;3;0;;;;;23;TDOUBLE,1", True)
            ' Run the batch test for Protocol 1 (+ve data), Protocol 2 (+ve data)
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        TestDataAndDataDescriptorCompatibilityBusinessRules = functionResult
    End Function

    ''' <summary>
    ''' Runs the data type conversion batches for Write. Each batch runs only while every earlier
    ''' one has matched.
    ''' </summary>
    Public Function TestDataAndDataDescriptorCrossCompatibilityBusinessRules() As Integer
        ' This test function is provided to test the following functions
        '   CheckDataFieldsAndDataDescriptorsCrossCompatibility
        Dim functionResult As Integer
        Dim inputCSVFileHeaderLine As New CInputCSVFileHeaderLine
        Dim inputCSVFileTestLineTestBatch As CTestInputCSVFileTestLineTestBatch
        Dim outputControlArray As COutputControlArray
        Dim outputTextBox As COutputTextBox
        Dim outputRichTextBox As New RichTextBox
        Dim debugCount As Integer = 0
        functionResult = 0
        inputCSVFileTestLineTestBatch = Nothing
        outputTextBox = New COutputTextBox(outputRichTextBox)
        outputControlArray = New COutputControlArray(outputTextBox)

        If functionResult = 0 Then
            ' Write
            ' Protocol 1 (+ve data, no skip, checked), Protocol 2 non-existent  (+ve data, no skip)
            inputCSVFileHeaderLine.clientCount = 1
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = False
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Test data field type matches test data descriptor type
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;0;TUSIGN8,1;;;;", True)
            ' Test the UNSIGNED 8-bit integer test (fail upper and lower limits)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;256;TUSIGN8,1;;;;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;-129;TUSIGN8,1;;;;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;265,-129,256;TUSIGN8,3;;;;", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;255,-127,257;TUSIGN8,3;;;;", False)
            ' Run the batch test for Protocol 1 (+ve data), Protocol 2 non-existent
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Write
            ' Protocol 1 non-existent, Protocol 2 (+ve data, no skip, checked)
            inputCSVFileHeaderLine.clientCount = 1
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = False
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2) = "Test Client 2"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Test data field type matches test data descriptor type
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;;;;;0;TUSIGN8,1", True)
            ' Test the UNSIGNED 8-bit integer test (fail upper and lower limits)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;;;;;256;TUSIGN8,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;;;;;-129;TUSIGN8,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;;;;;265,-129,256;TUSIGN8,3", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;;;;;255,-127,257;TUSIGN8,3", False)
            ' Run the batch test for Protocol 1 non-existent, Protocol 2 (+ve data)
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        If functionResult = 0 Then
            ' Write
            ' Protocol 1 (+ve data), Protocol 2 (+ve data)  (+ve data)
            inputCSVFileHeaderLine.clientCount = 2
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = True
            inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = True
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = "Test Client 1"
            inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2) = "Test Client 2"
            inputCSVFileTestLineTestBatch = New CTestInputCSVFileTestLineTestBatch
            ' Test data field type matches test data descriptor type
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;0;TUSIGN8,1;;;99;TUSIGN8,1", True)
            ' Test the UNSIGNED 8-bit integer test (fail upper and lower limits)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;256;TUSIGN8,1;;;99;TUSIGN8,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;-129;TUSIGN8,1;;;99;TUSIGN8,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;265,-129,256;TUSIGN8,3;;;12,12,12;TUSIGN8,3", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;255,-127,257;TUSIGN8,3;;;0,1,2;TUSIGN8,3", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;255;TUSIGN8,1;;;999;TUSIGN8,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;-128;TUSIGN8,1;;;-129;TUSIGN8,1", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;2,3,4;TUSIGN8,3;;;256,257,1024;TUSIGN8,3", False)
            inputCSVFileTestLineTestBatch.AddTestBatchEntry("Test 0;Write;3;0;255,254,253;TUSIGN8,3;;;0,1,2000;TUSIGN8,3", False)
            ' Run the batch test for Protocol 1 (+ve data), Protocol 2 (+ve data)
            functionResult = TestRunBatchTest(inputCSVFileTestLineTestBatch, inputCSVFileHeaderLine, outputControlArray, debugCount)
        End If

        TestDataAndDataDescriptorCrossCompatibilityBusinessRules = functionResult
    End Function

    ''' <summary>
    ''' Batch strings are split on semicolons, not commas, so descriptor and data values in them can
    ''' contain commas.
    ''' </summary>
    Private Sub TestBuildInputCSVFileTestLine(ByRef inputCSVFileLine As CInputCSVFileLine, ByRef inputCSVFileLineText As String)
        ' Initialise an input CSV File line (just for testing purposes)
        CSV_Functions_SplitCSVColumns(inputCSVFileLineText, inputCSVFileLine.inputCSVFileColumns, Nothing, False, STRING_CONSTANTS_SEPARATOR_CHARACTER)
    End Sub

    ''' <summary>
    ''' The same instance checks every step, so the data and descriptor objects are replaced before
    ''' each one. Otherwise no step could be sure of starting without entries left by the previous
    ''' step. The unique protocol data is not replaced here.
    ''' </summary>
    Private Sub TestClearDataFieldsAndDescriptors()
        Dim clientControllerId As Integer = Nothing

        For clientControllerId = TClientControllerId.CLIENT_CONTROLLER_ID_1 To TClientControllerId.CLIENT_CONTROLLER_ID_2
            inputCSVFileTestLineData(clientControllerId) = New CDataField
            inputCSVFileTestLineDataDescriptor(clientControllerId) = New CDataDescriptor
        Next clientControllerId
    End Sub

    ''' <summary>
    ''' Runs one batch against this same instance and stops at the first step whose result differs
    ''' from its expected result. That includes a step expected to fail that passed. testStepTotal
    ''' is shared across batches, so the number returned is the step's position in the whole run.
    ''' For example, if the first batch has 7 steps and the third step of the second batch differs,
    ''' the result is 10. The result is 0 when every step matched.
    ''' </summary>
    Private Function TestRunBatchTest(ByRef testInputCSVFileTestLineTestBatch As CTestInputCSVFileTestLineTestBatch,
                                      ByRef testInputCSVFileHeaderLine As CInputCSVFileHeaderLine, ByRef testOutputControlArray As COutputControlArray,
                                      ByRef testStepTotal As Integer) As Integer
        ' Test whether or not data and data descriptors are present or absent depending on test type
        ' If any tests in the test batch fail, return the failed test step number
        ' If no tests from the batch fail, returns zero
        Dim testBatchStepCount As Integer = 0
        Dim testEntryFailed As Boolean
        Dim testInputCSVFileLine As CInputCSVFileLine

        ' Initialise the batch test result to a pass
        testEntryFailed = False
        ' Create a blank CSVFileLine to test the given lines
        testInputCSVFileLine = New CInputCSVFileLine
        ' Initialise the result to a pass
        TestRunBatchTest = 0

        ' Run test steps for the batch until one fails
        Do While testBatchStepCount < testInputCSVFileTestLineTestBatch.entryCount And Not testEntryFailed
            ' Increment the step count
            testStepTotal = testStepTotal + 1
            ' Initialise the CSV file test line
            TestClearDataFieldsAndDescriptors()
            ' Build the CSV File line under test
            TestBuildInputCSVFileTestLine(testInputCSVFileLine, testInputCSVFileTestLineTestBatch.testBatchSteps(testBatchStepCount).entryText)
            ' Check to see if the step failed
            If AddInputCSVFileTestLine(testInputCSVFileLine, testInputCSVFileHeaderLine, 0, testOutputControlArray) <> testInputCSVFileTestLineTestBatch.testBatchSteps(testBatchStepCount).entryResult Then
                ' Setting this ends the loop without advancing, so the remaining steps of the
                ' batch are not run.
                testEntryFailed = True
                TestRunBatchTest = testStepTotal
            Else
                testBatchStepCount = testBatchStepCount + 1
            End If
        Loop

    End Function

    ''' <summary>
    ''' Holds the text and expected result of each step in a batch, in the order they were added.
    ''' </summary>
    Private Class CTestInputCSVFileTestLineTestBatch

        ''' <summary>
        ''' This is the number of real entries. The array always has at least one slot, so its
        ''' length is not the entry count.
        ''' </summary>
        Public entryCount As Integer

        ' Test step entries in the batch
        Public testBatchSteps() As TestInputCSVFileTestLineTestBatchEntry

        ''' <summary>
        ''' Grows the array by one slot per entry. The constructor's single slot is reused by the
        ''' first entry, so after n entries the array holds exactly slots 0 to n-1.
        ''' </summary>
        Public Sub AddTestBatchEntry(ByRef entryText As String, entryResult As Boolean)
            ' Expand the array and add the entry
            ReDim Preserve testBatchSteps(entryCount)
            ' The entries are a structure held in the array, so assigning to the element's fields
            ' changes the stored entry directly.
            testBatchSteps(entryCount).entryText = entryText
            testBatchSteps(entryCount).entryResult = entryResult
            entryCount = entryCount + 1
        End Sub

        Public Sub New()
            entryCount = 0
            ' One empty slot is made so the array is never Nothing, even for a batch with no
            ' entries.
            ReDim testBatchSteps(0)
        End Sub
    End Class

    ''' <summary>
    ''' A value type, so each array slot holds its own text and expected result.
    ''' </summary>
    Private Structure TestInputCSVFileTestLineTestBatchEntry
        ' Test step entry in the batch
        Dim entryText As String
        Dim entryResult As Boolean
    End Structure
End Class
