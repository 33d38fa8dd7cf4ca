''' <summary>
''' Turns a parser result code into a warning for the user. Announce matches the code against the
''' failure values of TInputCSVParserResult and shows the paired constant text below. The class
''' holds no state, so one instance can serve any number of calls, each made after a parse has
''' finished.
''' </summary>
Public Class CInputCSVParserAnnouncer
    ' Announce parser result
    Public Const INPUT_CSV_PARSER_RESULT_MISSING_DATA_STRING As String = "Input file has missing data."
    ''' <summary>
    ''' Each text constant is used by exactly one case in Announce, so changing a text changes only
    ''' what the user reads.
    ''' </summary>
    Public Const INPUT_CSV_PARSER_RESULT_UNKNOWN_FORMAT_STRING As String = "Unknown format for input file."
    Public Const INPUT_CSV_PARSER_RESULT_INVALID_PATH_STRING As String = "Invalid path for input file."
    Public Const INPUT_CSV_PARSER_RESULT_FILE_NOT_FOUND_STRING As String = "Input file not found."
    Public Const INPUT_CSV_PARSER_RESULT_FOLDER_NOT_FOUND_STRING As String = "Invalid input file folder."
    Public Const INPUT_CSV_PARSER_RESULT_FILE_EMPTY_STRING As String = "Input file is empty!"

    ''' <summary>
    ''' Each failure code shows a modal warning box that blocks until the user closes it. OK has no
    ''' case, so a successful parse shows nothing.
    ''' </summary>
    Public Sub Announce(ByVal inputCSVParserResult As TInputCSVParserResult)

        ' A value with no case falls through silently, so a new failure code needs both a case
        ' here and its own text constant.
        Select Case inputCSVParserResult

            Case TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_MISSING_DATA
                ' No title is passed, so MsgBox uses the application's title as the caption.
                MsgBox(CInputCSVParserAnnouncer.INPUT_CSV_PARSER_RESULT_MISSING_DATA_STRING, MsgBoxStyle.Exclamation)

            Case TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_UNKNOWN_FORMAT
                MsgBox(CInputCSVParserAnnouncer.INPUT_CSV_PARSER_RESULT_UNKNOWN_FORMAT_STRING, MsgBoxStyle.Exclamation)

            Case TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_INVALID_PATH
                MsgBox(CInputCSVParserAnnouncer.INPUT_CSV_PARSER_RESULT_INVALID_PATH_STRING, MsgBoxStyle.Exclamation)

            Case TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_FILE_NOT_FOUND
                MsgBox(CInputCSVParserAnnouncer.INPUT_CSV_PARSER_RESULT_FILE_NOT_FOUND_STRING, MsgBoxStyle.Exclamation)

            Case TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_FOLDER_NOT_FOUND
                MsgBox(CInputCSVParserAnnouncer.INPUT_CSV_PARSER_RESULT_FOLDER_NOT_FOUND_STRING, MsgBoxStyle.Exclamation)

            Case TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_FILE_EMPTY
                MsgBox(CInputCSVParserAnnouncer.INPUT_CSV_PARSER_RESULT_FILE_EMPTY_STRING, MsgBoxStyle.Exclamation)

        End Select

    End Sub

End Class
