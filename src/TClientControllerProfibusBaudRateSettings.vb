''' <summary>
''' Profibus baud rate choices from 9600 to 187500, numbered 0 to 3, with COUNT as 4.
''' </summary>
Public Enum TClientControllerProfibusBaudRateSettings
    PROFIBUS_BAUD_RATE_SETTINGS_9600 = 0
    PROFIBUS_BAUD_RATE_SETTINGS_19200
    PROFIBUS_BAUD_RATE_SETTINGS_93750
    PROFIBUS_BAUD_RATE_SETTINGS_187500
    PROFIBUS_BAUD_RATE_SETTINGS_COUNT
End Enum
