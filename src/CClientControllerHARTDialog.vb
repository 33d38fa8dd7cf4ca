''' <summary>
''' Modal dialog for the HART settings. OK stores the COM port and address in the data object that
''' the controller holds and takes the port from the port list; Cancel changes nothing.
''' </summary>
Public Class CClientControllerHARTDialog

    Private clientControllerHARTData As CClientControllerHARTData
    Private portList As CPortList
    Private comPortComboBox As CComPortComboBox
    Private addressComboBox As CClientControllerHARTAddressComboBox

    Public Sub New(ByRef clientControllerHARTData As CClientControllerHARTData, ByRef portList As CPortList)

        InitializeComponent()
        Me.clientControllerHARTData = clientControllerHARTData
        Me.portList = portList

        comPortComboBox = New CComPortComboBox(hARTDialogComPortComboBox)
        comPortComboBox.PopulateComboBox(portList)
        comPortComboBox.SetIndexForComboValue(clientControllerHARTData.hARTComPort)
        addressComboBox = New CClientControllerHARTAddressComboBox(hARTDialogAddressComboBox)
        addressComboBox.PopulateComboBox()
        addressComboBox.SetIndexForComboValue(clientControllerHARTData.hARTAddress)

    End Sub

    Private Sub OnHARTDialogOKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hARTDialogOKButton.Click

        clientControllerHARTData.hARTComPort = comPortComboBox.GetValueForComboIndex()
        clientControllerHARTData.hARTAddress = addressComboBox.GetValueForComboIndex()
        clientControllerHARTData.dataConfigured = True
        portList.PortTaken(clientControllerHARTData.hARTComPort)

    End Sub

    ''' <summary>
    ''' After Cancel the lines are left as they were, so they still describe the stored settings.
    ''' </summary>
    Public Sub GetControlSummary(ByRef lines() As String)

        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            lines = New String() {"COM port: COM" & clientControllerHARTData.hARTComPort.ToString, _
                                  "HART address: " & clientControllerHARTData.hARTAddress.ToString}
        End If

    End Sub

End Class
