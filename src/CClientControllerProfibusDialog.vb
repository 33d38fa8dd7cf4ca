''' <summary>
''' Modal dialog for the Profibus settings. OK stores the COM port and baud rate in the data object
''' that the controller holds and takes the port from the port list; Cancel changes nothing.
''' </summary>
Public Class CClientControllerProfibusDialog

    Private clientControllerProfibusData As CClientControllerProfibusData
    Private portList As CPortList
    Private comPortComboBox As CComPortComboBox

    Public Sub New(ByRef clientControllerProfibusData As CClientControllerProfibusData, ByRef portList As CPortList)

        InitializeComponent()
        Me.clientControllerProfibusData = clientControllerProfibusData
        Me.portList = portList

        comPortComboBox = New CComPortComboBox(profibusDialogComPortComboBox)
        comPortComboBox.PopulateComboBox(portList)
        comPortComboBox.SetIndexForComboValue(clientControllerProfibusData.profibusComPort)
        ' Each rate's position is its TClientControllerProfibusBaudRateSettings value.
        For Each baudRate As Integer In CClientControllerProfibusData.profibusBaudRates
            profibusDialogBaudRateComboBox.Items.Add(baudRate.ToString)
        Next
        profibusDialogBaudRateComboBox.SelectedIndex = clientControllerProfibusData.profibusBaudRate

    End Sub

    Private Sub OnProfibusDialogOKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles profibusDialogOKButton.Click

        clientControllerProfibusData.profibusComPort = comPortComboBox.GetValueForComboIndex()
        clientControllerProfibusData.profibusBaudRate = profibusDialogBaudRateComboBox.SelectedIndex
        clientControllerProfibusData.dataConfigured = True
        portList.PortTaken(clientControllerProfibusData.profibusComPort)

    End Sub

    ''' <summary>
    ''' After Cancel the lines are left as they were, so they still describe the stored settings.
    ''' </summary>
    Public Sub GetControlSummary(ByRef lines() As String)

        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            lines = New String() {"COM port: COM" & clientControllerProfibusData.profibusComPort.ToString, _
                                  "Baud rate: " & profibusDialogBaudRateComboBox.Text}
        End If

    End Sub

End Class
