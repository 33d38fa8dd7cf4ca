''' <summary>
''' Modbus IEEE word order, normal as 0 or reversed as 1, then COUNT.
''' </summary>
Public Enum TClientControllerModbusWordOrderSettings
    MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL = 0
    MODBUS_WORD_ORDER_SETTINGS_IEEE_REVERSED
    MODBUS_WORD_ORDER_SETTINGS_IEEE_COUNT
End Enum
