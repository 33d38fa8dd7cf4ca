''' <summary>
''' Adapts the Profibus driver ActiveX control to the CClientController interface. A line's unique
''' data column 0 is the slot and column 1 the index. Records carry their values as HART's requests
''' do, so the HART message buffer's encoding is used for them.
''' </summary>
Public Class CClientControllerProfibus
    Implements CClientController
    ''' <summary>
    ''' Slot and index are each converted to a Byte before they reach the driver, so
    ''' CheckUniqueTestData limits both columns to this value.
    ''' </summary>
    Private Const CLIENT_CONTROLLER_PROFIBUS_MAX_SLOT_AND_INDEX_NUMBER As Integer = 255
    Private internalClientControllerId As TClientControllerId
    ''' <summary>
    ''' Created with the controller and handed by reference to the dialog, which writes the chosen
    ''' settings into this same object on OK.
    ''' </summary>
    Private clientControllerProfibusData As New CClientControllerProfibusData
    Public profibusActiveX As AxIfakIsProDrvLib.AxIfakIsProDrv
    ''' <summary>
    ''' Stays unset until a dialog closes with OK, because GetControlSummary changes it only then.
    ''' GetConfigDetails copies it out.
    ''' </summary>
    Private clientControllerProfibusConfigDetails() As String
    ''' <summary>
    ''' The record of the last Write step, which a Write Last step sends as it stands.
    ''' </summary>
    Private lastRecord() As Byte = New Byte() {}

    Public Property clientName() As String Implements CClientController.clientName
        Get
            ' The name is a fixed constant, and the setter discards any value assigned to it.
            clientName = CLIENT_CONTROLLER_PROFIBUS_CLIENT_NAME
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

    Public Function ConfigureControllerData(ByRef portList As CPortList) As Boolean Implements CClientController.ConfigureControllerData
        Dim profibusDialog As CClientControllerProfibusDialog

        profibusDialog = New CClientControllerProfibusDialog(clientControllerProfibusData, portList)
        ' ShowDialog blocks until the dialog closes. The summary must be read before Dispose,
        ' because it uses the dialog's DialogResult and combo text.
        Call profibusDialog.ShowDialog()
        Call profibusDialog.GetControlSummary(clientControllerProfibusConfigDetails)
        Call profibusDialog.Dispose()
    End Function

    ''' <summary>
    ''' Result priority is already started, then not configured, then no hardware response, then OK.
    ''' </summary>
    Public Function StartSession() As TStartSessionResult Implements CClientController.StartSession

        ' Each result is stored before the check that would move it to the next stage, so the
        ' function returns the last stage reached. For example, configured data with a nonzero
        ' OpenDriver result returns NO_HARDWARE_RESPONSE.
        StartSession = TStartSessionResult.START_SESSION_RESULT_SESSION_ALREADY_STARTED
        If clientControllerProfibusData.sessionStarted = False Then
            StartSession = TStartSessionResult.START_SESSION_RESULT_NOT_CONFIGURED
            If clientControllerProfibusData.dataConfigured = True Then
                StartSession = TStartSessionResult.START_SESSION_RESULT_NO_HARDWARE_RESPONSE
                ' The stored baud rate setting picks the rate by its position in
                ' profibusBaudRates. A return of 0 counts as success, and any other value leaves
                ' the session unstarted.
                If profibusActiveX.OpenDriver(clientControllerProfibusData.profibusComPort, _
                                              CClientControllerProfibusData.profibusBaudRates(clientControllerProfibusData.profibusBaudRate)) = 0 Then
                    StartSession = TStartSessionResult.START_SESSION_RESULT_OK
                    clientControllerProfibusData.sessionStarted = True
                End If
            End If
        End If

    End Function

    Public Function StopSession(ByRef portList As CPortList) As TStopSessionResult Implements CClientController.StopSession

        ' With no session started, nothing is closed and the port list is left unchanged.
        StopSession = TStopSessionResult.STOP_SESSION_RESULT_SESSION_NOT_STARTED
        If clientControllerProfibusData.sessionStarted = True Then
            ' Closes the driver before the port is released, as HART does.
            profibusActiveX.CloseDriver()
            portList.PortReleased(clientControllerProfibusData.profibusComPort)
            StopSession = TStopSessionResult.STOP_SESSION_RESULT_OK
            ' Cleared so that a later StartSession opens the driver again.
            clientControllerProfibusData.sessionStarted = False
        End If

    End Function

    Public Function ProcessTestStep(ByRef inputCSVFileLine As CInputCSVFileTestLine, ByRef dataDescriptor As CDataDescriptor, ByRef dataField As CDataField, ByRef messageBuffer As CTestCoordinatorMessageBuffer, ByRef outputControlArray As COutputControlArray, ByRef errorText As String) As TTestStepResult Implements CClientController.ProcessTestStep
        Dim profibusInputCSVFileUniqueProtocolData As New CInputCSVFileUniqueProtocolData
        Dim profibusError As Integer
        Dim slotNumber As Byte
        Dim indexNumber As Byte
        Dim record() As Byte = Nothing
        Dim actionString As String

        ' The result stays INVALID_CSV_DATA on every path that does not finish the decode. This
        ' includes driver errors, which only set errorText.
        ProcessTestStep = TTestStepResult.TEST_STEP_RESULT_INVALID_CSV_DATA
        Call inputCSVFileLine.GetUniqueProtocolData(internalClientControllerId, profibusInputCSVFileUniqueProtocolData)

        Try
            ' CByte throws for text that is not a number from 0 to 255, and the Catch below turns
            ' that into "Invalid test data".
            slotNumber = CByte(profibusInputCSVFileUniqueProtocolData.inputCSVFileUniqueProtocolData(TClientControllerProfibusInputCSVFileLineColumn.CLIENT_CONTROLLER_PROFIBUS_INPUT_CSV_FILE_COLUMN_PROFIBUS_SLOT))
            indexNumber = CByte(profibusInputCSVFileUniqueProtocolData.inputCSVFileUniqueProtocolData(TClientControllerProfibusInputCSVFileLineColumn.CLIENT_CONTROLLER_PROFIBUS_INPUT_CSV_FILE_COLUMN_PROFIBUS_INDEX))
            actionString = " slot " + slotNumber.ToString + " and index " + indexNumber.ToString
            ' WRITE builds a new record from dataField, WRITE_LAST sends the last one as it stands,
            ' and all read-like types read the record.
            Select Case inputCSVFileLine.inputCSVFileTestLineTestType.testStepType
                Case TTestStepType.TEST_STEP_TYPE_WRITE, TTestStepType.TEST_STEP_TYPE_WRITE_LAST
                    If inputCSVFileLine.inputCSVFileTestLineTestType.testStepType = TTestStepType.TEST_STEP_TYPE_WRITE Then
                        ' Only a WRITE step replaces lastRecord. A WRITE_LAST before any WRITE
                        ' sends the empty array that lastRecord starts as.
                        lastRecord = CClientControllerHARTMessageBuffer.EncodeContent(dataDescriptor, dataField)
                    End If
                    ' record and lastRecord now refer to the same array. ReDim Preserve below
                    ' creates a new array for record, so lastRecord keeps the bytes that were
                    ' sent.
                    record = lastRecord
                    Call outputControlArray.outputTextBox.AddMessage("Profibus writing" + actionString)
                    profibusError = profibusActiveX.WriteRecord(slotNumber, indexNumber, record)
                Case Else
                    Call outputControlArray.outputTextBox.AddMessage("Profibus reading" + actionString)
                    ' record is Nothing before this call. The decode below works on whatever array
                    ' it holds afterwards.
                    profibusError = profibusActiveX.ReadRecord(slotNumber, indexNumber, record)
            End Select

            If profibusError <> 0 Then
                Call BuildErrorString(profibusError, errorText)
            Else
                ' A record shorter than the descriptor reads as 0 past its end.
                ReDim Preserve record(dataDescriptor.GetDataDescriptionLength() - 1)
                ' A write step also decodes the record it sent into the message buffer. For
                ' example, a TUSIGN16 entry 4660 is sent as 12 34 and comes back as 4660.
                CClientControllerHARTMessageBuffer.DecodeContent(dataDescriptor, record, messageBuffer)
                ProcessTestStep = TTestStepResult.TEST_STEP_RESULT_OK
            End If
        Catch
            ' Also catches conversion failures inside EncodeContent and exceptions from the
            ' driver. In each case the result stays INVALID_CSV_DATA.
            errorText = "Invalid test data"
        End Try

    End Function

    Public Function IsOwnedTestType(ByRef testDetails() As String) As Boolean Implements CClientController.IsOwnedTestType

        IsOwnedTestType = False
        ' Owned only when there are exactly these four column headers, in this order.
        If testDetails.Length = 4 Then
            If testDetails(0) = CLIENT_CONTROLLER_PROFIBUS_COLUMN_0 And testDetails(1) = CLIENT_CONTROLLER_PROFIBUS_COLUMN_1 And _
               testDetails(2) = CLIENT_CONTROLLER_PROFIBUS_COLUMN_2 And testDetails(3) = CLIENT_CONTROLLER_PROFIBUS_COLUMN_3 Then IsOwnedTestType = True
        End If

    End Function

    Public Function CheckUniqueTestData(ByRef inputCSVFile As CInputCSVFile, ByRef outputControlArray As COutputControlArray) As Boolean Implements CClientController.CheckUniqueTestData

        ' And, not AndAlso, so both columns are reported.
        CheckUniqueTestData = inputCSVFile.CheckUniqueProtocolColumn(internalClientControllerId, TClientControllerProfibusInputCSVFileLineColumn.CLIENT_CONTROLLER_PROFIBUS_INPUT_CSV_FILE_COLUMN_PROFIBUS_SLOT, _
                                                                     CLIENT_CONTROLLER_PROFIBUS_CLIENT_NAME, CLIENT_CONTROLLER_PROFIBUS_COLUMN_0, CLIENT_CONTROLLER_PROFIBUS_MAX_SLOT_AND_INDEX_NUMBER, False, outputControlArray) And _
                              inputCSVFile.CheckUniqueProtocolColumn(internalClientControllerId, TClientControllerProfibusInputCSVFileLineColumn.CLIENT_CONTROLLER_PROFIBUS_INPUT_CSV_FILE_COLUMN_PROFIBUS_INDEX, _
                                                                     CLIENT_CONTROLLER_PROFIBUS_CLIENT_NAME, CLIENT_CONTROLLER_PROFIBUS_COLUMN_1, CLIENT_CONTROLLER_PROFIBUS_MAX_SLOT_AND_INDEX_NUMBER, False, outputControlArray)

    End Function

    Public Function GetConfigDetails(ByRef configLineList() As String) As Boolean Implements CClientController.GetConfigDetails
        Call String_Functions_Copy_Array(clientControllerProfibusConfigDetails, configLineList, True)
    End Function

    ''' <summary>
    ''' Only codes 1 and 2 have their own text. Any other nonzero code is reported with its number,
    ''' so 7 gives "Unknown error 7".
    ''' </summary>
    Private Sub BuildErrorString(ByVal profibusError As Integer, ByRef errorText As String)
        Select Case profibusError
            Case 1
                errorText = "Driver not open"
            Case 2
                errorText = "No record at this slot and index"
            Case Else
                errorText = "Unknown error " + profibusError.ToString()
        End Select
    End Sub

    ''' <summary>
    ''' Only stores the control. The driver is opened later, by StartSession.
    ''' </summary>
    Public Sub New(ByRef profibusActiveX As AxIfakIsProDrvLib.AxIfakIsProDrv)
        Me.profibusActiveX = profibusActiveX
    End Sub

End Class
