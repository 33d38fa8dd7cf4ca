Public Class COutputCSVParserAnnouncer
    ' Announce parser result
    Public Const OUTPUT_CSV_PARSER_RESULT_FILE_READ_ONLY_STRING As String = "Output file is read only."
    Public Const OUTPUT_CSV_PARSER_RESULT_FILE_NOT_OPEN_STRING As String = "Output file is not open."
    Public Const OUTPUT_CSV_PARSER_RESULT_FILE_ALREADY_OPEN_STRING As String = "Output file is already open."
    Public Const OUTPUT_CSV_PARSER_RESULT_UNKNOWN_ERROR_STRING As String = "Unknown error writing output file."

    ''' <summary>
    ''' Each failure code shows a modal warning box that blocks until the user closes it. OK has no
    ''' case, so a successful write shows nothing.
    ''' </summary>
    Public Sub Announce(ByVal outputCSVParserResult As TOutputCSVParserResult)

        Select Case outputCSVParserResult

            Case TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_FILE_READ_ONLY
                MsgBox(COutputCSVParserAnnouncer.OUTPUT_CSV_PARSER_RESULT_FILE_READ_ONLY_STRING, MsgBoxStyle.Exclamation)

            Case TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_FILE_NOT_OPEN
                MsgBox(COutputCSVParserAnnouncer.OUTPUT_CSV_PARSER_RESULT_FILE_NOT_OPEN_STRING, MsgBoxStyle.Exclamation)

            Case TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_FILE_ALREADY_OPEN
                MsgBox(COutputCSVParserAnnouncer.OUTPUT_CSV_PARSER_RESULT_FILE_ALREADY_OPEN_STRING, MsgBoxStyle.Exclamation)

            Case TOutputCSVParserResult.OUTPUT_CSV_PARSER_RESULT_UNKNOWN_ERROR
                MsgBox(COutputCSVParserAnnouncer.OUTPUT_CSV_PARSER_RESULT_UNKNOWN_ERROR_STRING, MsgBoxStyle.Exclamation)

        End Select

    End Sub

End Class
