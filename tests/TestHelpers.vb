' The tests share one message loop and one registry, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module TestHelpers

    ''' <summary>
    ''' Pumps the message loop until done, so the coordinator's worker thread can reach the output
    ''' box through Invoke and modal dialogs can be answered.
    ''' </summary>
    Friend Sub PumpUntil(ByVal done As Func(Of Boolean))
        Dim stopwatch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Do Until done()
            Application.DoEvents()
            Threading.Thread.Sleep(1)
            If stopwatch.Elapsed.TotalSeconds > 60 Then Throw New TimeoutException()
        Loop
    End Sub

    Friend Function OpenMainForm() As Global.HvPvM.HvPvM
        Dim mainForm As New Global.HvPvM.HvPvM
        mainForm.Show()
        Application.DoEvents()
        Return mainForm
    End Function

    ''' <summary>
    ''' Writes the lines as a script with CR LF line ends into a new folder of its own.
    ''' </summary>
    Friend Function WriteScript(ByVal ParamArray lines() As String) As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(folder)
        Dim scriptPath As String = IO.Path.Combine(folder, "script.csv")
        IO.File.WriteAllText(scriptPath, String.Join(vbCrLf, lines) & vbCrLf)
        Return scriptPath
    End Function

    Friend Function ExampleScript() As String
        Return WriteScript(IO.File.ReadAllText("example.csv").TrimEnd().Split(New String() {vbCrLf}, StringSplitOptions.None))
    End Function

    ''' <summary>
    ''' Opens a script as File > Open does once its dialog has named the file.
    ''' </summary>
    Friend Function OpenScript(ByVal mainForm As Global.HvPvM.HvPvM, ByVal scriptPath As String) As TInputCSVParserResult
        Dim result As TInputCSVParserResult

        mainForm.ResetProjectData()
        mainForm.projectData.projectFileName = IO.Path.GetFileName(scriptPath)
        mainForm.projectData.projectPath = IO.Path.GetDirectoryName(scriptPath) & IO.Path.DirectorySeparatorChar
        result = New CInputCSVParser().OpenInputCSVFile(mainForm.projectData, mainForm.inputCSVFile, mainForm.outputControlArray, mainForm.clientControllerList)
        If result = TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_OK Then
            mainForm.GetType().GetMethod("InitialiseConfigMenu", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mainForm, Nothing)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Answers the next modal dialog that opens: sets it up, then presses OK, or Cancel. Disposing
    ''' the timer returned stops the wait for a dialog that did not open.
    ''' </summary>
    Friend Function AnswerNextDialog(ByVal setUp As Action(Of Form), ByVal pressOK As Boolean) As Timer
        Dim timer As New Timer With {.Interval = 20}
        AddHandler timer.Tick, Sub()
                                   For Each openForm As Form In Application.OpenForms
                                       If openForm.Modal Then
                                           timer.Dispose()
                                           setUp(openForm)
                                           CType(If(pressOK, openForm.AcceptButton, openForm.CancelButton), Button).PerformClick()
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Return timer
    End Function

    Friend Sub SelectInDialog(ByVal dialog As Form, ByVal comboBoxName As String, ByVal itemText As String)
        Dim comboBox As ComboBox = CType(dialog.Controls.Find(comboBoxName, True)(0), ComboBox)
        comboBox.SelectedIndex = comboBox.Items.Cast(Of Object).Select(Function(item) item.ToString).ToList().IndexOf(itemText)
    End Sub

    ''' <summary>
    ''' Configures both clients of the open script through the Configure menu, pressing OK.
    ''' </summary>
    Friend Sub ConfigureBothClients(ByVal mainForm As Global.HvPvM.HvPvM)
        AnswerNextDialog(Sub(dialog) Return, True)
        mainForm.ConfigureClientController1ToolStripMenuItem.PerformClick()
        AnswerNextDialog(Sub(dialog) Return, True)
        mainForm.ConfigureClientController2ToolStripMenuItem.PerformClick()
    End Sub

    ''' <summary>
    ''' Presses Start and pumps until the run has saved its log beside the script. Warning boxes
    ''' that the run shows are closed as a user would close them, and their texts returned.
    ''' </summary>
    Friend Function RunTest(ByVal mainForm As Global.HvPvM.HvPvM) As List(Of String)
        Dim warnings As New List(Of String)
        Dim closedBoxes As New List(Of Form)
        mainForm.hvPvMMainFormStartButton.PerformClick()
        PumpUntil(Function()
                      For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                          If box IsNot mainForm AndAlso box.Visible AndAlso Not closedBoxes.Contains(box) Then
                              closedBoxes.Add(box)
                              warnings.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                              box.Invoke(New MethodInvoker(AddressOf box.Close))
                          End If
                      Next
                      Return IO.File.Exists(LogPath(mainForm)) AndAlso Not mainForm.projectData.testRunning
                  End Function)
        Return warnings
    End Function

    Friend Function LogPath(ByVal mainForm As Global.HvPvM.HvPvM) As String
        Return mainForm.projectData.projectPath & IO.Path.GetFileNameWithoutExtension(mainForm.projectData.projectFileName) & ".rtf"
    End Function

    Friend Function OutputText(ByVal mainForm As Global.HvPvM.HvPvM) As String
        ' The box keeps each line's CR LF, which the tests match as LF.
        Return mainForm.hVpMTextBoxOutput.Text.Replace(vbCrLf, vbLf)
    End Function

    ''' <summary>
    ''' The colour of the first output line that holds the text.
    ''' </summary>
    Friend Function LineColour(ByVal mainForm As Global.HvPvM.HvPvM, ByVal lineText As String) As Color
        mainForm.hVpMTextBoxOutput.Select(mainForm.hVpMTextBoxOutput.Text.IndexOf(lineText), 1)
        Return mainForm.hVpMTextBoxOutput.SelectionColor
    End Function

    ''' <summary>
    ''' Runs one test line of the open script on the client through ProcessTestStep, as the
    ''' coordinator does, and returns the coordinator's buffer ready to read.
    ''' </summary>
    Friend Function RunStep(ByVal mainForm As Global.HvPvM.HvPvM, ByVal client As CClientController, ByVal testLineIndex As Integer) As CTestCoordinatorMessageBuffer
        Dim testLine As CInputCSVFileTestLine = mainForm.inputCSVFile.inputCSVFileTestLines(testLineIndex)
        Dim messageBuffer As New CTestCoordinatorMessageBuffer
        Dim errorText As String = Nothing

        Assert.Equal(TTestStepResult.TEST_STEP_RESULT_OK, client.ProcessTestStep(testLine, testLine.inputCSVFileTestLineDataDescriptor(client.clientControllerId), _
                                                                                  testLine.inputCSVFileTestLineData(client.clientControllerId), messageBuffer, _
                                                                                  mainForm.outputControlArray, errorText))
        messageBuffer.bufferIndex = 0
        Return messageBuffer
    End Function

End Module
