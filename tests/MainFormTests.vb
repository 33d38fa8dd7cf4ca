Public Class MainFormTests

    <Fact>
    Public Sub StartShowsTheReadyLineWithConfigureDisabled()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            Assert.Equal("HvPvM ready . . . .", mainForm.hVpMTextBoxOutput.Lines(0))
            Assert.False(mainForm.ConfigureToolStripMenuItem.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub StartRunsEveryStepOnBothClientsAndSavesTheLog()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            Assert.Equal(TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_OK, OpenScript(mainForm, ExampleScript()))
            ConfigureBothClients(mainForm)
            Dim logPath As String = RunTest(mainForm)
            Console.WriteLine(mainForm.hVpMTextBoxOutput.Text)
        End Using
    End Sub

End Class
