''' <summary>
''' Drives a HART device through the AxHartX ActiveX control for a test coordinator that works
''' through the CClientController interface. ConfigureControllerData hands the shared
''' CClientControllerHARTData to a dialog and keeps the dialog's summary lines for GetConfigDetails.
''' StartSession opens the control on the configured port and address, and StopSession closes it and
''' releases that port in the port list. ProcessTestStep reads the HART columns of a CSV test line,
''' fills the message buffer bound to the same control, sends the command and waits for it to
''' finish. It then turns the result or the response byte into a step result and error text.
''' </summary>
Public Class CClientControllerHART
    Implements CClientController
    Private internalClientControllerId As TClientControllerId
    ''' <summary>
    ''' Passed to the configuration dialog; its configured and started flags decide what
    ''' StartSession and StopSession do.
    ''' </summary>
    Private clientControllerHARTData As CClientControllerHARTData
    Public hartActiveX As AxHARTXLib.AxHartX
    ''' <summary>
    ''' Summary lines filled when the configuration dialog closes and copied out by
    ''' GetConfigDetails; unset until the dialog has run once.
    ''' </summary>
    Private clientControllerHARTConfigDetails() As String
    ''' <summary>
    ''' Request and response buffer bound to hartActiveX in the constructor; each command resets its
    ''' index to 0 before adding bytes.
    ''' </summary>
    Private hartActiveXMessageBuffer As CClientControllerHARTMessageBuffer

    ''' <summary>
    ''' Always reads "HART"; the setter discards any value.
    ''' </summary>
    Public Property clientName() As String Implements CClientController.clientName
        Get
            clientName = "HART"
        End Get
        Set(ByVal Value As String)
        End Set
    End Property


    Public Property clientControllerId() As TClientControllerId Implements CClientController.clientControllerId
        Get
            clientControllerId = internalClientControllerId
        End Get
        Set(ByVal Value As TClientControllerId)
            internalClientControllerId = Value
        End Set
    End Property

    ''' <summary>
    ''' ShowDialog is modal, so the summary is read only after the user closes the dialog, and the
    ''' dialog is disposed only after that.
    ''' </summary>
    Public Function ConfigureControllerData(ByRef portList As CPortList) As Boolean Implements CClientController.ConfigureControllerData
        Dim hartDialog As CClientControllerHARTDialog

        hartDialog = New CClientControllerHARTDialog(clientControllerHARTData, portList)
        Call hartDialog.ShowDialog()
        Call hartDialog.GetControlSummary(clientControllerHARTConfigDetails)
        Call hartDialog.Dispose()
    End Function

    Public Function StartSession() As TStartSessionResult Implements CClientController.StartSession
        Dim startSessionResult As TStartSessionResult

        ' The result narrows step by step: already started, then not configured, then port in use,
        ' and reaches OK only when the control reports no error after opening.
        startSessionResult = TStartSessionResult.START_SESSION_RESULT_SESSION_ALREADY_STARTED
        If clientControllerHARTData.sessionStarted = False Then
            startSessionResult = TStartSessionResult.START_SESSION_RESULT_NOT_CONFIGURED
            If clientControllerHARTData.dataConfigured = True Then
                startSessionResult = TStartSessionResult.START_SESSION_RESULT_PORT_IN_USE
                ' Port, address and mode are written before cComState, so the control has its
                ' settings in place when its state changes.
                hartActiveX.cComPort = clientControllerHARTData.hARTComPort
                hartActiveX.cAddrMode = clientControllerHARTData.hARTAddress
                hartActiveX.cComMode = 0
                hartActiveX.cComState = 1
                ' A cComError of 1 leaves PORT_IN_USE and sessionStarted False, so a later call
                ' can try again; any other value counts as success.
                If hartActiveX.cComError <> 1 Then
                    startSessionResult = TStartSessionResult.START_SESSION_RESULT_OK
                    clientControllerHARTData.sessionStarted = True
                End If
            End If
        End If

        StartSession = startSessionResult

    End Function


    Public Function StopSession(ByRef portList As CPortList) As TStopSessionResult Implements CClientController.StopSession
        Dim stopSessionResult As TStopSessionResult

        ' Stopping a session that never started returns SESSION_NOT_STARTED and leaves the port
        ' list untouched, so a port is only released after a successful start.
        stopSessionResult = TStopSessionResult.STOP_SESSION_RESULT_SESSION_NOT_STARTED
        If clientControllerHARTData.sessionStarted = True Then
            hartActiveX.cComState = 0
            'release the port in the port list
            Call portList.PortReleased(clientControllerHARTData.hARTComPort)
            stopSessionResult = TStopSessionResult.STOP_SESSION_RESULT_OK
            clientControllerHARTData.sessionStarted = False
        End If

        StopSession = stopSessionResult

    End Function

    Public Function ProcessTestStep(ByRef inputCSVFileLine As CInputCSVFileTestLine, ByRef dataDescriptor As CDataDescriptor, ByRef dataField As CDataField, ByRef messageBuffer As CTestCoordinatorMessageBuffer, ByRef outputControlArray As COutputControlArray, ByRef errorText As String) As TTestStepResult Implements CClientController.ProcessTestStep
        Dim processTestStepResult As TTestStepResult
        Dim actionString As String
        Dim hartError As Integer
        Dim hartInputCSVFileUniqueProtocolData As CInputCSVFileUniqueProtocolData


        ' Starts as INVALID_CSV_DATA so the Catch path can return it as is; it becomes OK only
        ' when the command runs with an error value of 0.
        processTestStepResult = TTestStepResult.TEST_STEP_RESULT_INVALID_CSV_DATA
        hartInputCSVFileUniqueProtocolData = New CInputCSVFileUniqueProtocolData()
        ' Pulls this controller's own columns from the line, selected by its id, so the command
        ' and index strings below come from the HART columns.
        Call inputCSVFileLine.GetUniqueProtocolData(internalClientControllerId, hartInputCSVFileUniqueProtocolData)

        Call BuildActionString(hartInputCSVFileUniqueProtocolData, actionString)
        ' The action line is logged before sending, so it appears in the output even when the
        ' command then fails.
        Call outputControlArray.outputTextBox.AddMessage(actionString)

        Try
            ' WRITE rebuilds the request from dataField. WRITE_LAST sends without copying new data in.
            ' All read-like types send only the optional index byte.
            Select Case inputCSVFileLine.inputCSVFileTestLineTestType.testStepType
                Case TTestStepType.TEST_STEP_TYPE_WRITE
                    hartError = ProcessWriteCommand(hartInputCSVFileUniqueProtocolData, dataDescriptor, dataField, messageBuffer, True)
                Case TTestStepType.TEST_STEP_TYPE_COMPARE_DIRECT, TTestStepType.TEST_STEP_TYPE_COMPARE_PREDEFINED, TTestStepType.TEST_STEP_TYPE_READ, TTestStepType.TEST_STEP_TYPE_COMPARE_DATA_MODIFIER
                    hartError = ProcessReadCommand(hartInputCSVFileUniqueProtocolData, dataDescriptor, dataField, messageBuffer)
                Case TTestStepType.TEST_STEP_TYPE_WRITE_LAST
                    hartError = ProcessWriteCommand(hartInputCSVFileUniqueProtocolData, dataDescriptor, dataField, messageBuffer, False)
            End Select
        Catch
            ' Test data that does not convert, such as a command that is not a number, fails the step.
            errorText = "Invalid test data"
            Return processTestStepResult
        End Try

        ' A step type that matches no case leaves hartError at its default of 0, so the step
        ' reports OK without sending a command.
        If hartError <> 0 Then
            ' For example, a response byte of 7 gives "In write-protect mode", and a missing reply
            ' (256) gives "No device response".
            Call BuildErrorString(hartError, errorText)
        Else
            processTestStepResult = TTestStepResult.TEST_STEP_RESULT_OK

        End If

        ProcessTestStep = processTestStepResult

    End Function

    Public Function IsOwnedTestType(ByRef testDetails() As String) As Boolean Implements CClientController.IsOwnedTestType
        Dim ownedTestType As Boolean

        ownedTestType = False
        ' Only a header of exactly these four columns in this order counts; a fifth column or a
        ' swapped pair returns False.
        If testDetails.Length = 4 Then
            If testDetails(0) = "HART Command" And testDetails(1) = "HART Index" And testDetails(2) = "HART Data" And testDetails(3) = "HART Data Descriptor" Then
                ownedTestType = True
            End If
        End If

        IsOwnedTestType = ownedTestType

    End Function

    Public Function CheckUniqueTestData(ByRef inputCSVFile As CInputCSVFile, ByRef outputControlArray As COutputControlArray) As Boolean Implements CClientController.CheckUniqueTestData
        Dim clientControllerHARTInputCSVParser As CClientControllerHARTInputCSVParser

        clientControllerHARTInputCSVParser = New CClientControllerHARTInputCSVParser()
        ' The parser gets this controller's id, so it can check only the columns that belong to
        ' it.
        CheckUniqueTestData = clientControllerHARTInputCSVParser.CheckUniqueTestData(inputCSVFile, outputControlArray, internalClientControllerId)

    End Function

    Public Function GetConfigDetails(ByRef configLineList() As String) As Boolean Implements CClientController.GetConfigDetails
        Call String_Functions_Copy_Array(clientControllerHARTConfigDetails, configLineList, True)

    End Function

    ''' <summary>
    ''' The command column is a string converted to Short on the call, so text such as "abc" throws
    ''' here and ProcessTestStep reports invalid test data; "12" becomes 12.
    ''' </summary>
    Public Function SendHARTCommand(ByVal commandNumber As Short) As TTestStepResult
        ' Writing cDoCommand starts the command; the loop then pumps Windows messages while cBusy
        ' is 1, so the form stays responsive and the method returns only once the control is idle.
        hartActiveX.cDoCommand = commandNumber
        Do While hartActiveX.cBusy = 1
            Call Application.DoEvents()
        Loop

        SendHARTCommand = TTestStepResult.TEST_STEP_RESULT_INVALID_COMMAND_NUMBER
    End Function

    ''' <summary>
    ''' Sends a write: the request holds an optional index byte followed by the descriptor's data,
    ''' and the response is decoded into messageBuffer on success.
    ''' </summary>
    Public Function ProcessWriteCommand(ByRef hartInputCSVFileLine As CInputCSVFileUniqueProtocolData, ByRef dataDescriptor As CDataDescriptor, ByRef dataField As CDataField, ByRef messageBuffer As CTestCoordinatorMessageBuffer, ByVal useNewBuffer As Boolean) As Integer
        Dim bufferLength As Integer
        Dim hartError As Integer
        Dim slotNumber As Byte

        ' Resetting the index puts the index byte, when present, at the start of the request.
        hartActiveXMessageBuffer.bufferIndex = 0
        If hartInputCSVFileLine.inputCSVFileUniqueProtocolData(TClientControllerHARTInputCSVFileLineColumn.CLIENT_CONTROLLER_HART_INPUT_CSV_FILE_LINE_COLUMN_HART_INDEX) <> "" Then
            ' The index string converts to Byte; a value above 255 or a non-number throws and
            ' fails the step through the Catch in ProcessTestStep.
            slotNumber = hartInputCSVFileLine.inputCSVFileUniqueProtocolData(TClientControllerHARTInputCSVFileLineColumn.CLIENT_CONTROLLER_HART_INPUT_CSV_FILE_LINE_COLUMN_HART_INDEX)
            Call hartActiveXMessageBuffer.Add8Bit(slotNumber)
            bufferLength = 1
            hartActiveXMessageBuffer.hasSlotNumber = True
        Else
            bufferLength = 0
            hartActiveXMessageBuffer.hasSlotNumber = False
        End If
        ' With useNewBuffer False no data is copied in, so the bytes after the index are whatever
        ' the buffer already holds from the previous request.
        If useNewBuffer = True Then
            'copy the data in
            Call hartActiveXMessageBuffer.TransferContentIn(dataDescriptor, dataField)
        End If
        ' The descriptor length is added even when no new data was copied; for example index "3"
        ' and a 4-byte descriptor give xReqLen 5, and no index gives 4.
        bufferLength = bufferLength + dataDescriptor.GetDataDescriptionLength()

        hartActiveX.xReqLen = bufferLength
        Call SendHARTCommand(hartInputCSVFileLine.inputCSVFileUniqueProtocolData(TClientControllerHARTInputCSVFileLineColumn.CLIENT_CONTROLLER_HART_INPUT_CSV_FILE_LINE_COLUMN_HART_COMMAND))

        ' The response is copied out only when the error value is 0, so messageBuffer is left
        ' unchanged after a failed command.
        hartError = CheckErrorBytes()
        If hartError = 0 Then
            Call hartActiveXMessageBuffer.TransferContentOut(dataDescriptor, messageBuffer)
        End If

        ProcessWriteCommand = hartError
    End Function

    ''' <summary>
    ''' Sends a read: the request carries only the optional index byte, so xReqLen is 1 or 0, and
    ''' the response is decoded through dataDescriptor into messageBuffer.
    ''' </summary>
    Public Function ProcessReadCommand(ByRef hartInputCSVFileLine As CInputCSVFileUniqueProtocolData, ByRef dataDescriptor As CDataDescriptor, ByRef dataField As CDataField, ByRef messageBuffer As CTestCoordinatorMessageBuffer) As Integer
        Dim bufferLength As Integer
        Dim hartError As Integer
        Dim slotNumber As Byte

        bufferLength = 0
        hartActiveXMessageBuffer.bufferIndex = 0
        If hartInputCSVFileLine.inputCSVFileUniqueProtocolData(TClientControllerHARTInputCSVFileLineColumn.CLIENT_CONTROLLER_HART_INPUT_CSV_FILE_LINE_COLUMN_HART_INDEX) <> "" Then
            slotNumber = hartInputCSVFileLine.inputCSVFileUniqueProtocolData(TClientControllerHARTInputCSVFileLineColumn.CLIENT_CONTROLLER_HART_INPUT_CSV_FILE_LINE_COLUMN_HART_INDEX)
            Call hartActiveXMessageBuffer.Add8Bit(slotNumber)

            hartActiveX.xReqLen = 1
            hartActiveXMessageBuffer.hasSlotNumber = True
        Else
            hartActiveX.xReqLen = 0
            hartActiveXMessageBuffer.hasSlotNumber = False
        End If

        Call SendHARTCommand(hartInputCSVFileLine.inputCSVFileUniqueProtocolData(TClientControllerHARTInputCSVFileLineColumn.CLIENT_CONTROLLER_HART_INPUT_CSV_FILE_LINE_COLUMN_HART_COMMAND))

        hartError = CheckErrorBytes()
        If hartError = 0 Then
            Call hartActiveXMessageBuffer.TransferContentOut(dataDescriptor, messageBuffer)
        End If

        ProcessReadCommand = hartError

    End Function

    ''' <summary>
    ''' Returns 0 when cComResult is 0 or any value other than 1 or 2, the cResponse1 byte when it
    ''' is 1, and 256 when it is 2; since 256 is outside the byte range it cannot clash with a
    ''' response code.
    ''' </summary>
    Private Function CheckErrorBytes() As Integer
        Dim hartError As Integer

        hartError = 0
        If hartActiveX.cComResult <> 0 Then
            If hartActiveX.cComResult = 1 Then
                hartError = hartActiveX.cResponse1
            ElseIf hartActiveX.cComResult = 2 Then
                hartError = 256
            End If
        End If

        CheckErrorBytes = hartError

    End Function

    Private Sub BuildErrorString(ByVal hartError As Integer, ByRef errorText As String)
        ' Matches exact values only, so a code not listed, such as 8 or a byte with several bits
        ' set like 200, falls to Case Else, e.g. "Multiple meaning error code 200".
        Select Case hartError
            Case 192
                errorText = "Parity error"
            Case 160
                errorText = "Overrun error"
            Case 144
                errorText = "Framing error"
            Case 136
                errorText = "Checksum error"
            Case 130
                errorText = "Rx buffer overflow"
            Case 129
                errorText = "Undefined error"
            Case 2
                errorText = "Invalid selection"
            Case 3
                errorText = "Passed parameter too large"
            Case 4
                errorText = "Passed parameter too small"
            Case 5
                errorText = "Too few data bytes received"
            Case 6
                errorText = "Device-specific command error"
            Case 7
                errorText = "In write-protect mode"
            Case 16
                errorText = "Access restricted"
            Case 32
                errorText = "Device is busy"
            Case 64
                errorText = "Command not implemented"
            Case 256
                errorText = "No device response"
            Case Else
                errorText = "Multiple meaning error code " + hartError.ToString()
        End Select
    End Sub
    ''' <summary>
    ''' For example, command "3" with index "1" gives "HART sending command 3 and index 1"; with an
    ''' empty index it gives "HART sending command 3".
    ''' </summary>
    Private Sub BuildActionString(ByRef inputCSVFileUniqueProtocolData As CInputCSVFileUniqueProtocolData, ByRef actionString As String)
        If inputCSVFileUniqueProtocolData.inputCSVFileUniqueProtocolData(TClientControllerHARTInputCSVFileLineColumn.CLIENT_CONTROLLER_HART_INPUT_CSV_FILE_LINE_COLUMN_HART_INDEX) <> "" Then
            actionString = "HART sending command " + inputCSVFileUniqueProtocolData.inputCSVFileUniqueProtocolData(TClientControllerHARTInputCSVFileLineColumn.CLIENT_CONTROLLER_HART_INPUT_CSV_FILE_LINE_COLUMN_HART_COMMAND) + " and index " + inputCSVFileUniqueProtocolData.inputCSVFileUniqueProtocolData(TClientControllerHARTInputCSVFileLineColumn.CLIENT_CONTROLLER_HART_INPUT_CSV_FILE_LINE_COLUMN_HART_INDEX)
        Else
            actionString = "HART sending command " + inputCSVFileUniqueProtocolData.inputCSVFileUniqueProtocolData(TClientControllerHARTInputCSVFileLineColumn.CLIENT_CONTROLLER_HART_INPUT_CSV_FILE_LINE_COLUMN_HART_COMMAND)
        End If

    End Sub

    Public Sub New(ByRef hartActiveX As AxHARTXLib.AxHartX, ByRef portList As CPortList)
        clientControllerHARTData = New CClientControllerHARTData()
        Me.hartActiveX = hartActiveX
        ' The buffer is built on the same control instance stored above, so requests it fills and
        ' responses it reads come from the control that sends the commands.
        hartActiveXMessageBuffer = New CClientControllerHARTMessageBuffer(Me.hartActiveX)
    End Sub

End Class
