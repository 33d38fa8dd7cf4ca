Public Class CClientControllerHARTInputCSVParser
    ''' <summary>
    ''' ProcessWriteCommand and ProcessReadCommand send the command as a Short and the index as a
    ''' Byte, and HART numbers both from 0 to 255.
    ''' </summary>
    Const CLIENT_CONTROLLER_HART_INPUT_CSV_PARSER_MAX_COMMAND_NUMBER As Integer = 255
    Const CLIENT_CONTROLLER_HART_INPUT_CSV_PARSER_MAX_INDEX_NUMBER As Integer = 255

    Public Function CheckUniqueTestData(ByRef inputCSVFile As CInputCSVFile, ByRef outputControlArray As COutputControlArray, ByVal clientControllerId As TClientControllerId) As Boolean

        ' And, not AndAlso, so both columns are reported. The index may be left blank.
        CheckUniqueTestData = inputCSVFile.CheckUniqueProtocolColumn(clientControllerId, TClientControllerHARTInputCSVFileLineColumn.CLIENT_CONTROLLER_HART_INPUT_CSV_FILE_LINE_COLUMN_HART_COMMAND, _
                                                                     "HART", "HART Command", CLIENT_CONTROLLER_HART_INPUT_CSV_PARSER_MAX_COMMAND_NUMBER, False, outputControlArray) And _
                              inputCSVFile.CheckUniqueProtocolColumn(clientControllerId, TClientControllerHARTInputCSVFileLineColumn.CLIENT_CONTROLLER_HART_INPUT_CSV_FILE_LINE_COLUMN_HART_INDEX, _
                                                                     "HART", "HART Index", CLIENT_CONTROLLER_HART_INPUT_CSV_PARSER_MAX_INDEX_NUMBER, True, outputControlArray)

    End Function
End Class
