Imports System.Reflection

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
    ''' Answers the next modal dialog that opens: sets it up, then presses OK, or Cancel.
    ''' </summary>
    Friend Sub AnswerNextDialog(ByVal setUp As Action(Of Form), ByVal pressOK As Boolean)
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
    End Sub

    Friend Sub SelectInDialog(ByVal dialog As Form, ByVal comboBoxName As String, ByVal itemText As String)
        Dim comboBox As ComboBox = CType(dialog.Controls.Find(comboBoxName, True)(0), ComboBox)
        comboBox.SelectedIndex = comboBox.Items.IndexOf(itemText)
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
    ''' Presses Start and waits until the run has saved its log beside the script.
    ''' </summary>
    Friend Function RunTest(ByVal mainForm As Global.HvPvM.HvPvM) As String
        Dim logPath As String = mainForm.projectData.projectPath & IO.Path.GetFileNameWithoutExtension(mainForm.projectData.projectFileName) & ".rtf"
        mainForm.hvPvMMainFormStartButton.PerformClick()
        PumpUntil(Function() IO.File.Exists(logPath) AndAlso Not mainForm.projectData.testRunning)
        Return logPath
    End Function

End Module
