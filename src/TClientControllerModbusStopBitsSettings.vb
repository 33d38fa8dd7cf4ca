''' <summary>
''' Modbus stop-bit choices: one stop bit is 0 and two is 2.
''' </summary>
Public Enum TClientControllerModbusStopBitsSettings
    MODBUS_STOP_BIT_SETTINGS_ONE = 0
    MODBUS_STOP_BIT_SETTINGS_TWO = 2
    MODBUS_STOP_BIT_SETTINGS_COUNT = 2
End Enum
