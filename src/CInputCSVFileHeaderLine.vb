''' <summary>
''' Call AddInputCSVFileHeaderLine once per instance. clientCount only grows.
''' </summary>
Public Class CInputCSVFileHeaderLine
    Public clientNames(1) As String
    Public clientInUse(1) As Boolean

    Public clientCount As Integer

    Const INPUT_CSV_FILE_HEADER_LINE_COLUMN_1 As String = "Parameter Name"
    Const INPUT_CSV_FILE_HEADER_LINE_COLUMN_2 As String = "Test Step Type"

    Const INPUT_CSV_FILE_LINE_PROTOCOL_DETAILS_COUNT As Integer = 4

    ''' <summary>
    ''' Both checks always run, so a bad header row still reports which clients were found.
    ''' </summary>
    Public Function AddInputCSVFileHeaderLine(ByRef inputCSVFileLine As CInputCSVFileLine, ByRef outputControlArray As COutputControlArray, ByRef clientControllerList As CClientControllerList) As Boolean
        'Add an input CSV file header line; check header valid & determine type of test
        AddInputCSVFileHeaderLine = CheckTestHeaderRow(inputCSVFileLine, outputControlArray)

        'Check protocol details and add client details
        AddInputCSVFileHeaderLine = DetermineProjectTypeClients(inputCSVFileLine, outputControlArray, clientControllerList) And AddInputCSVFileHeaderLine
    End Function
    Private Function DetermineProjectTypeClients(ByRef inputCSVFileLine As CInputCSVFileLine, ByRef outputControlArray As COutputControlArray, ByRef clientControllerList As CClientControllerList) As Boolean
        'Check protocol details and add client details
        'Check Modbus & HART Master client types present
        Dim protocolDetails(INPUT_CSV_FILE_LINE_PROTOCOL_DETAILS_COUNT - 1) As String
        Dim clientControllerId As TClientControllerId
        Dim outputString As String

        DetermineProjectTypeClients = False

        ' Each ID reads its own four protocol columns, and the loop relies on ID_1 and ID_2 being
        ' consecutive values.
        For clientControllerId = TClientControllerId.CLIENT_CONTROLLER_ID_1 To TClientControllerId.CLIENT_CONTROLLER_ID_2
            inputCSVFileLine.GetProtocolDetails(protocolDetails, clientControllerId)
            DetermineProjectTypeClient(protocolDetails, outputControlArray, clientControllerList, clientControllerId)
        Next clientControllerId

        'Can only compare results of 2 different tests
        If clientCount = 0 Then
            outputString = "No valid test types found."
            outputControlArray.outputTextBox.AddErrorMessage(outputString)
        ElseIf clientCount = TClientControllerId.CLIENT_CONTROLLER_ID_COUNT Then
            ' clientNames is indexed by ID. The same client matching both column blocks gives
            ' equal names here.
            If clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2) Then
                outputString = "Duplicate test types found, can't compare results from the same source."
                outputControlArray.outputTextBox.AddErrorMessage(outputString)
            Else
                DetermineProjectTypeClients = True
            End If
        Else
            'Only one protocol test type; COMPARE DIRECT & COMPARE DATA MODIFIER not allowed
            outputString = "Only one protocol test type, COMPARE DIRECT and COMPARE DATA MODIFIER type tests will not be allowed."
            outputControlArray.outputTextBox.AddComment(outputString)
            DetermineProjectTypeClients = True
        End If
    End Function
    ''' <summary>
    ''' The first list entry whose IsOwnedTestType accepts the columns wins. If none do, nothing is
    ''' recorded or reported for this ID.
    ''' </summary>
    Private Sub DetermineProjectTypeClient(ByRef clientColumns() As String, ByRef outputControlArray As COutputControlArray, ByRef clientControllerList As CClientControllerList, ByRef clientControllerId As TClientControllerId)
        Dim clientControllerListIndex As Integer = 0
        Dim isTestTypeOK As Boolean = False
        While clientControllerListIndex < clientControllerList.clientCount And Not isTestTypeOK
            If clientControllerList.clientList(clientControllerListIndex).IsOwnedTestType(clientColumns) Then
                'Set client details
                AddClientDetails(clientControllerList.clientList(clientControllerListIndex).clientName, clientControllerId)

                'Output client type found
                outputControlArray.outputTextBox.AddMessage(clientControllerList.clientList(clientControllerListIndex).clientName & " protocol test found.")

                'Found a valid test type
                isTestTypeOK = True

                'Set client ID to the ID of the client controller in the client controller list
                clientControllerList.clientList(clientControllerListIndex).clientControllerId = clientControllerId
            Else
                clientControllerListIndex = clientControllerListIndex + 1
            End If
        End While
    End Sub
    Private Function CheckTestHeaderRow(ByRef inputCSVFileLine As CInputCSVFileLine, ByRef outputControlArray As COutputControlArray) As Boolean
        CheckTestHeaderRow = True

        ' Only the first two columns are checked here, by exact text. Protocol columns are checked
        ' by DetermineProjectTypeClients.
        If inputCSVFileLine.inputCSVFileColumns(TInputCSVFileLineColumn.INPUT_CSV_FILE_LINE_COLUMN_PARAMETER_NAME) <> INPUT_CSV_FILE_HEADER_LINE_COLUMN_1 Or inputCSVFileLine.inputCSVFileColumns(TInputCSVFileLineColumn.INPUT_CSV_FILE_LINE_COLUMN_TEST_STEP_TYPE) <> INPUT_CSV_FILE_HEADER_LINE_COLUMN_2 Then
            outputControlArray.outputTextBox.AddErrorMessage("Invalid data found in header row. See user manual for correct format.")
            CheckTestHeaderRow = False
        End If
    End Function
    Private Sub AddClientDetails(ByRef clientName As String, ByVal clientId As TClientControllerId)
        'Set client name & Modbus & HART master in use
        If clientId < TClientControllerId.CLIENT_CONTROLLER_ID_COUNT Then
            clientInUse(clientId) = True

            ' clientInUse and clientNames are both indexed by ID. For example, if only ID_2 is
            ' found, its name goes in clientNames(1) and clientNames(0) stays empty.
            clientNames(clientId) = clientName
            clientCount = clientCount + 1
        End If
    End Sub
    Public Sub New()
        clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_1) = ""
        clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2) = ""
        clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1) = False
        clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_2) = False
        clientCount = 0
    End Sub
End Class
