''' <summary>
''' Holds one Modbus client's serial settings, device address, word order and session flags.
''' CopyDetails lets an editor work on a separate instance and then copy all eight fields back.
''' </summary>
Public Class CClientControllerModbusData

    Public Sub CopyDetails(ByRef sourceClientControllerModbusData As CClientControllerModbusData)

        dataConfigured = sourceClientControllerModbusData.dataConfigured
        modbusBaudRateSetting = sourceClientControllerModbusData.modbusBaudRateSetting
        modbusComPortSetting = sourceClientControllerModbusData.modbusComPortSetting
        modbusDeviceAddress = sourceClientControllerModbusData.modbusDeviceAddress
        modbusParitySetting = sourceClientControllerModbusData.modbusParitySetting
        sessionStarted = sourceClientControllerModbusData.sessionStarted
        stopBits = sourceClientControllerModbusData.stopBits
        wordOrdering = sourceClientControllerModbusData.wordOrdering

    End Sub

    Public Sub New()
    End Sub

    Public modbusDeviceAddress As Short = 0
    Public modbusComPortSetting As Integer = 0
    Public modbusBaudRateSetting As Integer = 0
    Public modbusParitySetting As Short = 0
    ''' <summary>
    ''' False by default, so StartSession reports not configured until a copy sets it.
    ''' </summary>
    Public dataConfigured As Boolean = False
    Public sessionStarted As Boolean = False
    Public wordOrdering As TClientControllerModbusWordOrderSettings = TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL
    Public stopBits As TClientControllerModbusStopBitsSettings = TClientControllerModbusStopBitsSettings.MODBUS_STOP_BIT_SETTINGS_ONE

End Class
