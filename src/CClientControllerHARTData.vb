''' <summary>
''' Holds one HART controller's COM port, address, configured flag and session-started flag, which
''' the controller checks before opening or closing a session. The constructor zeroes all four, and
''' CopyDetails copies them from another instance. GetStoredData makes sure a HART registry key
''' exists, then reads the COM port from its stored value when present, or creates it otherwise.
''' </summary>
Public Class CClientControllerHARTData
    Public hARTComPort As Integer
    Public hARTAddress As Integer
    Public dataConfigured As Boolean
    Public sessionStarted As Boolean

    Public Sub CopyDetails(ByRef sourceClientControllerHARTData As CClientControllerHARTData)
        dataConfigured = sourceClientControllerHARTData.dataConfigured
        hARTAddress = sourceClientControllerHARTData.hARTAddress
        hARTComPort = sourceClientControllerHARTData.hARTComPort
        sessionStarted = sourceClientControllerHARTData.sessionStarted
    End Sub

    Public Sub GetStoredData(ByRef portList As CPortList)
        Dim registry As CHvPvMRegistry

        registry = New CHvPvMRegistry()
        If Not registry.KeyExists("HART") Then
            Call registry.CreateRegistryKey("HART")
        End If

        ' A missing value is created. An existing value is read as the stored COM port.
        If registry.ValueExists("HART\Com Port") = False Then
            Call registry.CreateRegistryKey("HART\Com Port")
        Else
            hARTComPort = registry.ReadNumericValueKey("HART\Com Port")
        End If

    End Sub

    Public Sub New()
        MyBase.New()
        hARTComPort = 0
        hARTAddress = 0
        dataConfigured = False
        sessionStarted = False
    End Sub

End Class
