''' <summary>
''' Settings and session state for one Profibus connection.
''' </summary>
Public Class CClientControllerProfibusData
    ''' <summary>
    ''' The rate of each TClientControllerProfibusBaudRateSettings member, at its position.
    ''' </summary>
    Public Shared ReadOnly profibusBaudRates() As Integer = {9600, 19200, 93750, 187500}

    Public profibusComPort As Integer = 0
    Public profibusBaudRate As TClientControllerProfibusBaudRateSettings = TClientControllerProfibusBaudRateSettings.PROFIBUS_BAUD_RATE_SETTINGS_9600
    ''' <summary>
    ''' Stays False until configured, so StartSession reports NOT_CONFIGURED before that.
    ''' </summary>
    Public dataConfigured As Boolean = False
    Public sessionStarted As Boolean = False
End Class
