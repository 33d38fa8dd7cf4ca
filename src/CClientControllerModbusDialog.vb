''' <summary>
''' Modal dialog for the Modbus settings. It edits a copy of the controller's data; OK copies the
''' choices back with the data configured and takes the port from the port list, Cancel changes
''' nothing.
''' </summary>
Public Class CClientControllerModbusDialog

    ''' <summary>
    ''' The data object the controller holds. It is written only once, by CopyDetails at the end of
    ''' OK, and GetControlSummary reads the COM port back from it.
    ''' </summary>
    Private clientControllerModbusData As CClientControllerModbusData
    ''' <summary>
    ''' A private working copy made with the dialog. The combo boxes start from its values, and OK
    ''' fills it before copying it back.
    ''' </summary>
    Private dialogModbusData As New CClientControllerModbusData
    Private portList As CPortList
    Private comPortComboBox As CComPortComboBox
    Private baudRateComboBox As CClientControllerModbusBaudRateComboBox
    Private parityComboBox As CClientControllerModbusParityComboBox
    Private stopBitsComboBox As CClientControllerModbusStopBitsComboBox
    Private wordOrderComboBox As CClientControllerModbusWordOrderComboBox
    Private addressComboBox As CClientControllerModbusAddressComboBox

    Public Sub New(ByRef clientControllerModbusData As CClientControllerModbusData, ByRef portList As CPortList)

        InitializeComponent()
        Me.clientControllerModbusData = clientControllerModbusData
        Me.portList = portList
        ' The copy is taken before any combo box is set, so each box opens at the stored setting
        ' rather than at a new object's defaults.
        dialogModbusData.CopyDetails(clientControllerModbusData)

        ' Each combo wrapper is filled first and then given its stored value. All six settings
        ' follow this order.
        comPortComboBox = New CComPortComboBox(modbusDialogComPortComboBox)
        comPortComboBox.PopulateComboBox(portList)
        comPortComboBox.SetIndexForComboValue(dialogModbusData.modbusComPortSetting)
        baudRateComboBox = New CClientControllerModbusBaudRateComboBox(modbusDialogBaudRateComboBox)
        baudRateComboBox.PopulateComboBox()
        baudRateComboBox.SetIndexForComboValue(dialogModbusData.modbusBaudRateSetting)
        parityComboBox = New CClientControllerModbusParityComboBox(modbusDialogParityComboBox)
        parityComboBox.PopulateComboBox()
        parityComboBox.SetIndexForComboValue(dialogModbusData.modbusParitySetting)
        stopBitsComboBox = New CClientControllerModbusStopBitsComboBox(modbusDialogStopBitsComboBox)
        stopBitsComboBox.PopulateComboBox()
        stopBitsComboBox.SetIndexForComboValue(dialogModbusData.stopBits)
        wordOrderComboBox = New CClientControllerModbusWordOrderComboBox(modbusDialogWordOrderComboBox)
        wordOrderComboBox.PopulateComboBox()
        wordOrderComboBox.SetIndexForComboValue(dialogModbusData.wordOrdering)
        addressComboBox = New CClientControllerModbusAddressComboBox(modbusDialogAddressComboBox)
        addressComboBox.PopulateComboBox()
        addressComboBox.SetIndexForComboValue(dialogModbusData.modbusDeviceAddress)

    End Sub

    Private Sub OnModbusDialogOKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles modbusDialogOKButton.Click

        ' All six choices go into the working copy first and dataConfigured is set there, so the
        ' controller's object gets every setting and the flag in one CopyDetails call.
        dialogModbusData.modbusComPortSetting = comPortComboBox.GetValueForComboIndex()
        dialogModbusData.modbusBaudRateSetting = baudRateComboBox.GetValueForComboIndex()
        dialogModbusData.modbusParitySetting = parityComboBox.GetValueForComboIndex()
        dialogModbusData.stopBits = stopBitsComboBox.GetValueForComboIndex()
        dialogModbusData.wordOrdering = wordOrderComboBox.GetValueForComboIndex()
        dialogModbusData.modbusDeviceAddress = addressComboBox.GetValueForComboIndex()
        dialogModbusData.dataConfigured = True
        clientControllerModbusData.CopyDetails(dialogModbusData)
        ' Only the newly chosen port is marked taken. A port stored earlier is not released here.
        portList.PortTaken(dialogModbusData.modbusComPortSetting)

    End Sub

    ''' <summary>
    ''' One line per setting. After Cancel the lines are left as they were, so they still describe
    ''' the stored settings.
    ''' </summary>
    Public Sub GetControlSummary(ByRef lines() As String)

        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            ' The COM port comes from the stored data. The other lines use the combo boxes'
            ' displayed text, which after OK still shows the chosen entries.
            lines = New String() {"COM port: COM" & clientControllerModbusData.modbusComPortSetting.ToString, _
                                  "Baud rate: " & modbusDialogBaudRateComboBox.Text, _
                                  "Parity: " & modbusDialogParityComboBox.Text, _
                                  "Stop bits: " & modbusDialogStopBitsComboBox.Text, _
                                  "Word order: " & modbusDialogWordOrderComboBox.Text, _
                                  "Device address: " & modbusDialogAddressComboBox.Text}
        End If

    End Sub

End Class
