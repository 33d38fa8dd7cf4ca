''' <summary>
''' Runs scripts that pair HART with Profibus through the main form. A script is opened first, which
''' also sets up the Configure menu. Each client is then configured through its menu item, with the
''' dialog answered by a timer armed beforehand. Start then runs the steps, and the output box text
''' or line colour is checked. Scripts with out-of-range values fail to open and report each bad
''' column.
''' </summary>
Public Class ProfibusClientTests

    ''' <summary>
    ''' Ten columns: HART is the first protocol group and Profibus the second, matching "protocol 2"
    ''' in the output.
    ''' </summary>
    Private Const HART_PROFIBUS_HEADER As String = "Parameter Name;Test Step Type;HART Command;HART Index;HART Data;HART Data Descriptor;Profibus Slot;Profibus Index;Profibus Data;Profibus Data Descriptor"

    <Fact>
    Public Sub AHARTAndProfibusScriptOpensAndRunsToPassesOnBoth()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            Assert.Equal(TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_OK, OpenScript(mainForm, WriteScript(HART_PROFIBUS_HEADER, _
                "Level;Write;130;1;1234,25.5;TUSIGN16,1,TFLOAT,1;3;7;1234,25.5;TUSIGN16,1,TFLOAT,1", _
                "Level;Read;130;1;;TUSIGN16,1,TFLOAT,1;3;7;;TUSIGN16,1,TFLOAT,1", _
                "Level;Compare Direct;130;1;;TUSIGN16,1,TFLOAT,1;3;7;;TUSIGN16,1,TFLOAT,1", _
                "Level;Compare Predefined;130;1;1234,25.5;TUSIGN16,1,TFLOAT,1;3;7;1234,25.5;TUSIGN16,1,TFLOAT,1")))
            Assert.Contains("HART protocol test found." & vbLf & "Profibus protocol test found.", OutputText(mainForm))
            ' The second Configure item takes the name of the second protocol in the script.
            Assert.Equal("Profibus", mainForm.ConfigureClientController2ToolStripMenuItem.Text)

            AnswerNextDialog(Sub(dialog) Return, True)
            mainForm.ConfigureClientController1ToolStripMenuItem.PerformClick()
            AnswerNextDialog(Sub(dialog) SelectInDialog(dialog, "profibusDialogBaudRateComboBox", "93750"), True)
            mainForm.ConfigureClientController2ToolStripMenuItem.PerformClick()
            ' An empty list means no warning box opened during the run.
            Assert.Empty(RunTest(mainForm))

            Dim output As String = OutputText(mainForm)
            Assert.Contains("Profibus protocol specified as protocol 2." & vbLf & vbLf & "COM port: COM", output)
            Assert.Contains("Baud rate: 93750", output)
            ' The Profibus write of slot 3 and index 7 is logged just before the HART values of
            ' the same step.
            Assert.Contains("Profibus writing slot 3 and index 7" & vbLf & "(0) HART wrote", output)
            Assert.Contains("(1) Profibus read type TFLOAT with value = 25.5", output)
            Assert.Equal(2, Text.RegularExpressions.Regex.Matches(output, "Compare Direct OK").Count)
            ' Two values, one TUSIGN16 and one TFLOAT, compared on each of two protocols give 4.
            Assert.Equal(4, Text.RegularExpressions.Regex.Matches(output, "Compare Predefined OK").Count)
            Assert.DoesNotContain("failed", output)
            Assert.DoesNotContain("error", output)
        End Using
    End Sub

    <Fact>
    Public Sub ReadingASlotAndIndexNeverWrittenIsAnError()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            OpenScript(mainForm, WriteScript(HART_PROFIBUS_HEADER, "Level;Read;130;;;TUSIGN16,1;4;1;;TUSIGN16,1"))
            ConfigureBothClients(mainForm)
            RunTest(mainForm)
            ' Slot 4 and index 1 were never written in this run, so the read fails and its line is
            ' shown in red.
            Assert.Equal(Color.Red, LineColour(mainForm, "Profibus error - No record at this slot and index"))
        End Using
    End Sub

    <Fact>
    Public Sub OpenRefusesAModbusRegisterOrCoilValueAndAProfibusSlotOutOfRange()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            Assert.Equal(TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_MISSING_DATA, OpenScript(mainForm, WriteScript( _
                "Parameter Name;Test Step Type;Modbus Command;Modbus Register;Modbus Data;Modbus Data Descriptor;Profibus Slot;Profibus Index;Profibus Data;Profibus Data Descriptor", _
                "Level;Read;3;70000;;TUSIGN16,1;999;1;;TUSIGN16,1", _
                "Pump;Write;5;20;2;TCOIL,1;3;7;1;TUSIGN8,1")))
            Assert.Contains("Modbus test line 2 Modbus Register column contains an invalid value.", OutputText(mainForm))
            Assert.Contains("Profibus test line 2 Profibus Slot column contains an invalid value.", OutputText(mainForm))
            Assert.Contains("The data specified on line 3 for data descriptor element 1 and sub-element 1 for protocol Modbus is incompatible.", OutputText(mainForm))
        End Using
    End Sub

End Class
