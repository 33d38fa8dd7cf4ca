''' <summary>
''' Validates Modbus test data from an input CSV file, and holds one CSV line as two column strings.
''' The parser asks the file to check the command column with an upper bound of 255 and the register
''' column with an upper bound of 65535, using the same column check and the same output control
''' array for both.
''' </summary>
Public Class CClientControllerModbusInputCSVFileLine
    Public csvFileLineColumns(1) As String
End Class
Public Class CClientControllerModbusInputCSVParser
    ' only one parser is needed
    Const CLIENT_CONTROLLER_MODBUS_INPUT_CSV_PARSER_MAX_COMMAND_NUMBER As Integer = 255
    Const CLIENT_CONTROLLER_MODBUS_INPUT_CSV_PARSER_MAX_REGISTER_NUMBER As Integer = 65535

    ''' <summary>
    ''' Returns True only when both column checks return True. Both checks get the same False
    ''' argument and the same outputControlArray.
    ''' </summary>
    Public Function CheckUniqueTestData(ByRef inputCSVFile As CInputCSVFile, ByRef outputControlArray As COutputControlArray, ByVal clientControllerId As TClientControllerId) As Boolean

        ' And, not AndAlso, so both columns are reported.
        CheckUniqueTestData = inputCSVFile.CheckUniqueProtocolColumn(clientControllerId, TClientControllerModbusInputCSVFileLineColumn.CLIENT_CONTROLLER_MODBUS_INPUT_CSV_FILE_LINE_COLUMN_MODBUS_COMMAND, _
                                                                     CLIENT_CONTROLLER_MODBUS_CLIENT_NAME, CLIENT_CONTROLLER_MODBUS_COLUMN_0, CLIENT_CONTROLLER_MODBUS_INPUT_CSV_PARSER_MAX_COMMAND_NUMBER, False, outputControlArray) And _
                              inputCSVFile.CheckUniqueProtocolColumn(clientControllerId, TClientControllerModbusInputCSVFileLineColumn.CLIENT_CONTROLLER_MODBUS_INPUT_CSV_FILE_LINE_COLUMN_MODBUS_REGISTER, _
                                                                     CLIENT_CONTROLLER_MODBUS_CLIENT_NAME, CLIENT_CONTROLLER_MODBUS_COLUMN_1, CLIENT_CONTROLLER_MODBUS_INPUT_CSV_PARSER_MAX_REGISTER_NUMBER, False, outputControlArray)

    End Function
End Class
