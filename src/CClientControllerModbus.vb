''' <summary>
''' Drives a Modbus device through an ActiveX control for a test run. The configuration dialog fills
''' clientControllerModbusData and a set of summary text lines, and StartSession then opens the
''' serial connection from those settings. ProcessTestStep sends each test line as one read or write
''' command. Both command paths take the command number and start register from the line, size the
''' transfer from the data descriptor, log an action line and call the control. On a zero result
''' they move data through modbusActiveXMessageBuffer into the coordinator's buffer. StopSession
''' acts only after a successful StartSession: it releases the COM port and clears the started flag.
''' </summary>
Public Class CClientControllerModbus
    Implements CClientController

    Public Function ConfigureControllerData(ByRef portList As CPortList) As Boolean Implements CClientController.ConfigureControllerData

        ' The dialog edits a copy of clientControllerModbusData, copies it back on OK, and is
        ' given the port list to choose from.
        Dim modbusConfigurationDialog As New CClientControllerModbusDialog(clientControllerModbusData, portList)
        modbusConfigurationDialog.ShowDialog()

        ' The summary is fetched however the dialog was closed; GetConfigDetails later hands out
        ' these lines.
        modbusConfigurationDialog.GetControlSummary(clientControllerModbusConfigData)
        modbusConfigurationDialog.Dispose()

        ' The result is False on every path, whatever was chosen in the dialog.
        ConfigureControllerData = False
    End Function

    Public Function StartSession() As TStartSessionResult Implements CClientController.StartSession

        Dim connectAttempts As Integer

        ' The result is narrowed step by step: already started, else not configured, else no
        ' hardware response until a Connect succeeds.
        StartSession = TStartSessionResult.START_SESSION_RESULT_SESSION_ALREADY_STARTED

        If clientControllerModbusData.sessionStarted = False Then
            StartSession = TStartSessionResult.START_SESSION_RESULT_NOT_CONFIGURED
            If clientControllerModbusData.dataConfigured Then
                StartSession = TStartSessionResult.START_SESSION_RESULT_NO_HARDWARE_RESPONSE
                connectAttempts = 0
                ' At most three tries. Each failed Connect closes the connection and counts one,
                ' so after three failures the result stays NO_HARDWARE_RESPONSE and sessionStarted
                ' stays False. Success on any try ends the loop with OK.
                While connectAttempts < 3 And StartSession <> TStartSessionResult.START_SESSION_RESULT_OK ' - be cautious; retry open port if first attempt fails.

                    'CLOSE
                    modbusActiveX.OpenConnection("Test Connection", 1) ' - Modbus visual component captures mouse click and pops up a file open dialog if closed connection explicitly called.
                    'OPEN
                    ConfigureModbusActiveXControl(clientControllerModbusData)
                    If modbusActiveX.Connect() Then
                        StartSession = TStartSessionResult.START_SESSION_RESULT_OK
                        clientControllerModbusData.sessionStarted = True
                    Else
                        modbusActiveX.CloseConnection()
                        connectAttempts += 1
                    End If

                End While
            End If
        End If

    End Function

    Public Function StopSession(ByRef portList As CPortList) As TStopSessionResult Implements CClientController.StopSession

        StopSession = TStopSessionResult.STOP_SESSION_RESULT_SESSION_NOT_STARTED
        If clientControllerModbusData.sessionStarted Then
            ' Hands the configured COM port number back to the port list passed in.
            portList.PortReleased(clientControllerModbusData.modbusComPortSetting)
            StopSession = TStopSessionResult.STOP_SESSION_RESULT_OK
            clientControllerModbusData.sessionStarted = False
        End If

    End Function

    ''' <summary>
    ''' Any nonzero device code fills errorText and leaves the result as INVALID_CSV_DATA, as does
    ''' test data that does not convert. Only a code of 0 reports OK.
    ''' </summary>
    Public Function ProcessTestStep(ByRef inputCSVFileLine As CInputCSVFileTestLine, ByRef dataDescriptor As CDataDescriptor, ByRef dataField As CDataField, ByRef messageBuffer As CTestCoordinatorMessageBuffer, ByRef outputControlArray As COutputControlArray, ByRef errorText As String) As TTestStepResult Implements CClientController.ProcessTestStep

        Dim errorCode As Integer
        Dim inputCSVFileUniqueProtocolData As New CInputCSVFileUniqueProtocolData
        ' Pulls this line's Modbus-specific columns, keyed by this controller's id, into a fresh
        ' holder that both command paths read.
        inputCSVFileLine.GetUniqueProtocolData(internalClientControllerId, inputCSVFileUniqueProtocolData)
        ProcessTestStep = TTestStepResult.TEST_STEP_RESULT_INVALID_CSV_DATA
        Try
            ' All four read-style step types share the read path. A step type outside these cases
            ' sends nothing, and errorCode keeps its default 0, so the step reports OK.
            Select Case inputCSVFileLine.inputCSVFileTestLineTestType.testStepType
                Case TTestStepType.TEST_STEP_TYPE_WRITE
                    errorCode = ProcessWriteCommand(inputCSVFileUniqueProtocolData, dataDescriptor, dataField, outputControlArray, True, messageBuffer)
                Case TTestStepType.TEST_STEP_TYPE_READ, TTestStepType.TEST_STEP_TYPE_COMPARE_DIRECT, TTestStepType.TEST_STEP_TYPE_COMPARE_PREDEFINED, TTestStepType.TEST_STEP_TYPE_COMPARE_DATA_MODIFIER
                    errorCode = ProcessReadCommand(inputCSVFileUniqueProtocolData, dataDescriptor, messageBuffer, outputControlArray)
                Case TTestStepType.TEST_STEP_TYPE_WRITE_LAST
                    ' WRITE_LAST passes useNewBuffer False, so the message buffer is not reloaded
                    ' from dataField and keeps what the previous transfer left in it.
                    errorCode = ProcessWriteCommand(inputCSVFileUniqueProtocolData, dataDescriptor, dataField, outputControlArray, False, messageBuffer)
            End Select
        Catch
            ' Any exception from either path ends here, such as a single-coil value that is not a
            ' whole number.
            errorText = "Invalid test data"
            Exit Function
        End Try

        If errorCode <> 0 Then
            ' Example: a device reply code &H8002 becomes "Exception code 2 - Illegal Data
            ' Address", and -1 from a missing parameter becomes "Unknown error".
            BuildErrorString(errorCode, errorText)
        Else
            ProcessTestStep = TTestStepResult.TEST_STEP_RESULT_OK
        End If

    End Function

    Public Function IsOwnedTestType(ByRef testDetails() As String) As Boolean Implements CClientController.IsOwnedTestType

        IsOwnedTestType = False
        ' A test type is owned only when it has exactly four columns and each one matches its
        ' Modbus constant in order. Any other length is rejected before indexing.
        If testDetails.Length = 4 Then
            If testDetails(0) = CLIENT_CONTROLLER_MODBUS_COLUMN_0 And testDetails(1) = CLIENT_CONTROLLER_MODBUS_COLUMN_1 And testDetails(2) = CLIENT_CONTROLLER_MODBUS_COLUMN_2 And testDetails(3) = CLIENT_CONTROLLER_MODBUS_COLUMN_3 Then IsOwnedTestType = True
        End If

    End Function

    Public Function CheckUniqueTestData(ByRef inputCSVFile As CInputCSVFile, ByRef outputControlArray As COutputControlArray) As Boolean Implements CClientController.CheckUniqueTestData

        Dim modbusInputCSVParser As New CClientControllerModbusInputCSVParser
        ' A new parser is built on each call. It is given this controller's id, the same key
        ' ProcessTestStep uses to pull its columns.
        CheckUniqueTestData = modbusInputCSVParser.CheckUniqueTestData(inputCSVFile, outputControlArray, internalClientControllerId)

    End Function

    Public Function GetConfigDetails(ByRef configLineList() As String) As Boolean Implements CClientController.GetConfigDetails

        ' Copies the summary lines captured by ConfigureControllerData into configLineList, so
        ' they reflect the most recent configuration dialog.
        String_Functions.String_Functions_Copy_Array(clientControllerModbusConfigData, configLineList, True)

    End Function

    Public Sub New(ByRef modbusActiveX As AxModbusActiveXLib.AxModbusActiveX)
        Me.modbusActiveX = modbusActiveX
        ' The message buffer wraps the same control instance that the command methods call. The
        ' register and multiple-coil write calls pass no data values themselves, only address,
        ' start and count.
        modbusActiveXMessageBuffer = New CClientControllerModbusMessageBuffer(Me.modbusActiveX)
    End Sub

    Public Property clientName() As String Implements CClientController.clientName
        Get
            ' The name is fixed; the setter discards any value.
            Return CLIENT_CONTROLLER_MODBUS_CLIENT_NAME
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property clientControllerId() As TClientControllerId Implements CClientController.clientControllerId
        Get
            ' This id keys the test-line column lookup in ProcessTestStep and CheckUniqueTestData.
            Return internalClientControllerId
        End Get
        Set(ByVal Value As TClientControllerId)
            internalClientControllerId = Value
        End Set
    End Property

    ''' <summary>
    ''' Applied before every Connect attempt in StartSession, so each retry reuses the same
    ''' settings.
    ''' </summary>
    Private Sub ConfigureModbusActiveXControl(ByVal modbusActiveXControlConfiguration As CClientControllerModbusData)

        modbusActiveX.BaudRate = modbusActiveXControlConfiguration.modbusBaudRateSetting
        ' The COM port and stop bits are narrowed to Short for the control; the stop-bits enum is
        ' passed as its underlying numeric value.
        modbusActiveX.ComPort = CType(modbusActiveXControlConfiguration.modbusComPortSetting, Short)
        modbusActiveX.Parity = modbusActiveXControlConfiguration.modbusParitySetting
        modbusActiveX.StopBits = CType(modbusActiveXControlConfiguration.stopBits, Short)

        ' The remaining line settings are fixed here and cannot be changed through
        ' clientControllerModbusData.
        modbusActiveX.ByteSize = 8
        modbusActiveX.Delay = 10
        modbusActiveX.FlowControl = 0
        modbusActiveX.TransmissionMode = 0
        modbusActiveX.Retries = 5

    End Sub

    ''' <summary>
    ''' Unpacks the first byteCount bytes of the control's MessageBuffer into one 0-or-1 byte per
    ''' bit, least significant bit first: a byte of 5 yields 1,0,1,0,0,0,0,0. outByteBuffer needs at
    ''' least byteCount * 8 entries, and a byteCount above 256 overflows the Byte index cast.
    ''' </summary>
    Private Sub TransferModbusCoilMessageBuffer(ByRef outByteBuffer() As Byte, ByVal byteCount As Integer)

        Dim i As Integer
        Dim j As Integer
        Dim currentByte As Byte
        Dim bitMask As Integer
        Dim bitSet As Boolean

        Dim outByteBufferIndex As Integer
        outByteBufferIndex = 0
        For i = 0 To byteCount - 1

            currentByte = modbusActiveX.MessageBuffer(CType(i, Byte))

            For j = 0 To 7
                bitMask = 1 << j
                ' The masked Integer converts to True for any nonzero bit.
                bitSet = (currentByte And bitMask)
                If bitSet Then
                    outByteBuffer(outByteBufferIndex) = 1
                Else
                    outByteBuffer(outByteBufferIndex) = 0
                End If
                outByteBufferIndex += 1
            Next j

        Next i

    End Sub

    ''' <summary>
    ''' Returns the device result code. It stays -1, an unknown error, when the parameters are
    ''' missing or the command number is not 5, 6, 15 or 16.
    ''' </summary>
    Public Function ProcessWriteCommand(ByRef inputCSVFileLine As CInputCSVFileUniqueProtocolData, ByRef dataDescriptor As CDataDescriptor, ByRef dataField As CDataField, ByRef outputControlArray As COutputControlArray, ByVal useNewBuffer As Boolean, ByRef messageBuffer As CTestCoordinatorMessageBuffer) As Integer

        Dim modbusResult As Integer = -1
        Dim actionString As String = Nothing
        Dim isCoilCommand As Boolean = False

        Dim commandParametersPresent As Boolean
        Dim modbusCommandNumber As Short
        Dim register As Long
        Dim registerCount As Short

        ' A missing or non-numeric command or register column skips sending, which leaves
        ' modbusResult at -1.
        commandParametersPresent = GetMessageParameters(inputCSVFileLine, modbusCommandNumber, register)
        If commandParametersPresent Then
            registerCount = CType(dataDescriptor.GetDataDescriptorRegisterLength, Short)
            If modbusCommandNumber = CLIENT_CONTROLLER_MODBUS_WRITE_SINGLE_COIL Or modbusCommandNumber = CLIENT_CONTROLLER_MODBUS_WRITE_MULTIPLE_COILS Then
                isCoilCommand = True
            End If
            ' Coil commands count bits rather than registers, so a descriptor whose first item is
            ' not of coil type is scaled by eight: a length of 2 becomes 16 coils. Only the first
            ' item's type is checked.
            If isCoilCommand And dataDescriptor.dataDescriptorItems(0).dataDescriptorDataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_COIL Then
                registerCount = CType(registerCount * 8, Short)
            End If

            BuildActionString(modbusCommandNumber, registerCount, CType(register, Integer), True, isCoilCommand, actionString)
            outputControlArray.outputTextBox.AddMessage(actionString)

            If useNewBuffer Then
                ' Loads the dataField values into the control's buffer in the configured word
                ' order, before the write call.
                modbusActiveXMessageBuffer.TransferContentIn(dataDescriptor, dataField, clientControllerModbusData.wordOrdering, isCoilCommand)
            End If
            Select Case modbusCommandNumber

                Case CLIENT_CONTROLLER_MODBUS_WRITE_SINGLE_COIL
                    ' A single-coil write takes its value directly from the first data field
                    ' entry. Text that is not a whole number throws, and ProcessTestStep reports
                    ' it as invalid test data.
                    modbusResult = modbusActiveX.ForceSingleCoil(clientControllerModbusData.modbusDeviceAddress, CType(register, Integer), CType(dataField.dataFieldEntries(0).dataFieldEntryText, Integer))
                Case CLIENT_CONTROLLER_MODBUS_WRITE_SINGLE_REGISTER
                    modbusResult = modbusActiveX.PresetSingleRegister(clientControllerModbusData.modbusDeviceAddress, CType(register, Integer))
                Case CLIENT_CONTROLLER_MODBUS_WRITE_MULTIPLE_COILS
                    modbusResult = modbusActiveX.ForceMultipleCoils(clientControllerModbusData.modbusDeviceAddress, CType(register, Integer), registerCount)
                Case CLIENT_CONTROLLER_MODBUS_WRITE_MULTIPLE_REGISTERS
                    modbusResult = modbusActiveX.PresetMultipleRegisters(clientControllerModbusData.modbusDeviceAddress, CType(register, Integer), registerCount)
            End Select
        End If

        ProcessWriteCommand = modbusResult
        ' A nonzero result, including -1 when nothing was sent, leaves messageBuffer untouched.
        If modbusResult = 0 Then
            modbusActiveXMessageBuffer.TransferContentOut(dataDescriptor, messageBuffer, clientControllerModbusData.wordOrdering, isCoilCommand)
        End If

    End Function

    ''' <summary>
    ''' Commands 1 and 2 read coils and 3 and 4 read registers. Returns the device result code, or
    ''' -1, an unknown error, if nothing was sent.
    ''' </summary>
    Public Function ProcessReadCommand(ByRef testStep As CInputCSVFileUniqueProtocolData, ByRef dataDescriptor As CDataDescriptor, ByRef messageBuffer As CTestCoordinatorMessageBuffer, ByRef outputControlArray As COutputControlArray) As Integer

        Dim modbusResult As Integer = -1
        Dim actionString As String = Nothing
        Dim isCoilCommand As Boolean = False

        Dim commandParametersPresent As Boolean
        Dim modbusCommandNumber As Short
        Dim register As Long
        Dim registerCount As Short

        commandParametersPresent = GetMessageParameters(testStep, modbusCommandNumber, register)
        If commandParametersPresent Then

            ' isCoilCommand also selects the bit-wise transfer out of the buffer below.
            If modbusCommandNumber = CLIENT_CONTROLLER_MODBUS_READ_COILS Or modbusCommandNumber = CLIENT_CONTROLLER_MODBUS_READ_DISCRETE_INPUTS Then isCoilCommand = True
            registerCount = CType(dataDescriptor.GetDataDescriptorRegisterLength(), Short)
            If isCoilCommand And dataDescriptor.dataDescriptorItems(0).dataDescriptorDataType <> TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_COIL Then
                ' Same scaling as the write path: a non-coil descriptor of length 3 asks for 24
                ' coils.
                registerCount = CType(registerCount * 8, Short)
            End If

            BuildActionString(modbusCommandNumber, registerCount, CType(register, Integer), False, isCoilCommand, actionString)
            outputControlArray.outputTextBox.AddMessage(actionString)

            ' A command number outside 1 to 4, even a valid write code, sends nothing and returns
            ' -1.
            Select Case modbusCommandNumber
                Case CLIENT_CONTROLLER_MODBUS_READ_COILS : modbusResult = modbusActiveX.ReadOutputStatus(clientControllerModbusData.modbusDeviceAddress, CType(register, Integer), registerCount)
                Case CLIENT_CONTROLLER_MODBUS_READ_DISCRETE_INPUTS : modbusResult = modbusActiveX.ReadInputStatus(clientControllerModbusData.modbusDeviceAddress, CType(register, Integer), registerCount)
                Case CLIENT_CONTROLLER_MODBUS_READ_HOLDING_REGISTERS : modbusResult = modbusActiveX.ReadOutputRegisters(clientControllerModbusData.modbusDeviceAddress, CType(register, Integer), registerCount)
                Case CLIENT_CONTROLLER_MODBUS_READ_INPUT_REGISTERS : modbusResult = modbusActiveX.ReadInputRegisters(clientControllerModbusData.modbusDeviceAddress, CType(register, Integer), registerCount)
            End Select
        End If

        If commandParametersPresent And modbusResult = 0 Then
            modbusActiveXMessageBuffer.TransferContentOut(dataDescriptor, messageBuffer, clientControllerModbusData.wordOrdering, isCoilCommand)
        End If

        ProcessReadCommand = modbusResult

    End Function

    Public Function GetMessageParameters(ByRef testStep As CInputCSVFileUniqueProtocolData, ByRef modbusCommandNumber As Short, ByRef modbusRegisterNumber As Long) As Boolean

        ' A failed conversion returns False, such as empty text or a command above 32767.
        ' modbusCommandNumber may already be set when the register conversion fails.
        GetMessageParameters = True
        Try
            modbusCommandNumber = CType(testStep.inputCSVFileUniqueProtocolData(TClientControllerModbusInputCSVFileLineColumn.CLIENT_CONTROLLER_MODBUS_INPUT_CSV_FILE_LINE_COLUMN_MODBUS_COMMAND), Short)
            modbusRegisterNumber = CType(testStep.inputCSVFileUniqueProtocolData(TClientControllerModbusInputCSVFileLineColumn.CLIENT_CONTROLLER_MODBUS_INPUT_CSV_FILE_LINE_COLUMN_MODBUS_REGISTER), Long)
        Catch
            GetMessageParameters = False
        End Try

    End Function

    Private Sub BuildErrorString(ByVal errorCode As Integer, ByRef errorString As String)

        ' &H8001 to &H8004 carry Modbus exception codes 1 to 4 in the low bits. Every other
        ' nonzero code, including -1, is reported as unknown.
        Select Case errorCode
            Case 1
                errorString = "No device response"
            Case 2
                errorString = "Invalid device response"
            Case 3
                errorString = "Invalid message CRC"
            Case 8
                errorString = "Internal Comms write error"
            Case 9
                errorString = "Internal Comms read error"
            Case 10, 11
                errorString = "Internal Comms open error"
            Case &H8001
                errorString = "Exception code 1 - Illegal Function"
            Case &H8002
                errorString = "Exception code 2 - Illegal Data Address"
            Case &H8003
                errorString = "Exception code 3 - Illegal Data Value"
            Case &H8004
                errorString = "Exception code 4 - Slave Device Failure"
            Case Else
                errorString = "Unknown error"
        End Select

    End Sub

    Private Sub BuildActionString(ByVal command As Integer, ByVal registerCount As Integer, ByVal registerIndex As Integer, ByVal isWriteCommand As Boolean, ByVal isCoilCommand As Boolean, ByRef actionString As String)

        ' Example: command 3, count 2, index 100, reading registers gives "Modbus sending command
        ' 3 - reading 2 registers starting from index 100".
        actionString = "Modbus sending command "
        actionString += command.ToString
        actionString += " - "
        If isWriteCommand Then
            actionString += "writing "
        Else
            actionString += "reading "
        End If

        actionString += registerCount.ToString
        actionString += " "
        If isCoilCommand <> True Then
            actionString += "registers "
        Else
            actionString += "coils "
        End If
        actionString += "starting from index "
        actionString += registerIndex.ToString

    End Sub

    Private internalClientControllerId As TClientControllerId
    ''' <summary>
    ''' StartSession, StopSession and both command paths share this object; session state lives here
    ''' next to the serial settings.
    ''' </summary>
    Private clientControllerModbusData As New CClientControllerModbusData
    Public modbusActiveX As AxModbusActiveXLib.AxModbusActiveX
    ''' <summary>
    ''' Summary text lines from the last configuration dialog; Nothing until ConfigureControllerData
    ''' runs.
    ''' </summary>
    Private clientControllerModbusConfigData() As String
    Private modbusActiveXMessageBuffer As CClientControllerModbusMessageBuffer

    ''' <summary>
    ''' Standard Modbus function codes, compared against the command column of each test line.
    ''' </summary>
    Private Const CLIENT_CONTROLLER_MODBUS_READ_COILS As Integer = 1
    Private Const CLIENT_CONTROLLER_MODBUS_READ_DISCRETE_INPUTS As Integer = 2
    Private Const CLIENT_CONTROLLER_MODBUS_READ_HOLDING_REGISTERS As Integer = 3
    Private Const CLIENT_CONTROLLER_MODBUS_READ_INPUT_REGISTERS As Integer = 4
    Private Const CLIENT_CONTROLLER_MODBUS_WRITE_SINGLE_COIL As Integer = 5
    Private Const CLIENT_CONTROLLER_MODBUS_WRITE_SINGLE_REGISTER As Integer = 6
    Private Const CLIENT_CONTROLLER_MODBUS_WRITE_MULTIPLE_COILS As Integer = 15
    Private Const CLIENT_CONTROLLER_MODBUS_WRITE_MULTIPLE_REGISTERS As Integer = 16

End Class
