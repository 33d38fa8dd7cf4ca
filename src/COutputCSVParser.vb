''' <summary>
''' Writes the test log beside the test script: the script's name without its extension plus
''' ".rtf", in the project path, replacing an older log.
''' </summary>
Public Class COutputCSVParser
    Private outputCSVFileWriter As IO.StreamWriter
    Public outputCSVFileOpen As Boolean = False

    Public Function OpenOutputCSVFile(ByRef projectData As CProjectData) As TOutputCSVParserResult
        Dim outputCSVFilePath As String

        outputCSVFilePath = projectData.projectPath & String_Functions_Get_Before_Last_Instance(projectData.projectFileName, "."c) & ".rtf"
        OpenOutputCSVFile = TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_OK
        Try
            If outputCSVFileOpen Then
                OpenOutputCSVFile = TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_FILE_ALREADY_OPEN
            ElseIf IO.File.Exists(outputCSVFilePath) AndAlso (IO.File.GetAttributes(outputCSVFilePath) And IO.FileAttributes.ReadOnly) <> 0 Then
                ' Checked here, because an administrator may open a read-only file for writing.
                OpenOutputCSVFile = TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_FILE_READ_ONLY
            Else
                outputCSVFileWriter = New IO.StreamWriter(outputCSVFilePath, False)
                outputCSVFileOpen = True
            End If
        Catch unauthorizedAccess As UnauthorizedAccessException
            OpenOutputCSVFile = TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_FILE_READ_ONLY
        Catch
            OpenOutputCSVFile = TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_UNKNOWN_ERROR
        End Try
    End Function

    ''' <summary>
    ''' Does nothing while no file is open.
    ''' </summary>
    Public Sub WriteContent(ByRef content As String)
        If outputCSVFileOpen Then
            outputCSVFileWriter.Write(content)
        End If
    End Sub

    Public Function CloseOutputCSVFile() As TOutputCSVParserResult
        CloseOutputCSVFile = TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_FILE_NOT_OPEN
        If outputCSVFileOpen Then
            outputCSVFileOpen = False
            CloseOutputCSVFile = TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_OK
            Try
                outputCSVFileWriter.Close()
            Catch
                CloseOutputCSVFile = TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_UNKNOWN_ERROR
            End Try
        End If
    End Function

End Class
