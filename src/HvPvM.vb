' Serves as the main window: it wires the output text box, the three client controllers and the
' shared project state together, and routes menu and button events to them. The constructor wraps
' the designer's output text box and ActiveX controls, then registers the controllers in one list
' that the CSV parser and the test coordinator both use. Opening a CSV file empties the loaded
' file content and records the file's name and folder in the project data. It then parses the file
' and, only on success, sets up the Configure menu from the header's client names. Start and Stop
' act only once a loaded header names at least one client, and the running flag keeps a second
' start or an idle stop from reaching the coordinator. The start and stop buttons and the output
' box are placed by hand from the form size on load and on every size change.
Imports AxHARTXLib
Imports AxIfakIsProDrvLib

Public Class HvPvM

    'User defined class instances
    Public clientControllerHART As CClientControllerHART
    Public clientControllerProfibus As CClientControllerProfibus
    Public clientControllerModbus As CClientControllerModbus
    ''' <summary>
    ''' Shared by the parser, the test coordinator and the Configure menu handlers; controllers are
    ''' found in it by name.
    ''' </summary>
    Public clientControllerList As New CClientControllerList
    Public projectData As New CProjectData
    Public testCoordinator As New CTestCoordinator
    Public portList As New CPortList
    Public outputControlArray As COutputControlArray
    Public outputTextBox As COutputTextBox
    ''' <summary>
    ''' Holds the parsed CSV content that the parser fills and that start, stop and menu setup read;
    ''' ResetProjectData empties it.
    ''' </summary>
    Public inputCSVFile As New CInputCSVFile

    'Manual resizing constants
    Private Const HVPVM_DEFAULT_WIDTH As Integer = 200
    Private Const HVPVM_DEFAULT_HEIGHT As Integer = 400
    ''' <summary>
    ''' The output box sits 10 in from the left and 30 from the top, and is 28 narrower and 110
    ''' shorter than the form.
    ''' </summary>
    Private Const HVPVM_OUTPUT_TEXT_BOX_LEFT_OFFSET As Integer = 10
    Private Const HVPVM_OUTPUT_TEXT_BOX_RIGHT_OFFSET As Integer = 18
    Private Const HVPVM_OUTPUT_TEXT_BOX_TOP_OFFSET As Integer = 30
    Private Const HVPVM_OUTPUT_TEXT_BOX_BOTTOM_OFFSET As Integer = 80
    ''' <summary>
    ''' Buttons are laid out right to left: stop keeps 20 from the right edge, and start sits 10 to
    ''' its left.
    ''' </summary>
    Private Const HVPVM_START_BUTTON_TO_STOP_BUTTON_OFFSET As Integer = 10
    Private Const HVPVM_STOP_BUTTON_RIGHT_OFFSET As Integer = 20
    Private Const HVPVM_START_STOP_BUTTON_BOTTOM_OFFSET As Integer = 50


    'Constructor
    Public Sub New()

        InitializeComponent()
        ' InitializeComponent must run first because it creates the text box and ActiveX controls
        ' wrapped here, and the control array needs the text box wrapper.
        outputTextBox = New COutputTextBox(hVpMTextBoxOutput)
        outputControlArray = New COutputControlArray(outputTextBox)

        ' The HART controller is given the same port list that start, stop and the Configure
        ' handlers pass on later.
        clientControllerHART = New CClientControllerHART(AxHartX1, portList)
        clientControllerModbus = New CClientControllerModbus(AxModbusActiveX1)
        clientControllerProfibus = New CClientControllerProfibus(AxIfakIsProDrv1)

        ' Controllers are registered in the order HART, Profibus, Modbus.
        clientControllerList.AddClientController(clientControllerHART)
        clientControllerList.AddClientController(clientControllerProfibus)
        clientControllerList.AddClientController(clientControllerModbus)

    End Sub

    ' Menu functions---------------------------------------------------------------------------
    ' File Open
    Private Sub OnFileOpenClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileOpenToolStripMenuItem.Click

        Dim inputCSVParser As CInputCSVParser = New CInputCSVParser
        Dim fileOpenFileDialog As New OpenFileDialog
        Dim fileOpenRetVal As DialogResult
        Dim parseResult As TInputCSVParserResult
        Dim inputCSVParserAnnouncer As New CInputCSVParserAnnouncer

        ' A running test reads the parsed file content, so nothing is opened until it ends.
        If projectData.testRunning Then Exit Sub
        ' The previous content is removed before the dialog is shown, so cancelling the dialog
        ' still leaves it removed.
        ResetProjectData()

        fileOpenFileDialog.Filter = "csv files (*.csv)|*.csv"
        fileOpenRetVal = fileOpenFileDialog.ShowDialog()

        If fileOpenRetVal = DialogResult.OK Then

            projectData.projectFileName = fileOpenFileDialog.SafeFileName
            ' The folder is the full name with the bare file name cut off the end, e.g.
            ' "C:\proj\test.csv" less "test.csv" (8 of 16 characters) gives "C:\proj\", keeping
            ' the trailing separator.
            projectData.projectPath = fileOpenFileDialog.FileName.Remove(fileOpenFileDialog.FileName.Length - fileOpenFileDialog.SafeFileName.Length)

            parseResult = inputCSVParser.OpenInputCSVFile(projectData, inputCSVFile, outputControlArray, clientControllerList)
            ' A failed parse is told in a warning box as well as in its red lines.
            inputCSVParserAnnouncer.Announce(parseResult)
            ' On any other result the Configure menu is left as it was.
            If parseResult = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_OK Then

                'Project file exists call InitialiseConfig Menu
                InitialiseConfigMenu()

            End If

        End If

    End Sub

    ' HvPvM exit
    Private Sub OnExitClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileExitToolStripMenuItem.Click

        Me.Close()

    End Sub

    ' Font sizes
    Private Sub OnFontSize825ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontSize825ToolStripMenuItem.Click

        ' Every font size item goes through SetFontSize on the output box wrapper.
        outputTextBox.SetFontSize(8.25)

    End Sub
    Private Sub OnFontSize10ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontSize10ToolStripMenuItem.Click

        outputTextBox.SetFontSize(10)

    End Sub

    Private Sub OnFontSize12ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontSize12ToolStripMenuItem.Click

        outputTextBox.SetFontSize(12)

    End Sub

    Private Sub OnFontSize15ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontSize15ToolStripMenuItem.Click

        outputTextBox.SetFontSize(15)

    End Sub

    Private Sub OnFontSize20ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontSize20ToolStripMenuItem.Click

        outputTextBox.SetFontSize(20)

    End Sub


    ' Button start click event
    Private Sub OnHvPvMMainFormStartButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hvPvMMainFormStartButton.Click

        ' Clicks before a file with at least one client is loaded, or while a test runs, are
        ' ignored without any message.
        If inputCSVFile.inputCSVFileHeaderLine.clientCount > 0 Then
            If Not projectData.testRunning Then
                testCoordinator.StartTest(projectData, inputCSVFile, clientControllerList, portList, outputControlArray)
            End If
        End If

    End Sub


    ' Button stop click event
    Private Sub OnHvPvMMainFormStopButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hvPvMMainFormStopButton.Click

        ' Stop is passed the same project data, controller list and port list as start, so the
        ' coordinator can reach the running controllers.
        If inputCSVFile.inputCSVFileHeaderLine.clientCount > 0 Then
            If projectData.testRunning Then
                testCoordinator.StopTest(projectData, clientControllerList, portList)
            End If
        End If

    End Sub


    ' Menu Configure->ClientController1  
    Private Sub OnClientController1ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfigureClientController1ToolStripMenuItem.Click

        Dim clientController As CClientController = Nothing

        ' sender.text is read late-bound; the item's text was set to a client name in
        ' InitialiseConfigMenu, so it finds that controller, and an unmatched name does nothing.
        If clientControllerList.GetClientControllerByName(sender.text, clientController) Then
            clientController.ConfigureControllerData(portList)
        End If

    End Sub

    ' Menu Configure->ClientController2
    Private Sub OnClientController2ClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfigureClientController2ToolStripMenuItem.Click

        Dim clientController As CClientController = Nothing
        ' Item 2 carries the name for ID 2.
        If clientControllerList.GetClientControllerByName(sender.text, clientController) Then
            clientController.ConfigureControllerData(portList)
        End If

    End Sub

    'Menu initialise function
    Private Sub InitialiseConfigMenu()

        ' With no clients both items are hidden, but the Configure menu's Enabled state is not
        ' changed here.
        If inputCSVFile.inputCSVFileHeaderLine.clientCount > 0 Then

            ' The Configure menu starts disabled and is enabled here only.
            ConfigureToolStripMenuItem.Enabled = True
            'Configure menu Client Controller 1 name
            ConfigureClientController1ToolStripMenuItem.Visible = True
            ' clientNames is indexed by ID, so with one client in use item 1 takes the name of
            ' whichever ID is in use. Item 2 needs clientCount above 1, when both IDs are in use.
            ConfigureClientController1ToolStripMenuItem.Text = inputCSVFile.inputCSVFileHeaderLine.clientNames(If(inputCSVFile.inputCSVFileHeaderLine.clientInUse(TClientControllerId.CLIENT_CONTROLLER_ID_1), TClientControllerId.CLIENT_CONTROLLER_ID_1, TClientControllerId.CLIENT_CONTROLLER_ID_2))

            If inputCSVFile.inputCSVFileHeaderLine.clientCount > 1 Then
                'Configure menu Client Controller 2 name
                ConfigureClientController2ToolStripMenuItem.Visible = True
                ConfigureClientController2ToolStripMenuItem.Text = inputCSVFile.inputCSVFileHeaderLine.clientNames(TClientControllerId.CLIENT_CONTROLLER_ID_2)

            Else
                ConfigureClientController2ToolStripMenuItem.Visible = False
            End If

        Else
            ConfigureClientController1ToolStripMenuItem.Visible = False
            ConfigureClientController2ToolStripMenuItem.Visible = False
        End If

    End Sub


    'Manual resizing (move and resize start\stop buttons and output window
    'If resizing automatic then do not use this code!
    Private Sub OnHvPvMMainForm_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged

        ' Both layouts are rebuilt from the current outer size on every size change.
        SetButtonsPosition()
        SetOutputTextBoxPosition()

    End Sub

    ' HvPvM init
    Private Sub OnHvPvMMainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The box is cleared before the ready message, so that message is the first line shown.
        outputTextBox.Clear()
        outputTextBox.AddMessage("HvPvM ready . . . .")
        ' The form is scaled to its font before Load, and under Mono its controls are scaled after
        ' the resize that placed them, so they are placed again for the scaled size.
        SetButtonsPosition()
        SetOutputTextBoxPosition()

    End Sub


    Private Sub SetButtonsPosition()

        ' Me.Height is the whole window height including its frame, so the 50 offset covers the
        ' frame as well as the margin.
        hvPvMMainFormStartButton.Top = Me.Height - hvPvMMainFormStartButton.Height - HVPVM_START_STOP_BUTTON_BOTTOM_OFFSET
        hvPvMMainFormStopButton.Top = Me.Height - hvPvMMainFormStopButton.Height - HVPVM_START_STOP_BUTTON_BOTTOM_OFFSET

        hvPvMMainFormStopButton.Left = Me.Width - HVPVM_STOP_BUTTON_RIGHT_OFFSET - hvPvMMainFormStopButton.Width
        ' For a 200 wide form with 75 wide buttons, stop Left = 200 - 20 - 75 = 105 and start Left
        ' = 105 - 10 - 75 = 20.
        hvPvMMainFormStartButton.Left = hvPvMMainFormStopButton.Left - HVPVM_START_BUTTON_TO_STOP_BUTTON_OFFSET - hvPvMMainFormStartButton.Width

    End Sub


    Private Sub SetOutputTextBoxPosition()

        Dim width As Integer
        Dim height As Integer

        ' For a 200 by 400 form this gives a 172 by 290 box at (10, 30).
        width = Me.Width - HVPVM_OUTPUT_TEXT_BOX_LEFT_OFFSET - HVPVM_OUTPUT_TEXT_BOX_RIGHT_OFFSET
        height = Me.Height - HVPVM_OUTPUT_TEXT_BOX_TOP_OFFSET - HVPVM_OUTPUT_TEXT_BOX_BOTTOM_OFFSET

        hVpMTextBoxOutput.Top = HVPVM_OUTPUT_TEXT_BOX_TOP_OFFSET
        hVpMTextBoxOutput.Left = HVPVM_OUTPUT_TEXT_BOX_LEFT_OFFSET
        hVpMTextBoxOutput.Width = width
        hVpMTextBoxOutput.Height = height

    End Sub


    'HvPvM internal component function
    Public Sub ResetProjectData()

        ' Only the file content is emptied; the project's file name and path stay until the next
        ' successful dialog overwrites them.
        inputCSVFile.RemoveAll()

    End Sub


End Class
