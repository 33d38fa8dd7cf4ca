''' <summary>
''' Checks the open and close rules of the log writer on a log named after the project file, here
''' script.rtf beside script.csv. A second open or close is refused, and a later parser will not
''' open a log that was made read-only.
''' </summary>
Public Class OutputCSVParserTests

    <Fact>
    Public Sub OpenRefusesASecondOpenAndAReadOnlyOlderLog()
        Dim projectData As New CProjectData
        Dim logPath As String
        Dim parser As New COutputCSVParser

        projectData.projectFileName = "script.csv"
        ' WriteScript serves only to make a fresh, empty folder.
        projectData.projectPath = IO.Path.GetDirectoryName(WriteScript()) & IO.Path.DirectorySeparatorChar
        logPath = projectData.projectPath & "script.rtf"

        Assert.Equal(TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_OK, parser.OpenOutputCSVFile(projectData))
        Assert.Equal(TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_FILE_ALREADY_OPEN, parser.OpenOutputCSVFile(projectData))
        parser.WriteContent("older log")
        Assert.Equal(TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_OK, parser.CloseOutputCSVFile())
        Assert.Equal(TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_FILE_NOT_OPEN, parser.CloseOutputCSVFile())

        IO.File.SetAttributes(logPath, IO.FileAttributes.ReadOnly)
        Assert.Equal(TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_FILE_READ_ONLY, New COutputCSVParser().OpenOutputCSVFile(projectData))
        ' The refused open leaves the earlier content as it was written.
        Assert.Equal("older log", IO.File.ReadAllText(logPath))
    End Sub

End Class
