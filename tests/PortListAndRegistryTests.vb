''' <summary>
''' Checks two kinds of stored state: the port list shared by the client dialogs, and the HART port
''' kept under the current user's Software\HvPvM registry key. The port test configures HART first,
''' then opens the Modbus dialog only to read its port list and cancels it. The registry test
''' deletes the key before and after, so each run starts with nothing stored.
''' </summary>
Public Class PortListAndRegistryTests

    <Fact>
    Public Sub APortTakenByOneDialogIsNotOfferedByTheOtherUntilReleased()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            Dim offeredPorts As New List(Of String)
            ' The first listed port, named as the combo box shows it; the HART dialog, accepted
            ' with its defaults, takes it.
            Dim takenPort As String = "COM" & mainForm.portList.portDetails(0).portNumber.ToString
            Dim readModbusPorts As Action(Of Form) = Sub(dialog)
                                                         offeredPorts.Clear()
                                                         offeredPorts.AddRange(CType(dialog.Controls.Find("modbusDialogComPortComboBox", True)(0), ComboBox).Items.Cast(Of String))
                                                     End Sub

            AnswerNextDialog(Sub(dialog) Return, True)
            mainForm.clientControllerHART.ConfigureControllerData(mainForm.portList)
            ' Cancel is pressed once the offered ports have been read.
            AnswerNextDialog(readModbusPorts, False)
            mainForm.clientControllerModbus.ConfigureControllerData(mainForm.portList)
            Assert.DoesNotContain(takenPort, offeredPorts)

            ' Releasing the port puts it back on offer in the next dialog.
            mainForm.portList.PortReleased(mainForm.portList.portDetails(0).portNumber)
            AnswerNextDialog(readModbusPorts, False)
            mainForm.clientControllerModbus.ConfigureControllerData(mainForm.portList)
            Assert.Contains(takenPort, offeredPorts)
        End Using
    End Sub

    <Fact>
    Public Sub StoredHARTPortIsCreatedOnTheFirstCallAndFoundOnTheNext()
        Dim registry As New CHvPvMRegistry
        Dim hartData As New CClientControllerHARTData
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\HvPvM", False)
        Try
            hartData.GetStoredData(New CPortList)
            Assert.True(registry.KeyExists("HART"))
            Assert.True(registry.ValueExists("HART\Com Port"))
            ' The first call stores 0 when no value is found.
            Assert.Equal(0, registry.ReadNumericValueKey("HART\Com Port"))

            ' A value that is found is read, not created again.
            Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\HvPvM\HART\Com Port", True).SetValue("", 7)
            hartData.GetStoredData(New CPortList)
            Assert.Equal(7, registry.ReadNumericValueKey("HART\Com Port"))
            ' GetStoredData also copies the stored value into hARTComPort.
            Assert.Equal(7, hartData.hARTComPort)
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\HvPvM", False)
        End Try
    End Sub

End Class
