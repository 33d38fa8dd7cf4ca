''' <summary>
''' Holds the display name of the Modbus client and the captions of its four columns, numbered 0 to
''' 3.
''' </summary>
Module ClientControllerModbusStrings
    Public Const CLIENT_CONTROLLER_MODBUS_CLIENT_NAME As String = "Modbus"
    Public Const CLIENT_CONTROLLER_MODBUS_COLUMN_0 As String = "Modbus Command"
    Public Const CLIENT_CONTROLLER_MODBUS_COLUMN_1 As String = "Modbus Register"
    Public Const CLIENT_CONTROLLER_MODBUS_COLUMN_2 As String = "Modbus Data"
    Public Const CLIENT_CONTROLLER_MODBUS_COLUMN_3 As String = "Modbus Data Descriptor"
End Module
