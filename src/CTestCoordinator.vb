' Runs a test script against up to two client controllers on a background thread, writing each
' action to an output text box that is saved to a file at the end. StartTest copies its arguments
' into fields and starts TestCoordinatorThread. That worker looks up the clients named in the
' header line, starts their sessions, walks the script lines, then stops the sessions, stores the
' log and clears testRunning. Each test line goes through ExecuteTestStep, where each in-use
' controller fills a fresh message buffer, then through ProcessTestStepResults, which picks a
' handler by step type to read values back, print them and report compare outcomes. StopTest sets
' a flag the worker checks before each line.
Imports System.Threading

Public Class CTestCoordinator
    ''' <summary>
    ''' Slot 0 and slot 1 hold the controllers for client index 0 and 1 of the header line, and
    ''' every loop here runs 0 To 1 and checks clientInUse before touching a slot. A slot not in use
    ''' keeps whatever it held before; readers pass over it through those clientInUse checks.
    ''' </summary>
    Private clientControllers(1) As CClientController

    ''' <summary>
    ''' Written by StopTest on the caller's thread and read by the worker before each script line
    ''' and once after the loop; StartTest clears it before the worker starts.
    ''' </summary>
    Private testStopRequested As Boolean

    ''' <summary>
    ''' These five references are handed over by StartTest so the worker thread, which takes no
    ''' arguments, can reach them. The worker reads them for the whole run, so a later StartTest
    ''' call replaces what a still-running worker sees.
    ''' </summary>
    Private testCoordinatorProjectData As CProjectData
    Private testCoordinatorInputCSVFile As CInputCSVFile
    Private testCoordinatorClientControllerList As CClientControllerList
    ''' <summary>
    ''' Passed only to StopClientControllers, at the end of the run.
    ''' </summary>
    Private testCoordinatorPortList As CPortList
    ''' <summary>
    ''' Its outputTextBox receives the header, config, step, result and stop lines, and is finally
    ''' saved with StoreContentToFile.
    ''' </summary>
    Private testCoordinatorOutputControlArray As COutputControlArray

    ' Public subroutines for starting, stopping and terminatings the test
    Public Sub StartTest(ByRef projectData As CProjectData, _
                         ByRef inputCSVFile As CInputCSVFile, _
                         ByRef clientControllerList As CClientControllerList, _
                         ByRef portList As CPortList, ByRef outputControlArray As COutputControlArray)

        testCoordinatorProjectData = projectData
        testCoordinatorInputCSVFile = inputCSVFile
        testCoordinatorClientControllerList = clientControllerList
        testCoordinatorPortList = portList
        testCoordinatorOutputControlArray = outputControlArray
        ' Cleared here, not by the worker, so a stop asked for before the worker runs still holds.
        testStopRequested = False

        ' The thread reference is local and never joined, so StartTest returns as soon as the
        ' worker starts. Callers see progress through projectData.testRunning, which the worker
        ' sets only once both client lookups and session starts succeeded and clears as its last
        ' step.
        Dim coordinatorThread As Thread

        coordinatorThread = New Thread(AddressOf TestCoordinatorThread)
        coordinatorThread.Start()

    End Sub

    ''' <summary>
    ''' Body of the background run. A failed lookup or session start skips the script loop but still
    ''' falls through to stopping sessions and saving the log, so a run that does not throw ends
    ''' with StopClientControllers, StoreContentToFile and testRunning = False, in that order.
    ''' </summary>
    Private Sub TestCoordinatorThread()

        ' Three cursors: inputCSVFileLineIndex walks inputCSVFileLineTypes over all lines, while
        ' commentLineIndex and testLineIndex, which start at 0 as Integer locals, index the
        ' separate comment and test arrays. For line types comment, test, comment, test the loop
        ' reads comment 0, test 0, comment 1, test 1.
        Dim inputCSVFileLineIndex As Integer = 0
        Dim commentLineIndex As Integer
        Dim testLineIndex As Integer

        Dim configDetailsArray() As String = Nothing

        Dim i As Integer
        Dim inUse As Boolean

        ' Add header text to output 
        testCoordinatorOutputControlArray.outputTextBox.AddHeaderLine(testCoordinatorProjectData)

        ' Get client controllers
        If GetClientControllers(testCoordinatorInputCSVFile.inputCSVFileHeaderLine, _
                                testCoordinatorClientControllerList) = True Then
            ' Start client controllers
            If StartClientControllers(testCoordinatorInputCSVFile.inputCSVFileHeaderLine) = True Then
                ' Add config data to output
                For i = 0 To 1
                    ' Config details are written only for in-use clients, with the slot index i
                    ' passed along with the controller's own name.
                    inUse = testCoordinatorInputCSVFile.inputCSVFileHeaderLine.clientInUse(i)
                    If inUse = True Then
                        ' The same configDetailsArray variable is passed to GetConfigDetails for
                        ' each client and then handed straight to AddClientControllerConfig, so
                        ' one client's details are printed before the next client's call.
                        clientControllers(i).GetConfigDetails(configDetailsArray)
                        testCoordinatorOutputControlArray.outputTextBox.AddClientControllerConfig( _
                            clientControllers(i).clientName, _
                            i, configDetailsArray)
                    End If
                Next i
                testCoordinatorOutputControlArray.outputTextBox.AddSeparatorLine()

                ' Execute test steps
                ' Set only after both lookup and session start succeeded. On any failure the loop
                ' is skipped, and the flag is cleared at the end either way.
                testCoordinatorProjectData.testRunning = True
                ' The stop flag is tested only here, at the top of each line, so a StopTest during
                ' a step lets that step finish and print its results before the loop exits. With
                ' inputCSVFileLineCount = 0 the body never runs, and the sessions are started and
                ' stopped with nothing in between.
                Do While (inputCSVFileLineIndex < testCoordinatorInputCSVFile.inputCSVFileLineCount) And _
                          testStopRequested = False
                    ' Allow interupt
                    Application.DoEvents()


                    ' Process test lines
                    If testCoordinatorInputCSVFile.inputCSVFileLineTypes(inputCSVFileLineIndex) = _
                                    TInputCSVFileLineType.INPUT_CSV_FILE_LINE_TYPE_COMMENT_LINE Then
                        ' echo comment
                        testCoordinatorOutputControlArray.outputTextBox.AddComment( _
                            testCoordinatorInputCSVFile.inputCSVFileCommentLines(commentLineIndex).inputCSVFileCommentLine)
                        ' Only comment lines advance this cursor, keeping it in step with
                        ' inputCSVFileCommentLines while the test cursor stays where it is.
                        commentLineIndex = commentLineIndex + 1
                    Else
                        ' execute line
                        testCoordinatorOutputControlArray.outputTextBox.AddMessage("Test step " + (testLineIndex + 1).ToString + _
                            " for parameter " + _
                            testCoordinatorInputCSVFile.inputCSVFileTestLines(testLineIndex).inputCSVFileTestLineParameterName)
                        ' The step message above is numbered testLineIndex + 1, so the first test
                        ' line prints as step 1 however many comment lines come before it.
                        ExecuteTestStep(testCoordinatorInputCSVFile.inputCSVFileHeaderLine, _
                            testCoordinatorInputCSVFile.inputCSVFileTestLines(testLineIndex), _
                            testCoordinatorClientControllerList, _
                            testCoordinatorOutputControlArray)
                        ' Advanced only after the step, so the message above and ExecuteTestStep
                        ' both used the same test line.
                        testLineIndex = testLineIndex + 1
                    End If

                    ' Update line index
                    inputCSVFileLineIndex = inputCSVFileLineIndex + 1
                Loop

            End If
        End If

        ' Stop client controllers
        StopClientControllers(testCoordinatorInputCSVFile.inputCSVFileHeaderLine, _
            testCoordinatorPortList)

        ' The stop line is added whenever the flag is set, including when StopTest arrived after
        ' the last line had already run; a run that reaches the end of the script without a stop
        ' request gets no such line.
        If testStopRequested = True Then
            ' Say what happened and add end line to output 
            testCoordinatorOutputControlArray.outputTextBox.AddStopLine(testCoordinatorProjectData)
        End If

        ' Store output log to file
        testCoordinatorOutputControlArray.outputTextBox.StoreContentToFile(testCoordinatorProjectData.projectPath, _
            testCoordinatorProjectData.projectFileName)

        ' Cleared last, after the sessions are stopped and the log is stored, so a caller polling
        ' testRunning does not see False while those steps are still going on. If lookup or
        ' session start failed, this is the only assignment to testRunning the run makes.
        testCoordinatorProjectData.testRunning = False

    End Sub

    ''' <summary>
    ''' Runs one test line. The descriptors and data fields are fetched for both client indexes
    ''' first, then each in-use client processes the step into its own new message buffer, and all
    ''' collected results go to ProcessTestStepResults together. Indexes not in use leave their
    ''' buffer Nothing and their result at the enum's default value.
    ''' </summary>
    Public Sub ExecuteTestStep(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                               ByRef inputCSVFileTestLine As CInputCSVFileTestLine, _
                               ByRef clientControllerList As CClientControllerList, _
                               ByRef outputControlArray As COutputControlArray)
        Dim clientControllerTestStepResults(1) As TTestStepResult
        Dim clientControllerId As Integer
        Dim clientControllerMessageBuffers(1) As CTestCoordinatorMessageBuffer
        Dim clientControllerDataDescriptors(1) As CDataDescriptor
        Dim clientControllerDataFields(1) As CDataField
        Dim errorText(1) As String
        Dim inUse As Boolean

        ' Execute test step for each client controller
        For clientControllerId = 0 To 1
            ' Fetched for both indexes whether or not a client is in use; the compare handlers
            ' later read the descriptors of both indexes side by side.
            inputCSVFileTestLine.GetProtocolDataDescriptor(clientControllerId, _
                clientControllerDataDescriptors(clientControllerId))
            inputCSVFileTestLine.GetProtocolDataField(clientControllerId, _
                clientControllerDataFields(clientControllerId))
        Next clientControllerId

        For clientControllerId = 0 To 1
            inUse = inputCSVFileHeaderLine.clientInUse(clientControllerId)
            If inUse = True Then
                ' A new buffer per client per step, so values from an earlier step are not read
                ' back. It is created even when nothing is sent, and ProcessTestStepResults relies
                ' on that when it resets bufferIndex on every in-use client's buffer.
                clientControllerMessageBuffers(clientControllerId) = New CTestCoordinatorMessageBuffer
                ' The controller is called only when this client has something to describe or
                ' send: at least one descriptor entry or one data field entry. Otherwise its
                ' result keeps the default value of TTestStepResult, which CheckForErrors later
                ' compares against TEST_STEP_RESULT_OK.
                If clientControllerDataDescriptors(clientControllerId).dataDescriptorCount > 0 Or _
                   clientControllerDataFields(clientControllerId).dataFieldEntryCount > 0 Then
                    Application.DoEvents()
                    ' errorText(clientControllerId) is passed to ProcessTestStep and later shown
                    ' by OutputTestErrorResult when this client's step result is not OK.
                    clientControllerTestStepResults(clientControllerId) = _
                        clientControllers(clientControllerId).ProcessTestStep(inputCSVFileTestLine, _
                        clientControllerDataDescriptors(clientControllerId), _
                        clientControllerDataFields(clientControllerId), _
                        clientControllerMessageBuffers(clientControllerId), outputControlArray, _
                        errorText(clientControllerId))
                End If
            End If
        Next clientControllerId

        ' Called for every test line, even when no controller was called, so the type-specific
        ' handler runs once per line.
        ProcessTestStepResults(inputCSVFileHeaderLine, _
                               inputCSVFileTestLine, _
                               clientControllerMessageBuffers, _
                               clientControllerDataDescriptors, _
                               clientControllerDataFields, _
                               outputControlArray, _
                               errorText, _
                               clientControllerTestStepResults)

    End Sub

    ''' <summary>
    ''' Sets the flag and returns at once without waiting for the worker. The run then ends after
    ''' the current line: the loop exits, sessions are stopped, a stop line is added and the log is
    ''' stored.
    ''' </summary>
    Public Sub StopTest(ByRef projectData As CProjectData, ByRef clientControllerList As CClientControllerList, ByRef portList As CPortList)
        testStopRequested = True
    End Sub

#Region "Private subroutines used for getting and starting/stopping client controllers"
    ''' <summary>
    ''' Starts with both controller slots cleared and no stop request pending.
    ''' </summary>
    Public Sub New()
        DestroyClientControllers()
        testStopRequested = False
    End Sub

    ''' <summary>
    ''' Clears both slots, so StopClientControllers, which passes over Nothing slots, stops nothing
    ''' after a failed lookup.
    ''' </summary>
    Private Sub DestroyClientControllers()
        Dim clientControllerId As Integer

        For clientControllerId = 0 To 1
            clientControllers(clientControllerId) = Nothing
        Next clientControllerId

    End Sub

    ''' <summary>
    ''' Resolves each in-use client by its header-line name into the matching controller slot. A
    ''' failed lookup does not stop the loop, so every name is tried, but any failure clears both
    ''' slots and returns False, leaving no half-filled pair. Example: slot 0 found and slot 1 not
    ''' found ends with both slots Nothing and the worker going straight to shutdown.
    ''' </summary>
    Private Function GetClientControllers(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                          ByRef clientControllerList As CClientControllerList) As Boolean
        Dim clientControllerIndex As Integer
        Dim result As Boolean

        result = True

        For clientControllerIndex = 0 To 1
            If inputCSVFileHeaderLine.clientInUse(clientControllerIndex) = True Then
                ' The found controller is written into the slot through the ByRef argument, and a
                ' False return is treated as not found.
                If clientControllerList.GetClientControllerByName(inputCSVFileHeaderLine.clientNames(clientControllerIndex), _
                                            clientControllers(clientControllerIndex)) = False Then
                    result = False
                End If
            End If
        Next clientControllerIndex

        If result = False Then
            DestroyClientControllers()
        End If

        GetClientControllers = result
    End Function


    ''' <summary>
    ''' Starts a session on each in-use controller and announces each outcome under the controller's
    ''' name. A failure does not stop the loop, so the other client is still started; the function
    ''' only reports False, and sessions already started are left for StopClientControllers, which
    ''' the worker calls afterwards in every case. In-use slots are dereferenced without a Nothing
    ''' check, so GetClientControllers must have returned True first.
    ''' </summary>
    Private Function StartClientControllers(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine) As Boolean
        Dim clientControllerIndex As Integer
        Dim result As Boolean
        Dim startSessionAnnouncer As New CStartSessionAnnouncer
        Dim startSessionResult As TStartSessionResult

        result = True

        For clientControllerIndex = 0 To 1
            If inputCSVFileHeaderLine.clientInUse(clientControllerIndex) = True Then
                startSessionResult = clientControllers(clientControllerIndex).StartSession()
                startSessionAnnouncer.Announce(startSessionResult, clientControllers(clientControllerIndex).clientName)
                ' Any result other than START_SESSION_RESULT_OK counts as a failure, and one
                ' failure is enough to keep the worker from running the script.
                If startSessionResult <> TStartSessionResult.START_SESSION_RESULT_OK Then
                    result = False
                End If
            End If
        Next clientControllerIndex

        StartClientControllers = result

    End Function

    ''' <summary>
    ''' Stops and announces every in-use client that was found, continuing past failures. It returns
    ''' False if any stop was not OK.
    ''' </summary>
    Private Function StopClientControllers(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                           ByRef portList As CPortList) As Boolean
        Dim clientControllerIndex As Integer
        Dim result As Boolean
        Dim stopSessionAnnouncer As New CStopSessionAnnouncer
        Dim stopSessionResult As TStopSessionResult

        result = True

        For clientControllerIndex = 0 To 1
            ' AndAlso matters here: after a failed lookup the slots are Nothing, and the second
            ' test keeps StopSession from being called on them. Sessions whose start failed are
            ' still stopped, since only lookup success is checked.
            If inputCSVFileHeaderLine.clientInUse(clientControllerIndex) = True AndAlso clientControllers(clientControllerIndex) IsNot Nothing Then
                stopSessionResult = clientControllers(clientControllerIndex).StopSession(portList)
                stopSessionAnnouncer.Announce(stopSessionResult, clientControllers(clientControllerIndex).clientName)
                If stopSessionResult <> TStopSessionResult.STOP_SESSION_RESULT_OK Then
                    result = False
                End If
            End If
        Next clientControllerIndex

        StopClientControllers = result
    End Function
#End Region

#Region "Private subroutines used for carrying out test step and outputing result"
    ''' <summary>
    ''' Sends a step's collected results to the handler for its test step type after resetting each
    ''' in-use buffer. Step types not listed in the Select Case produce no output. The Object return
    ''' value is always 0.
    ''' </summary>
    Private Function ProcessTestStepResults(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                            ByRef inputCSVFileTestLine As CInputCSVFileTestLine, _
                                            ByRef clientControllerMessageBuffer() As CTestCoordinatorMessageBuffer, _
                                            ByRef clientControllerDataDescriptor() As CDataDescriptor, _
                                            ByRef clientControllerData() As CDataField, _
                                            ByRef outputControlArray As COutputControlArray, _
                                            ByRef errorText() As String, _
                                            ByRef clientControllerTestStepResults() As TTestStepResult) As Object
        Dim clientControllerId As Integer
        ' Set all message buffers to be empty
        For clientControllerId = 0 To 1
            If inputCSVFileHeaderLine.clientInUse(clientControllerId) = True Then
                ' Sets bufferIndex back to 0 before any handler reads from the buffer. Unused
                ' clients are passed over because ExecuteTestStep created no buffer for them.
                clientControllerMessageBuffer(clientControllerId).bufferIndex = 0
            End If
        Next clientControllerId

        Select Case inputCSVFileTestLine.inputCSVFileTestLineTestType.testStepType
            ' Write and Write Last steps are logged the same way, as the values each client holds
            ' after the step.
            Case TTestStepType.TEST_STEP_TYPE_WRITE, TTestStepType.TEST_STEP_TYPE_WRITE_LAST
                ProcessWriteTestResults(inputCSVFileHeaderLine, inputCSVFileTestLine, _
                                clientControllerMessageBuffer, clientControllerDataDescriptor, _
                                outputControlArray, errorText, clientControllerTestStepResults)
            Case TTestStepType.TEST_STEP_TYPE_COMPARE_DIRECT
                ProcessCompareDirectTestResults(inputCSVFileHeaderLine, inputCSVFileTestLine, _
                                clientControllerMessageBuffer, clientControllerDataDescriptor, _
                                outputControlArray, errorText, clientControllerTestStepResults)
            Case TTestStepType.TEST_STEP_TYPE_COMPARE_PREDEFINED
                ProcessComparePredefinedTestResults(inputCSVFileHeaderLine, inputCSVFileTestLine, _
                                clientControllerMessageBuffer, clientControllerDataDescriptor, _
                                clientControllerData, outputControlArray, errorText, clientControllerTestStepResults)
            Case TTestStepType.TEST_STEP_TYPE_COMPARE_DATA_MODIFIER
                ProcessCompareDataModifierTestResults(inputCSVFileHeaderLine, inputCSVFileTestLine, _
                                clientControllerMessageBuffer, clientControllerDataDescriptor, _
                                outputControlArray, errorText, clientControllerTestStepResults)
            Case TTestStepType.TEST_STEP_TYPE_READ
                ProcessReadTestResults(inputCSVFileHeaderLine, inputCSVFileTestLine, _
                                clientControllerMessageBuffer, clientControllerDataDescriptor, _
                                outputControlArray, errorText, clientControllerTestStepResults)
        End Select
        ProcessTestStepResults = 0
    End Function

    ''' <summary>
    ''' Prints, for each in-use client, every value the write step left in its buffer, in descriptor
    ''' order. If any in-use client's step result was not OK, only the error messages are printed.
    ''' Example: a non-string entry with count 3 then a string entry with count 4 print numbers (0),
    ''' (1), (2) for the three values and (3) for the string; a later value would again be (3), then
    ''' (4).
    ''' </summary>
    Private Sub ProcessWriteTestResults(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                        ByRef inputCSVFileTestLine As CInputCSVFileTestLine, _
                                        ByRef clientControllerMessageBuffer() As CTestCoordinatorMessageBuffer, _
                                        ByRef clientControllerDataDescriptor() As CDataDescriptor, _
                                        ByRef outputControlArray As COutputControlArray, _
                                        ByRef errorText() As String, _
                                        ByRef clientControllerTestStepResults() As TTestStepResult)
        Dim clientControllerId As Integer
        Dim dataDescriptorIndex As Integer = 0
        Dim dataFieldEntryIndex As Integer
        Dim resultNumber As Integer
        Dim stringResult As String = Nothing
        Dim testCoordinatorResultSet As New CTestCoordinatorResultSet

        If CheckForErrors(inputCSVFileHeaderLine, clientControllerTestStepResults, _
                           errorText, outputControlArray) = False Then
            ' Process results
            For clientControllerId = 0 To 1
                ' Numbering restarts at 0 for each client. Each non-string value gets its own
                ' number. Only a client in use has a buffer to read.
                resultNumber = 0
                If inputCSVFileHeaderLine.clientInUse(clientControllerId) AndAlso clientControllerDataDescriptor(clientControllerId).dataDescriptorCount > 0 Then
                    For dataDescriptorIndex = 0 To clientControllerDataDescriptor(clientControllerId).dataDescriptorCount - 1
                        If clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex).dataDescriptorDataType = _
                                TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING Then
                            ' A string entry is read as one value: dataDescriptorDataTypeCount
                            ' bytes become one string, which is stored in this client's result
                            ' slot and printed once under the current resultNumber.
                            GetStringResult(clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex), _
                                            clientControllerMessageBuffer(clientControllerId), stringResult)
                            ' The client index is cast straight to TTestCoordinatorResultIndex
                            ' while OutputWriteResults reads results(clientControllerId), so the
                            ' two must name the same slot.
                            testCoordinatorResultSet.AddAndConvertStringResult(stringResult, _
                                                                               TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING, _
                                                                               CType(clientControllerId, TTestCoordinatorResultIndex))
                            OutputWriteResults(inputCSVFileHeaderLine, _
                                               CType(clientControllerId, TClientControllerId), _
                                               outputControlArray, testCoordinatorResultSet, _
                                               clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex), _
                                               resultNumber)

                        Else
                            ' A non-string entry with count N is read as N separate values of its
                            ' type, each printed with its own number. GetTypeValue overwrites this
                            ' client's result slot each time, so each value is printed before the
                            ' next read.
                            For dataFieldEntryIndex = 0 To clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex).dataDescriptorDataTypeCount - 1
                                ' Place value in buffer
                                clientControllerMessageBuffer(clientControllerId).GetTypeValue( _
                                    clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex).dataDescriptorDataType, _
                                    testCoordinatorResultSet.results(clientControllerId))
                                OutputWriteResults(inputCSVFileHeaderLine, _
                                                   CType(clientControllerId, TClientControllerId), _
                                                   outputControlArray, testCoordinatorResultSet, _
                                                   clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex), _
                                                   resultNumber)
                                resultNumber = resultNumber + 1
                            Next dataFieldEntryIndex
                        End If
                    Next dataDescriptorIndex
                End If
            Next clientControllerId
        End If
    End Sub

    ''' <summary>
    ''' Formats one write line from the entry's type text and the client's result text. Example:
    ''' resultNumber 2 gives a line starting "(2) ", then the client's header-line name, " wrote
    ''' type ", the type text, " with value = " and the value.
    ''' </summary>
    Private Sub OutputWriteResults(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                   ByVal clientControllerId As TClientControllerId, _
                                   ByRef outputControlArray As COutputControlArray, _
                                   ByRef testCoordinatorResultSet As CTestCoordinatorResultSet, _
                                   ByRef dataDescriptorEntry As CDataDescriptorEntry, _
                                   ByVal resultNumber As Integer)
        Dim writeMessage As String = Nothing
        Dim resultText As String
        Dim dataDescriptorTypeText As String = Nothing

        resultText = Nothing

        dataDescriptorEntry.GetDataDescriptorTypeText(dataDescriptorTypeText)
        testCoordinatorResultSet.results(clientControllerId).GetResultText(resultText)
        writeMessage = "(" + resultNumber.ToString + ") " + _
                       inputCSVFileHeaderLine.clientNames(clientControllerId) + _
                       " wrote type " + _
                       dataDescriptorTypeText + _
                       " with value = " + _
                       resultText
        outputControlArray.outputTextBox.AddMessage(writeMessage)

    End Sub

    ''' <summary>
    ''' Shows both clients' values for one descriptor entry, reduces the first BIT-operation side to
    ''' the single bit named by its entry, and compares the two results.
    ''' PerformCompareDataModifierOperation calls it only when one side is BIT and the other NORMAL,
    ''' so exactly one side is reduced, and that bit is compared against the other client's whole
    ''' value.
    ''' </summary>
    Private Sub OutputBitCompareResults(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                        ByRef outputControlArray As COutputControlArray, _
                                        ByRef testCoordinatorResultSet As CTestCoordinatorResultSet, _
                                        ByRef dataDescriptors() As CDataDescriptor, _
                                        ByRef dataDescriptorIndex As Integer)
        Dim bitNumber As Integer
        Dim bitFound As Boolean
        Dim clientIndex As Integer
        Dim compareResult As Boolean
        Dim dataDescriptorTypeText As String = Nothing
        Dim resultText As String = Nothing
        bitFound = False

        ' These lines print the values as read, before any bit is taken, and the loop expects both
        ' descriptors to have an entry at dataDescriptorIndex.
        For clientIndex = 0 To 1
            dataDescriptors(clientIndex).dataDescriptorItems(dataDescriptorIndex).GetDataDescriptorTypeText(dataDescriptorTypeText)
            testCoordinatorResultSet.GetResultText(clientIndex, resultText)
            outputControlArray.outputTextBox.AddMessage(inputCSVFileHeaderLine.clientNames(clientIndex) + _
                          " read type " + dataDescriptorTypeText + " with value " + resultText)
        Next clientIndex
        ' Find Bit
        clientIndex = 0
        ' Stops at the first client whose entry uses the BIT operation; if neither does, no bit
        ' line is printed and the comparison uses the full values.
        Do While (clientIndex < TClientControllerId.CLIENT_CONTROLLER_ID_COUNT) And _
                 bitFound = False
            If dataDescriptors(clientIndex).dataDescriptorItems(dataDescriptorIndex).dataDescriptorOperation = _
                               TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_BIT Then
                bitFound = True
                bitNumber = dataDescriptors(clientIndex).dataDescriptorItems(dataDescriptorIndex).dataDescriptorBitNumber
                ' SetBitValue changes the stored result itself, so the text fetched next and the
                ' CompareResults call below both use the bit, not the full value.
                testCoordinatorResultSet.results(clientIndex).SetBitValue(bitNumber)
                testCoordinatorResultSet.GetResultText(clientIndex, resultText)
                outputControlArray.outputTextBox.AddMessage(inputCSVFileHeaderLine.clientNames(clientIndex) + _
                              " bit number " + bitNumber.ToString + " with value " + resultText)
            End If
            clientIndex = clientIndex + 1
        Loop

        ' Check it
        compareResult = testCoordinatorResultSet.CompareResults()
        If compareResult = False Then
            outputControlArray.outputTextBox.AddErrorMessage("Bit compare failed")
        Else
            outputControlArray.outputTextBox.AddPassMessage("Bit compare OK")
        End If
    End Sub


    ''' <summary>
    ''' Compares client 0 and client 1 value by value for a compare-direct step. The loop follows
    ''' client 0's descriptor and reads both buffers at the same entry index, so it needs both
    ''' clients in use and descriptors of the same shape; an unused client has no buffer. Each
    ''' comparison prints through OutputCompareDirectTestResults with a counter that, like the write
    ''' numbering, advances only for non-string values.
    ''' </summary>
    Private Sub ProcessCompareDirectTestResults(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                                ByRef inputCSVFileTestLine As CInputCSVFileTestLine, _
                                                ByRef clientControllerMessageBuffer() As CTestCoordinatorMessageBuffer, _
                                                ByRef clientControllerDataDescriptor() As CDataDescriptor, _
                                                ByRef outputControlArray As COutputControlArray, _
                                                ByRef errorText() As String, _
                                                ByRef clientControllerTestStepResults() As TTestStepResult)

        Dim compareResult As Boolean
        Dim counter As Integer = 0
        Dim clientControllerId As Integer
        Dim dataDescriptorIndex As Integer
        Dim dataFieldEntryIndex As Integer
        Dim testCoordinatorResultSet As New CTestCoordinatorResultSet
        Dim dataStr As String = Nothing

        If CheckForErrors(inputCSVFileHeaderLine, clientControllerTestStepResults, _
                           errorText, outputControlArray) = False Then

            ' Process results
            counter = 0
            For dataDescriptorIndex = 0 To clientControllerDataDescriptor(0).dataDescriptorCount - 1
                If clientControllerDataDescriptor(0).dataDescriptorItems(dataDescriptorIndex).dataDescriptorDataType = _
                              TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING Then
                    ' For a string entry both clients' strings are read and compared as one value,
                    ' and the counter is not advanced.
                    GetStringResult(clientControllerDataDescriptor(0).dataDescriptorItems(dataDescriptorIndex), _
                                    clientControllerMessageBuffer(0), dataStr)
                    testCoordinatorResultSet.AddAndConvertStringResult(dataStr, _
                                                                       TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING, _
                                                                       TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
                    ' Client 1's string takes its length from client 1's entry at the same index,
                    ' so strings of different counts can still be compared.
                    GetStringResult(clientControllerDataDescriptor(1).dataDescriptorItems(dataDescriptorIndex), _
                                    clientControllerMessageBuffer(1), dataStr)
                    testCoordinatorResultSet.AddAndConvertStringResult(dataStr, _
                                                                       TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING, _
                                                                       TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
                    compareResult = testCoordinatorResultSet.CompareResults()

                    OutputCompareDirectTestResults(inputCSVFileHeaderLine, _
                                                   outputControlArray, _
                                                   testCoordinatorResultSet, _
                                                   compareResult, _
                                                   clientControllerDataDescriptor(0).dataDescriptorItems(dataDescriptorIndex), _
                                                   counter)
                Else
                    ' The value count comes from client 0's entry only; each pass reads one value
                    ' from each buffer, using each client's own data type, then compares them.
                    ' Example: count 3 with no string before it gives three comparisons numbered
                    ' 0, 1 and 2.
                    For dataFieldEntryIndex = 0 To clientControllerDataDescriptor(0).dataDescriptorItems(dataDescriptorIndex).dataDescriptorDataTypeCount - 1
                        ' Place values in buffer
                        For clientControllerId = 0 To 1
                            clientControllerMessageBuffer(clientControllerId).GetTypeValue(clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex).dataDescriptorDataType, _
                                                                                           testCoordinatorResultSet.results(clientControllerId))
                        Next clientControllerId
                        ' Compare results
                        compareResult = testCoordinatorResultSet.CompareResults()
                        ' Output results
                        OutputCompareDirectTestResults(inputCSVFileHeaderLine, outputControlArray, testCoordinatorResultSet, _
                                                       compareResult, clientControllerDataDescriptor(0).dataDescriptorItems(dataDescriptorIndex), _
                                                       counter)
                        counter = counter + 1
                    Next dataFieldEntryIndex
                End If
            Next dataDescriptorIndex
        End If
    End Sub

    ' Function to check for test step result errors
    ' Cycles through each client result and displays returned error
    Private Function CheckForErrors(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                    ByRef errors() As TTestStepResult, _
                                    ByRef errorText() As String, _
                                    ByRef outputControlArray As COutputControlArray) As Boolean
        ' Returns True when any in-use client's step result is not TEST_STEP_RESULT_OK; every
        ' handler runs it first and prints no values when it returns True. Each failing client is
        ' reported separately, so both clients' errors can appear for one step.
        Dim errorOccurred As Boolean = False
        Dim clientControllerId As Integer

        For clientControllerId = 0 To 1
            If inputCSVFileHeaderLine.clientInUse(clientControllerId) = True Then
                If errors(clientControllerId) <> TTestStepResult.TEST_STEP_RESULT_OK Then
                    OutputTestErrorResult(inputCSVFileHeaderLine, _
                                          CType(clientControllerId, TClientControllerId), _
                                          outputControlArray, _
                                          errorText(clientControllerId))
                    errorOccurred = True
                End If
            End If
        Next clientControllerId
        CheckForErrors = errorOccurred
    End Function

    ''' <summary>
    ''' Writes the client's name and error text as one error message. VB compares a Nothing string
    ''' as equal to "", so a failing result with no text counts as an error in CheckForErrors but
    ''' prints nothing here.
    ''' </summary>
    Private Sub OutputTestErrorResult(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                      ByVal clientControllerId As TClientControllerId, _
                                      ByRef outputControlArray As COutputControlArray, _
                                      ByRef errorText As String)
        Dim errorMsg As String
        If errorText <> "" Then
            errorMsg = inputCSVFileHeaderLine.clientNames(clientControllerId) + _
                       " error - " + errorText
            outputControlArray.outputTextBox.AddErrorMessage(errorMsg)
        End If
    End Sub

    ''' <summary>
    ''' Prints a numbered compare-direct block: a line holding only "(n) ", one line per client
    ''' index with its name, type text and value, then a pass or fail line from compareResult. The
    ''' type text comes from the single entry passed in and is used on both client lines.
    ''' </summary>
    Private Sub OutputCompareDirectTestResults(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                               ByRef outputControlArray As COutputControlArray, _
                                               ByRef testCoordinatorResultSet As CTestCoordinatorResultSet, _
                                               ByVal compareResult As Boolean, _
                                               ByRef dataDescriptorEntry As CDataDescriptorEntry, _
                                               ByVal testNumber As Integer)
        Dim clientControllerId As Integer
        Dim dataDescriptorTypeText As String = Nothing
        Dim resultText As String = Nothing
        Dim writeMessage As String = Nothing

        dataDescriptorEntry.GetDataDescriptorTypeText(dataDescriptorTypeText)
        outputControlArray.outputTextBox.AddMessage("(" + testNumber.ToString + ") ")

        For clientControllerId = 0 To 1
            testCoordinatorResultSet.GetResultText(clientControllerId, _
                                                   resultText)

            ' An empty or missing value is shown as <NULL> so the line never ends with a bare "=
            ' "; in VB the first test already matches Nothing.
            If resultText = "" Or resultText = Nothing Then
                resultText = "<NULL>"
            End If
            writeMessage = inputCSVFileHeaderLine.clientNames(clientControllerId) + _
                           " read type " + dataDescriptorTypeText + _
                           " with value = " + resultText

            outputControlArray.outputTextBox.AddMessage(writeMessage)
        Next clientControllerId

        If compareResult = False Then
            outputControlArray.outputTextBox.AddErrorMessage("Compare Direct failed")
        Else
            outputControlArray.outputTextBox.AddPassMessage("Compare Direct OK")
        End If
    End Sub

    ''' <summary>
    ''' Compares each in-use client's values against the predefined values in its own data field,
    ''' entry by entry. predefinedDataFieldEntryIndex walks the data field in step with the
    ''' descriptor: a string entry takes dataDescriptorDataTypeCount entries at once, and each
    ''' non-string value takes one. Example: a string entry with count 4 then a value entry with
    ''' count 2 uses entries 0 to 3 for the string and entries 4 and 5 for the two values.
    ''' </summary>
    Private Sub ProcessComparePredefinedTestResults(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                                    ByRef inputCSVFileTestLine As CInputCSVFileTestLine, _
                                                    ByRef clientControllerMessageBuffer() As CTestCoordinatorMessageBuffer, _
                                                    ByRef clientControllerDataDescriptor() As CDataDescriptor, _
                                                    ByRef clientControllerDataField() As CDataField, _
                                                    ByRef outputControlArray As COutputControlArray, _
                                                    ByRef errorText() As String, _
                                                    ByRef clientControllerTestStepResults() As TTestStepResult)
        Dim compareResult As Boolean
        Dim dataDescriptorIndex As Integer
        Dim dataFieldEntryIndex As Integer
        Dim predefinedDataFieldEntryIndex As Integer
        Dim dataDescriptorType As TDataDescriptorDataType
        Dim testCoordinatorResultSet As New CTestCoordinatorResultSet
        Dim clientControllerId As Integer
        Dim dataStr As String = Nothing


        If CheckForErrors(inputCSVFileHeaderLine, clientControllerTestStepResults, _
                                                  errorText, outputControlArray) = False Then
            For clientControllerId = 0 To 1
                ' Process results  
                If inputCSVFileHeaderLine.clientInUse(clientControllerId) = True Then
                    ' Restarted for each client, because each client's predefined values live in
                    ' that client's own data field.
                    predefinedDataFieldEntryIndex = 0
                    For dataDescriptorIndex = 0 To clientControllerDataDescriptor(clientControllerId).dataDescriptorCount - 1
                        If clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex).dataDescriptorDataType = _
                                      TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING Then
                            GetStringResult(clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex), _
                                            clientControllerMessageBuffer(clientControllerId), dataStr)
                            testCoordinatorResultSet.AddAndConvertStringResult(dataStr, _
                                                                               TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING, _
                                                                               TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_1)
                            ' The predefined string is built from data field entries, not from the
                            ' buffer, and entries beyond the end of the field are replaced by the
                            ' substitution character rather than raising an error.
                            GetStringResult(clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex), _
                                            clientControllerDataField(clientControllerId), _
                                            predefinedDataFieldEntryIndex, dataStr)

                            testCoordinatorResultSet.AddAndConvertStringResult(dataStr, _
                                                                               TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING, _
                                                                               TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)

                            compareResult = testCoordinatorResultSet.CompareResults()

                            OutputComparePredefinedResults(inputCSVFileHeaderLine, _
                                                           CType(clientControllerId, TClientControllerId), _
                                                           outputControlArray, testCoordinatorResultSet, _
                                                           compareResult, _
                                                           clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex))

                            predefinedDataFieldEntryIndex = predefinedDataFieldEntryIndex + _
                               clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex).dataDescriptorDataTypeCount

                        Else
                            For dataFieldEntryIndex = 0 To clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex).dataDescriptorDataTypeCount - 1
                                ' The value read from this client's buffer goes into results(0)
                                ' whichever client is being processed, and
                                ' OutputComparePredefinedResults prints results(0) as that
                                ' client's value.
                                dataDescriptorType = clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex).dataDescriptorDataType

                                ' Place values in buffer
                                clientControllerMessageBuffer(clientControllerId).GetTypeValue(dataDescriptorType, testCoordinatorResultSet.results(0))

                                ' The predefined text is converted to the entry's own data type
                                ' before the compare. This index is not checked against
                                ' dataFieldEntryCount, so the field must hold an entry for every
                                ' value, unlike the padded string path.
                                testCoordinatorResultSet.AddAndConvertStringResult(clientControllerDataField(clientControllerId). _
                                                                                   dataFieldEntries(predefinedDataFieldEntryIndex).dataFieldEntryText, _
                                                                                   dataDescriptorType, _
                                                                                   TTestCoordinatorResultIndex.TEST_COORDINATOR_RESULT_INDEX_2)
                                predefinedDataFieldEntryIndex = predefinedDataFieldEntryIndex + 1

                                compareResult = testCoordinatorResultSet.CompareResults()
                                ' Output results
                                OutputComparePredefinedResults(inputCSVFileHeaderLine, _
                                                               CType(clientControllerId, TClientControllerId), _
                                                               outputControlArray, testCoordinatorResultSet, _
                                                               compareResult, _
                                                               clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex))
                            Next dataFieldEntryIndex
                        End If
                    Next dataDescriptorIndex
                End If
            Next clientControllerId
        End If
    End Sub

    ''' <summary>
    ''' Prints results(1) as the predefined value and results(0) as the value the named client read,
    ''' then a pass or fail line. The compare handler decides what those slots hold; this method
    ''' only labels them.
    ''' </summary>
    Private Sub OutputComparePredefinedResults(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                               ByVal clientControllerId As TClientControllerId, _
                                               ByRef outputControlArray As COutputControlArray, _
                                               ByRef testCoordinatorResultSet As CTestCoordinatorResultSet, _
                                               ByVal compareResult As Boolean, _
                                               ByRef dataDescriptorEntry As CDataDescriptorEntry)
        Dim resultText As String = Nothing
        Dim dataDescriptorTypeText As String = Nothing
        Dim writeMessage As String
        ' Output predefined result
        testCoordinatorResultSet.results(1).GetResultText(resultText)
        outputControlArray.outputTextBox.AddMessage("Predefined value = " + resultText)
        testCoordinatorResultSet.results(0).GetResultText(resultText)
        dataDescriptorEntry.GetDataDescriptorTypeText(dataDescriptorTypeText)
        writeMessage = inputCSVFileHeaderLine.clientNames(clientControllerId) + _
                       " read type " + dataDescriptorTypeText + _
                       " with value " + resultText
        outputControlArray.outputTextBox.AddMessage(writeMessage)

        If compareResult = False Then
            outputControlArray.outputTextBox.AddErrorMessage("Compare Predefined failed")
        Else
            outputControlArray.outputTextBox.AddPassMessage("Compare Predefined OK")
        End If
    End Sub

    ''' <summary>
    ''' Handles compare-data-modifier steps entry by entry, following client 0's descriptor. For
    ''' each non-string entry, exactly one SKIP side means the other side's values are read out of
    ''' its buffer but neither printed nor compared, and any other mix goes to
    ''' PerformCompareDataModifierOperation. Example: both sides SKIP reach that method, which
    ''' matches none of its cases and does nothing.
    ''' </summary>
    Private Sub ProcessCompareDataModifierTestResults(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                                      ByRef inputCSVFileTestLine As CInputCSVFileTestLine, _
                                                      ByRef clientControllerMessageBuffer() As CTestCoordinatorMessageBuffer, _
                                                      ByRef clientControllerDataDescriptor() As CDataDescriptor, _
                                                      ByRef outputControlArray As COutputControlArray, _
                                                      ByRef errorText() As String, _
                                                      ByRef clientControllerTestStepResults() As TTestStepResult)

        Dim dataDescriptorIndex As Integer
        Dim dataFieldEntryIndex As Integer
        Dim clientSkip(1) As Boolean
        Dim clientControllerId As Integer
        Dim testCoordinatorResultSet As New CTestCoordinatorResultSet

        If CheckForErrors(inputCSVFileHeaderLine, clientControllerTestStepResults, _
                            errorText, outputControlArray) = False Then

            ' Process results
            For clientControllerId = 0 To 1
                clientSkip(clientControllerId) = False
            Next clientControllerId

            For dataDescriptorIndex = 0 To clientControllerDataDescriptor(0).dataDescriptorCount - 1
                If clientControllerDataDescriptor(0).dataDescriptorItems(dataDescriptorIndex).dataDescriptorDataType = _
                            TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING Then
                Else
                    For clientControllerId = 0 To 1
                        clientSkip(clientControllerId) = False
                        ' clientSkip is reset for each entry, so a SKIP on one entry has no effect
                        ' on the next.
                        If clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex).dataDescriptorOperation = _
                            TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_SKIP Then
                            clientSkip(clientControllerId) = True

                        End If
                    Next clientControllerId

                    ' True when exactly one side is SKIP; the expression is an exclusive or
                    ' written out with And and Or.
                    If (clientSkip(0) = False And clientSkip(1) = True) Or _
                       (clientSkip(0) = True And clientSkip(1) = False) Then
                        For clientControllerId = 0 To 1
                            ' Each pass overwrites the same result slot, so after the loop only
                            ' the last value read remains, and it is not compared.
                            If clientSkip(clientControllerId) = False Then
                                ' The value count is taken from this client's own entry.
                                For dataFieldEntryIndex = 0 To clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex).dataDescriptorDataTypeCount - 1

                                    ' Place values in buffer
                                    clientControllerMessageBuffer(clientControllerId).GetTypeValue( _
                                                                clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex).dataDescriptorDataType, _
                                                                testCoordinatorResultSet.results(clientControllerId))
                                Next dataFieldEntryIndex
                            End If
                        Next clientControllerId
                    Else
                        ' Process Compare Data Modifier operation
                        PerformCompareDataModifierOperation(inputCSVFileHeaderLine, inputCSVFileTestLine, clientControllerMessageBuffer, clientControllerDataDescriptor, dataDescriptorIndex, outputControlArray)
                    End If

                End If

            Next dataDescriptorIndex
        End If
    End Sub


    ''' <summary>
    ''' Compares one descriptor entry of both clients according to their operations. NORMAL on both
    ''' sides compares value by value; NORMAL on one side and BIT on the other reads one value per
    ''' side and hands them to OutputBitCompareResults. Any other pair, such as BIT and BIT, reads
    ''' nothing and prints nothing.
    ''' </summary>
    Public Sub PerformCompareDataModifierOperation(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                                   ByRef inputCSVFileTestLine As CInputCSVFileTestLine, _
                                                   ByRef clientControllerMessageBuffer() As CTestCoordinatorMessageBuffer, _
                                                   ByRef clientControllerDataDescriptor() As CDataDescriptor, _
                                                   ByVal clientControllerDataDescriptorIndex As Integer, _
                                                   ByRef outputControlArray As COutputControlArray)

        Dim dataFieldEntryIndex As Integer
        Dim compareResult As Boolean
        Dim clientControllerId As Integer
        Dim testCoordinatorResultSet As New CTestCoordinatorResultSet

        If clientControllerDataDescriptor(0).dataDescriptorItems(clientControllerDataDescriptorIndex).dataDescriptorOperation = _
                                     TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_NORMAL And _
           clientControllerDataDescriptor(1).dataDescriptorItems(clientControllerDataDescriptorIndex).dataDescriptorOperation = _
                                     TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_NORMAL Then
            ' Uses client 0's count for both sides and passes 0 as the test number, so every block
            ' from this path is headed "(0) " whatever its position.
            For dataFieldEntryIndex = 0 To clientControllerDataDescriptor(0).dataDescriptorItems(clientControllerDataDescriptorIndex).dataDescriptorDataTypeCount - 1
                ' Place values in buffer
                For clientControllerId = 0 To 1
                    clientControllerMessageBuffer(clientControllerId).GetTypeValue(clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(clientControllerDataDescriptorIndex).dataDescriptorDataType, _
                                                                                   testCoordinatorResultSet.results(clientControllerId))
                Next clientControllerId


                ' Compare results
                compareResult = testCoordinatorResultSet.CompareResults()
                ' Output results
                OutputCompareDirectTestResults(inputCSVFileHeaderLine, outputControlArray, _
                                               testCoordinatorResultSet, compareResult, _
                                               clientControllerDataDescriptor(0).dataDescriptorItems(clientControllerDataDescriptorIndex), 0)
            Next dataFieldEntryIndex
        ElseIf (clientControllerDataDescriptor(0).dataDescriptorItems(clientControllerDataDescriptorIndex).dataDescriptorOperation = _
                                     TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_NORMAL And _
               clientControllerDataDescriptor(1).dataDescriptorItems(clientControllerDataDescriptorIndex).dataDescriptorOperation = _
                                     TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_BIT) Or _
               (clientControllerDataDescriptor(0).dataDescriptorItems(clientControllerDataDescriptorIndex).dataDescriptorOperation = _
                                     TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_BIT And _
               clientControllerDataDescriptor(1).dataDescriptorItems(clientControllerDataDescriptorIndex).dataDescriptorOperation = _
                                     TDataDescriptorOperation.DATA_DESCRIPTOR_OPERATION_NORMAL) Then
            ' Compare Bit

            ' Place values in buffer
            For clientControllerId = 0 To 1
                ' Only one value is read per side here, whatever the entry's count, and the bit is
                ' taken afterwards inside OutputBitCompareResults.
                clientControllerMessageBuffer(clientControllerId).GetTypeValue(clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(clientControllerDataDescriptorIndex).dataDescriptorDataType, _
                                                                               testCoordinatorResultSet.results(clientControllerId))
            Next clientControllerId

            OutputBitCompareResults(inputCSVFileHeaderLine, outputControlArray, testCoordinatorResultSet, _
                                    clientControllerDataDescriptor, clientControllerDataDescriptorIndex)
        End If
    End Sub

    ''' <summary>
    ''' Prints results(1) under the "Predefined value" label and results(0) under the client's name,
    ''' then a pass or fail line worded Compare Predefined; its text matches
    ''' OutputComparePredefinedResults line for line.
    ''' </summary>
    Private Sub OutputCompareDataModifierResults(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                                 ByVal clientControllerId As TClientControllerId, _
                                                 ByRef outputControlArray As COutputControlArray, _
                                                 ByRef testCoordinatorResultSet As CTestCoordinatorResultSet, _
                                                 ByVal compareResult As Boolean, _
                                                 ByRef dataDescriptorEntry As CDataDescriptorEntry)
        Dim resultText As String = Nothing
        Dim dataDescriptorTypeText As String = Nothing
        Dim writeMessage As String
        ' Output predefined result
        testCoordinatorResultSet.results(1).GetResultText(resultText)
        outputControlArray.outputTextBox.AddMessage("Predefined value = " + resultText)
        testCoordinatorResultSet.results(0).GetResultText(resultText)
        dataDescriptorEntry.GetDataDescriptorTypeText(dataDescriptorTypeText)
        writeMessage = inputCSVFileHeaderLine.clientNames(clientControllerId) + _
                       " read type " + dataDescriptorTypeText + _
                       " with value " + resultText
        outputControlArray.outputTextBox.AddMessage(writeMessage)

        If compareResult = False Then
            outputControlArray.outputTextBox.AddErrorMessage("Compare Predefined failed")
        Else
            outputControlArray.outputTextBox.AddPassMessage("Compare Predefined OK")
        End If
    End Sub

    ''' <summary>
    ''' Mirrors ProcessWriteTestResults for read steps: after the error check, each in-use client's
    ''' buffer is read in descriptor order, strings as one value and other entries as one value per
    ''' count, each printed by OutputReadResults. Only the verb in the output line differs.
    ''' </summary>
    Private Sub ProcessReadTestResults(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                       ByRef inputCSVFileTestLine As CInputCSVFileTestLine, _
                                       ByRef clientControllerMessageBuffer() As CTestCoordinatorMessageBuffer, _
                                       ByRef clientControllerDataDescriptor() As CDataDescriptor, _
                                       ByRef outputControlArray As COutputControlArray, _
                                       ByRef errorText() As String, _
                                       ByRef clientControllerTestStepResults() As TTestStepResult)
        Dim clientControllerId As Integer
        Dim dataDescriptorIndex As Integer = 0
        Dim dataFieldEntryIndex As Integer
        Dim resultNumber As Integer = 0
        Dim testCoordinatorResultSet As New CTestCoordinatorResultSet
        Dim stringResult As String = Nothing

        If CheckForErrors(inputCSVFileHeaderLine, clientControllerTestStepResults, _
                           errorText, outputControlArray) = False Then
            ' Process results
            For clientControllerId = 0 To 1
                ' Numbering restarts at 0 for each client, and only non-string values advance it.
                ' Only a client in use has a buffer to read.
                resultNumber = 0
                If inputCSVFileHeaderLine.clientInUse(clientControllerId) AndAlso clientControllerDataDescriptor(clientControllerId).dataDescriptorCount > 0 Then
                    For dataDescriptorIndex = 0 To clientControllerDataDescriptor(clientControllerId).dataDescriptorCount - 1
                        If clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex).dataDescriptorDataType = _
                                    TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING Then
                            GetStringResult(clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex), _
                                            clientControllerMessageBuffer(clientControllerId), _
                                            stringResult)
                            testCoordinatorResultSet.AddAndConvertStringResult(stringResult, _
                                                                               TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_STRING, _
                                                                               CType(clientControllerId, TTestCoordinatorResultIndex))
                            ' The string is printed under the current number without advancing it,
                            ' so after two values a string prints as (2) and the next value also
                            ' prints as (2).
                            OutputReadResults(inputCSVFileHeaderLine, _
                                              CType(clientControllerId, TClientControllerId), _
                                              outputControlArray, testCoordinatorResultSet, _
                                              clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex), _
                                              resultNumber)
                        Else
                            For dataFieldEntryIndex = 0 To clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex).dataDescriptorDataTypeCount - 1
                                ' Place value in buffer
                                clientControllerMessageBuffer(clientControllerId).GetTypeValue( _
                                    clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex).dataDescriptorDataType, _
                                    testCoordinatorResultSet.results(clientControllerId))

                                OutputReadResults(inputCSVFileHeaderLine, _
                                                  CType(clientControllerId, TClientControllerId), _
                                                  outputControlArray, testCoordinatorResultSet, _
                                                  clientControllerDataDescriptor(clientControllerId).dataDescriptorItems(dataDescriptorIndex), _
                                                  resultNumber)
                                resultNumber = resultNumber + 1
                            Next dataFieldEntryIndex
                        End If
                    Next dataDescriptorIndex
                End If
            Next clientControllerId
        End If
    End Sub

    ''' <summary>
    ''' Same layout as OutputWriteResults with "read" in place of "wrote": the number in
    ''' parentheses, the client's header-line name, the type text and the value text.
    ''' </summary>
    Private Sub OutputReadResults(ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, _
                                  ByVal clientControllerId As TClientControllerId, _
                                  ByRef outputControlArray As COutputControlArray, _
                                  ByRef testCoordinatorResultSet As CTestCoordinatorResultSet, _
                                  ByRef dataDescriptorEntry As CDataDescriptorEntry, _
                                  ByVal resultNumber As Integer)
        Dim resultText As String = Nothing
        Dim dataDescriptorTypeText As String = Nothing
        Dim readMessage As String = Nothing

        resultText = Nothing
        dataDescriptorEntry.GetDataDescriptorTypeText(dataDescriptorTypeText)
        testCoordinatorResultSet.results(clientControllerId).GetResultText(resultText)
        readMessage = "(" + resultNumber.ToString + ") " + _
                      inputCSVFileHeaderLine.clientNames(clientControllerId) + _
                      " read type " + _
                      dataDescriptorTypeText + _
                      " with value = " + _
                      resultText
        outputControlArray.outputTextBox.AddMessage(readMessage)

    End Sub
#End Region

    ''' <summary>
    ''' Builds a string from count consecutive data field entries starting at dataFieldIndex,
    ''' concatenating their texts. Entries past dataFieldEntryCount become the substitution
    ''' character instead of raising an error. Example: count 4, index 2 and 4 entries give the
    ''' texts of entries 2 and 3 followed by two substitution characters; count 0 gives an empty
    ''' string.
    ''' </summary>
    Public Sub GetStringResult(ByRef dataDescriptorEntry As CDataDescriptorEntry, _
                               ByRef dataField As CDataField, _
                               ByVal dataFieldIndex As Integer, _
                               ByRef stringResult As String)
        Dim dataDescriptorEntryIndex As Integer
        stringResult = ""                               ' init empty string
        For dataDescriptorEntryIndex = 0 To dataDescriptorEntry.dataDescriptorDataTypeCount - 1
            If (dataFieldIndex + dataDescriptorEntryIndex) < dataField.dataFieldEntryCount Then
                stringResult = stringResult + _
                               dataField.dataFieldEntries(dataFieldIndex + _
                               dataDescriptorEntryIndex).dataFieldEntryText
            Else
                stringResult = stringResult + STRING_CONSTANTS_SUBSTITUTION_CHARACTER
            End If
        Next dataDescriptorEntryIndex
    End Sub

    ''' <summary>
    ''' Reads exactly dataDescriptorDataTypeCount bytes, one Get8BitFromMessageBuffer call per
    ''' character, so the result always has that many characters, even when some bytes are not
    ''' printable; count 0 reads nothing and returns an empty string.
    ''' </summary>
    Public Sub GetStringResult(ByRef dataDescriptorEntry As CDataDescriptorEntry, _
                               ByRef messageBuffer As CTestCoordinatorMessageBuffer, _
                               ByRef stringResult As String)

        ' Returns a result based an the message buffer and data descriptor length

        Dim messageBufferByte As Byte
        Dim messageBufferChar As Char
        Dim dataDescriptorEntryIndex As Integer

        stringResult = ""                               ' init empty string

        For dataDescriptorEntryIndex = 0 To dataDescriptorEntry.dataDescriptorDataTypeCount - 1
            messageBufferByte = messageBuffer.Get8BitFromMessageBuffer
            ' Just use printable characters
            If ((messageBufferByte >= STRING_CONSTANTS_ASCII_VISIBLE_CHARS_START) And messageBufferByte <= STRING_CONSTANTS_ASCII_VISIBLE_CHARS_END) Then
                ' Bytes within the inclusive range of the two constants become their character
                ' through Chr; every other byte becomes a question mark. Example: count 3 with an
                ' out-of-range middle byte gives the first character, '?', then the third
                ' character.
                messageBufferChar = Chr(messageBufferByte)
            Else
                messageBufferChar = "?"c
            End If
            stringResult = stringResult + messageBufferChar
        Next dataDescriptorEntryIndex

    End Sub

End Class
