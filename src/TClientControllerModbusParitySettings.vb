''' <summary>
''' Modbus parity choices none, odd and even, numbered 0 to 2, then COUNT.
''' </summary>
Public Enum TClientControllerModbusParitySettings
    MODBUS_PARITY_SETTINGS_NONE = 0
    MODBUS_PARITY_SETTINGS_ODD
    MODBUS_PARITY_SETTINGS_EVEN
    MODBUS_PARITY_SETTINGS_COUNT
End Enum
