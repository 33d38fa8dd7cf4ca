''' <summary>
''' Exercises the main form end to end, each test on a form of its own: opening semicolon-separated
''' scripts, configuring the HART and Modbus clients, running and stopping the steps, and checking
''' the output text, its line colours and the saved log. A script is opened with OpenScript before
''' the clients are configured, and runs go through RunTest, which gives back an empty list on a
''' clean run and the not-configured and session warnings otherwise. The clients talk to in-memory
''' HART and Modbus controls, so values written in one step can be read and compared in a later one.
''' Expected output uses vbLf line ends.
''' </summary>
Public Class MainFormTests

    <Fact>
    Public Sub StartShowsTheReadyLineWithConfigureDisabled()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            Assert.Equal("HvPvM ready . . . .", mainForm.hVpMTextBoxOutput.Lines(0))
            ' With no script opened there is nothing to configure, so Configure starts disabled.
            Assert.False(mainForm.ConfigureToolStripMenuItem.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub OpenFindsEachProtocolAndNamesTheClientsInTheConfigureMenu()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            Assert.Equal(TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_OK, OpenScript(mainForm, ExampleScript()))
            Assert.Contains("Found 10 lines, checking columns . . . . .", OutputText(mainForm))
            Assert.Contains("HART protocol test found.", OutputText(mainForm))
            Assert.Contains("Modbus protocol test found.", OutputText(mainForm))
            Assert.True(mainForm.ConfigureToolStripMenuItem.Enabled)
            ' The protocols named by the column blocks fill the Configure menu in block order:
            ' HART from the first block becomes item 1, and Modbus from the second becomes item 2.
            Assert.Equal("HART", mainForm.ConfigureClientController1ToolStripMenuItem.Text)
            Assert.Equal("Modbus", mainForm.ConfigureClientController2ToolStripMenuItem.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OpenRefusesABitEntryWhoseCountIsNotOneAndAnUnknownType()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            ' The Modbus block on the line is valid, so each refusal comes from the HART
            ' descriptor alone: a BIT02 entry with count 2 or 300 rather than 1, or the unknown
            ' type TFOO.
            For Each descriptor As String In New String() {"BIT02TUSIGN16,2", "BIT02TUSIGN16,300", "TFOO,1"}
                Assert.Equal(TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_MISSING_DATA, OpenScript(mainForm, WriteScript( _
                    "Parameter Name;Test Step Type;HART Command;HART Index;HART Data;HART Data Descriptor;Modbus Command;Modbus Register;Modbus Data;Modbus Data Descriptor", _
                    "Status;Read;131;;;" & descriptor & ";3;200;;TUSIGN16,1")))
                ' The refused entry leaves the descriptor empty, and an empty descriptor has no registers.
                Assert.Equal(0, mainForm.inputCSVFile.inputCSVFileTestLines(0).inputCSVFileTestLineDataDescriptor(0).GetDataDescriptorRegisterLength())
            Next descriptor
        End Using
    End Sub

    <Fact>
    Public Sub StartRunsEveryStepOnBothClientsAndSavesTheLog()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            OpenScript(mainForm, ExampleScript())
            ConfigureBothClients(mainForm)
            ' RunTest gives an empty list here because both clients were configured and their
            ' sessions started.
            Assert.Empty(RunTest(mainForm))

            Dim output As String = OutputText(mainForm)
            Assert.StartsWith("HvPvM test script.csv started at ", output)
            Assert.Contains("HART protocol specified as protocol 1.", output)
            Assert.Contains("Word order: IEEE Normal", output)
            Assert.Contains("// Write a set point, a limit and a total to both devices, read them back and compare them", output)
            Assert.Contains("(1) Modbus wrote type TFLOAT with value = 25.5", output)
            Assert.Contains("(1) HART read type TFLOAT with value = 25.5", output)
            Assert.Contains("(2) Modbus read type TDOUBLE with value = 1234.5678", output)
            Assert.Equal(4, Text.RegularExpressions.Regex.Matches(output, "Compare Direct OK").Count)
            Assert.Equal(6, Text.RegularExpressions.Regex.Matches(output, "Compare Predefined OK").Count)
            ' A bit compare logs the bit's number and value first, then its verdict on the next
            ' line.
            Assert.Contains("HART bit number 2 with value 1" & vbLf & "Bit compare OK", output)
            ' Write Last sends again what the last write left in each client's buffer.
            Assert.EndsWith("Test step 7 for parameter Status" & vbLf & "HART sending command 131" & vbLf & _
                            "Modbus sending command 16 - writing 2 registers starting from index 200" & vbLf & _
                            "(0) HART wrote type TUSIGN16 with value = 5" & vbLf & "(1) HART wrote type TUSIGN16 with value = 7" & vbLf & _
                            "(2) HART wrote type TUSIGN16 with value = 1234" & vbLf & "(0) Modbus wrote type TUSIGN16 with value = 1" & vbLf & _
                            "(1) Modbus wrote type TUSIGN16 with value = 7" & vbLf, output)
            Assert.DoesNotContain("failed", output)
            Assert.Equal(Color.Green, LineColour(mainForm, "Bit compare OK"))

            Using savedLog As New RichTextBox
                ' LoadFile with only a path reads rich text format, so the saved log is RTF;
                ' trailing whitespace is trimmed on both sides before the texts are compared.
                savedLog.LoadFile(LogPath(mainForm))
                Assert.Equal(OutputText(mainForm).TrimEnd(), savedLog.Text.TrimEnd())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub FailingStepsAndDeviceErrorsAreLoggedInRed()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            OpenScript(mainForm, WriteScript( _
                "Parameter Name;Test Step Type;HART Command;HART Index;HART Data;HART Data Descriptor;Modbus Command;Modbus Register;Modbus Data;Modbus Data Descriptor", _
                "Limit;Write;130;1;10;TUSIGN16,1;16;100;10;TUSIGN16,1", _
                "Limit;Compare Predefined;130;1;11;TUSIGN16,1;3;100;10;TUSIGN16,1", _
                "Limit;Read;130;2;;TUSIGN16,1;3;65535;;TUSIGN16,2"))
            ConfigureBothClients(mainForm)
            RunTest(mainForm)

            Assert.Contains("Predefined value = 11" & vbLf & "HART read type TUSIGN16 with value 10" & vbLf & "Compare Predefined failed" & vbLf & _
                            "Predefined value = 10" & vbLf & "Modbus read type TUSIGN16 with value 10" & vbLf & "Compare Predefined OK", OutputText(mainForm))
            Assert.Equal(Color.Red, LineColour(mainForm, "Compare Predefined failed"))
            ' The AxHartX control answers a request for command 130 that is shorter than the kept
            ' one and differs from its start with cComResult 1 and cResponse1 2, which the client
            ' logs as Invalid selection.
            Assert.Equal(Color.Red, LineColour(mainForm, "HART error - Invalid selection"))
            ' Register 65535 with count 2 reaches past the 65536-entry table, so the Modbus
            ' control returns &H8002, logged as exception code 2.
            Assert.Equal(Color.Red, LineColour(mainForm, "Modbus error - Exception code 2 - Illegal Data Address"))
        End Using
    End Sub

    <Fact>
    Public Sub StepDataThatDoesNotConvertIsAnErrorOnEachClient()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            ' A refused script stays loaded, so Start still runs it on clients configured before.
            OpenScript(mainForm, WriteScript( _
                "Parameter Name;Test Step Type;HART Command;HART Index;HART Data;HART Data Descriptor;Modbus Command;Modbus Register;Modbus Data;Modbus Data Descriptor", _
                "Limit;Write;abc;;5;TUSIGN16,1;16;100;abc,7;TUSIGN16,2"))
            ' A refused open leaves Configure disabled, so each client is configured by calling
            ' ConfigureControllerData directly.
            AnswerNextDialog(Sub(dialog) Return, True)
            mainForm.clientControllerHART.ConfigureControllerData(mainForm.portList)
            AnswerNextDialog(Sub(dialog) Return, True)
            mainForm.clientControllerModbus.ConfigureControllerData(mainForm.portList)
            RunTest(mainForm)

            Assert.Equal(Color.Red, LineColour(mainForm, "HART error - Invalid test data"))
            Assert.Equal(Color.Red, LineColour(mainForm, "Modbus error - Invalid test data"))
            ' With data that does not convert, neither client logs a written value.
            Assert.DoesNotContain("wrote", OutputText(mainForm))
        End Using
    End Sub

    <Fact>
    Public Sub EqualNegativeFloatsCompareOKAndOneOutsideTheBandFails()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            ' 70000 exceeds 65535, so it needs the TUSIGN32 entry.
            OpenScript(mainForm, WriteScript( _
                "Parameter Name;Test Step Type;HART Command;HART Index;HART Data;HART Data Descriptor;Modbus Command;Modbus Register;Modbus Data;Modbus Data Descriptor", _
                "Totals;Write;162;4;70000,-2.5,-3.75;TUSIGN32,1,TFLOAT,1,TDOUBLE,1;16;400;70000,-2.5,-3.75;TUSIGN32,1,TFLOAT,1,TDOUBLE,1", _
                "Totals;Compare Direct;162;4;;TUSIGN32,1,TFLOAT,1,TDOUBLE,1;3;400;;TUSIGN32,1,TFLOAT,1,TDOUBLE,1", _
                "Totals;Compare Predefined;162;4;70000,-2.5,-3.8;TUSIGN32,1,TFLOAT,1,TDOUBLE,1;3;400;70000,-2.5,-3.75;TUSIGN32,1,TFLOAT,1,TDOUBLE,1"))
            ConfigureBothClients(mainForm)
            RunTest(mainForm)

            Dim output As String = OutputText(mainForm)
            ' Compare Direct pairs the three HART values with the three Modbus ones, giving 3 OK;
            ' Compare Predefined checks three values per client, and only HART's -3.8 against
            ' -3.75 fails, leaving 5 OK.
            Assert.Equal(3, Text.RegularExpressions.Regex.Matches(output, "Compare Direct OK").Count)
            Assert.Equal(5, Text.RegularExpressions.Regex.Matches(output, "Compare Predefined OK").Count)
            Assert.Single(Text.RegularExpressions.Regex.Matches(output, "failed"))
            Assert.Contains("Predefined value = -3.8" & vbLf & "HART read type TDOUBLE with value -3.75" & vbLf & "Compare Predefined failed", output)
        End Using
    End Sub

    <Fact>
    Public Sub ASkipOnTheFirstProtocolsSideDropsTheSecondProtocolsValues()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            OpenScript(mainForm, WriteScript( _
                "Parameter Name;Test Step Type;HART Command;HART Index;HART Data;HART Data Descriptor;Modbus Command;Modbus Register;Modbus Data;Modbus Data Descriptor", _
                "Mix;Write;172;;22,33;TUSIGN16,2;16;600;11,22,33;TUSIGN16,3", _
                "Mix;Compare Data Modifier;172;;;*,*,TUSIGN16,1,TUSIGN16,1;3;600;;TUSIGN16,1,TUSIGN16,1,TUSIGN16,1"))
            ConfigureBothClients(mainForm)
            RunTest(mainForm)

            Dim output As String = OutputText(mainForm)
            ' Modbus reads 11, 22 and 33 from registers 600 to 602; with 2 OK and no failure, the
            ' leading *,* entry accounts for exactly the first Modbus value, and 22 and 33 pair
            ' with HART's two values.
            Assert.Contains("Modbus read type TUSIGN16 with value = 33", output)
            Assert.Equal(2, Text.RegularExpressions.Regex.Matches(output, "Compare Direct OK").Count)
            Assert.DoesNotContain("failed", output)
        End Using
    End Sub

    <Fact>
    Public Sub AOneProtocolScriptInTheSecondColumnBlockRunsOnThatClient()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            OpenScript(mainForm, WriteScript( _
                "Parameter Name;Test Step Type;;;;;Modbus Command;Modbus Register;Modbus Data;Modbus Data Descriptor", _
                "Level;Write;;;;;16;100;250,7;TUSIGN16,2", _
                "Level;Read;;;;;3;100;;TUSIGN16,2", _
                "Level;Compare Predefined;;;;;3;100;250,7;TUSIGN16,2"))
            AnswerNextDialog(Sub(dialog) Return, True)
            ' With only the second block named, the Configure menu's first item serves Modbus.
            mainForm.ConfigureClientController1ToolStripMenuItem.PerformClick()
            Assert.Empty(RunTest(mainForm))

            ' (1) marks the step's second value, the 7 written at register 101.
            Assert.Contains("(1) Modbus read type TUSIGN16 with value = 7", OutputText(mainForm))
            ' Both TUSIGN16 values, 250 and 7, pass against the predefined data.
            Assert.Equal(2, Text.RegularExpressions.Regex.Matches(OutputText(mainForm), "Compare Predefined OK").Count)
        End Using
    End Sub

    <Fact>
    Public Sub AOneProtocolScriptRunsWithADescriptorLeftInTheUnusedBlock()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            ' The script is refused at open but stays loaded, so Start still runs it.
            OpenScript(mainForm, WriteScript( _
                "Parameter Name;Test Step Type;HART Command;HART Index;HART Data;HART Data Descriptor;;;;", _
                "Level;Write;150;;5;TUSIGN16,1;;;;TUSIGN16,1", _
                "Level;Read;150;;;TUSIGN16,1;;;;TUSIGN16,1"))
            AnswerNextDialog(Sub(dialog) Return, True)
            ' Only HART is configured, and its steps run despite the stray descriptor in the
            ' unused block.
            mainForm.clientControllerHART.ConfigureControllerData(mainForm.portList)
            RunTest(mainForm)

            Assert.Contains("(0) HART wrote type TUSIGN16 with value = 5", OutputText(mainForm))
            Assert.Contains("(0) HART read type TUSIGN16 with value = 5", OutputText(mainForm))
        End Using
    End Sub

    <Fact>
    Public Sub StartUnconfiguredWarnsRunsNoStepAndSavesTheLog()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            OpenScript(mainForm, ExampleScript())
            ' The warnings come per client in protocol order, configuration first and session
            ' start second; with no session started no step runs, yet the log file is still
            ' written.
            Assert.Equal(New String() {"HART is not configured.", "Modbus is not configured.", "HART session not started.", "Modbus session not started."}, RunTest(mainForm).ToArray())
            Assert.DoesNotContain("Test step", OutputText(mainForm))
            Assert.True(IO.File.Exists(LogPath(mainForm)))
        End Using
    End Sub

    <Fact>
    Public Sub StopCancelsTheRunStopsTheSessionsAndSavesTheLog()
        ' TrimEnd drops the file's trailing line break, so no empty line comes before the appended
        ' steps; the split is on vbCrLf, so the file's lines must end that way.
        Dim scriptLines As New List(Of String)(IO.File.ReadAllText("example.csv").TrimEnd().Split(New String() {vbCrLf}, StringSplitOptions.None))
        For i As Integer = 1 To 50
            ' With fifty more reads the script has a step 50, so its absence from the output shows
            ' the run stopped early.
            scriptLines.Add("Set point;Read;130;1;;TUSIGN16,1;3;100;;TUSIGN16,1")
        Next i
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            OpenScript(mainForm, WriteScript(scriptLines.ToArray()))
            ConfigureBothClients(mainForm)
            ' Stop is pressed from the message loop as soon as the first step is logged, so it
            ' lands while the run is under way however fast the steps go. File > Open is pressed
            ' first, and must leave the running script alone.
            Dim fileOpenPressed As Boolean = False
            AddHandler mainForm.hVpMTextBoxOutput.TextChanged, Sub()
                                                                   ' The trailing space keeps Test step 10 and the like
                                                                   ' from matching; once step 1 is in the text this
                                                                   ' stays true, so Stop is pressed on every later
                                                                   ' change, while fileOpenPressed limits File > Open
                                                                   ' to one press.
                                                                   If mainForm.hVpMTextBoxOutput.Text.Contains("Test step 1 ") Then
                                                                       If Not fileOpenPressed Then
                                                                           fileOpenPressed = True
                                                                           mainForm.FileOpenToolStripMenuItem.PerformClick()
                                                                       End If
                                                                       mainForm.hvPvMMainFormStopButton.PerformClick()
                                                                   End If
                                                               End Sub
            ' This answer cancels the file dialog that File > Open raises mid-run; the Using
            ' disposes the returned timer once the wait below ends.
            Using cancelFileDialog As Timer = AnswerNextDialog(Sub(dialog) Return, False)
                mainForm.hvPvMMainFormStartButton.PerformClick()
                ' The wait ends only once the log exists and testRunning is false, pumping
                ' messages meanwhile so the handler above can press Stop.
                PumpUntil(Function() IO.File.Exists(LogPath(mainForm)) AndAlso Not mainForm.projectData.testRunning)
            End Using

            ' The pattern needs the output to end with the cancelled line, a line of one or more =
            ' signs and a final line feed; . does not match a line feed, so the time must stay on
            ' the cancelled line.
            Assert.Matches("HvPvM test script.csv cancelled at .*\n=+\n$", OutputText(mainForm))
            Assert.DoesNotContain("Test step 50 ", OutputText(mainForm))
            ' StartSession returning OK shows the HART client still configured after Stop.
            Assert.Equal(TStartSessionResult.START_SESSION_RESULT_OK, mainForm.clientControllerHART.StartSession())
        End Using
    End Sub

    <Fact>
    Public Sub FontSizeRedrawsTheOutputAndKeepsItsColours()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            mainForm.outputTextBox.AddErrorMessage("Compare Direct failed")
            mainForm.outputTextBox.AddPassMessage("Compare Direct OK")
            ' Changing the font redraws the whole box, and each line must keep the colour its
            ' message gave it: red for an error, green for a pass.
            mainForm.FontSize20ToolStripMenuItem.PerformClick()
            Assert.Equal(20.0F, mainForm.hVpMTextBoxOutput.Font.Size)
            Assert.Equal(Color.Red, LineColour(mainForm, "Compare Direct failed"))
            Assert.Equal(Color.Green, LineColour(mainForm, "Compare Direct OK"))
        End Using
    End Sub

    <Fact>
    Public Sub ResizeMovesTheButtonsAndTheOutputBoxWithTheForm()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            Dim stopLeft As Integer = mainForm.hvPvMMainFormStopButton.Left
            Dim startTop As Integer = mainForm.hvPvMMainFormStartButton.Top
            Dim outputWidth As Integer = mainForm.hVpMTextBoxOutput.Width
            ' Each control follows the size change exactly: the Stop button moves 100 right, the
            ' Start button moves 50 down, and the output box widens by 100.
            mainForm.Size = New Size(mainForm.Width + 100, mainForm.Height + 50)
            Assert.Equal(stopLeft + 100, mainForm.hvPvMMainFormStopButton.Left)
            Assert.Equal(startTop + 50, mainForm.hvPvMMainFormStartButton.Top)
            Assert.Equal(outputWidth + 100, mainForm.hVpMTextBoxOutput.Width)
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesTheProgram()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            mainForm.FileExitToolStripMenuItem.PerformClick()
            ' Exit disposes the form; the Using then disposes it again, which a Form allows.
            Assert.True(mainForm.IsDisposed)
        End Using
    End Sub

End Class
