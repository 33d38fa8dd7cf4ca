''' <summary>
''' Drives the Modbus client of a shown main form from start to finish. Settings are picked in its
''' configuration dialog, which is answered by a timer armed before the blocking call, and are then
''' checked on the ActiveX control once a session starts. The other tests either open a script,
''' configure both clients and run it, then match the output box text, or run single steps through
''' RunStep and read the returned buffer.
''' </summary>
Public Class ModbusClientTests

    <Fact>
    Public Sub ConfigureOKStartsTheSessionWithTheChosenSettingsOnTheDevice()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            Dim modbus As CClientControllerModbus = mainForm.clientControllerModbus

            ' The answer is armed before ConfigureControllerData because that call shows the
            ' dialog modally and does not return until the timer presses OK.
            AnswerNextDialog(Sub(dialog)
                                 SelectInDialog(dialog, "modbusDialogBaudRateComboBox", "19200bps")
                                 SelectInDialog(dialog, "modbusDialogParityComboBox", "Even")
                                 SelectInDialog(dialog, "modbusDialogStopBitsComboBox", "2")
                             End Sub, True)
            modbus.ConfigureControllerData(mainForm.portList)

            ' The settings are checked after StartSession; the port was left as offered, so the
            ' first listed port is expected.
            Assert.Equal(TStartSessionResult.START_SESSION_RESULT_OK, modbus.StartSession())
            Assert.Equal(mainForm.portList.portDetails(0).portNumber, CInt(modbus.modbusActiveX.ComPort))
            Assert.Equal(19200, modbus.modbusActiveX.BaudRate)
            ' The dialog choice "Even" shows up as Parity 2 on the control.
            Assert.Equal(2S, modbus.modbusActiveX.Parity)
            Assert.Equal(2S, modbus.modbusActiveX.StopBits)
        End Using
    End Sub

    <Fact>
    Public Sub CoilCommandsWriteAndCompareMoreThanEightCoilsAndEightCoilsForEachByte()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            Assert.Equal(TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_OK, OpenScript(mainForm, WriteScript( _
                "Parameter Name;Test Step Type;HART Command;HART Index;HART Data;HART Data Descriptor;Modbus Command;Modbus Register;Modbus Data;Modbus Data Descriptor", _
                "Coils;Write;160;;1,1,0,1,1,1,1,1,1,1;TUSIGN8,10;15;50;1,1,0,1,1,1,1,1,1,1;TCOIL,10", _
                "Coils;Compare Predefined;160;;1,1,0,1,1,1,1,1,1,1;TUSIGN8,10;1;50;1,1,0,1,1,1,1,1,1,1;TCOIL,10", _
                "Bytes;Write;170;;5,3;TUSIGN8,2;15;30;5,3;TUSIGN8,2", _
                "Bytes;Compare Predefined;170;;5,3;TUSIGN8,2;1;30;5,3;TUSIGN8,2", _
                "Mixed;Write;180;;7,1,0,1;TUSIGN16,1,TUSIGN8,3;16;300;7,1,0,1;TUSIGN16,1,TCOIL,3")))
            ConfigureBothClients(mainForm)
            RunTest(mainForm)

            Dim output As String = OutputText(mainForm)
            ' The Bytes write packs two TUSIGN8 values into coils, eight per byte, so 2 x 8 = 16
            ' coils starting from register 30.
            Assert.Contains("Modbus sending command 15 - writing 16 coils starting from index 30", output)
            ' Index 1 is the second byte of the Bytes line, value 3.
            Assert.Contains("(1) Modbus wrote type TUSIGN8 with value = 3", output)
            ' Coils after a register value leave that value as it was written.
            Assert.Contains("(0) Modbus wrote type TUSIGN16 with value = 7" & vbLf & "(1) Modbus wrote type TCOIL with value = 1" & vbLf & _
                            "(2) Modbus wrote type TCOIL with value = 0" & vbLf & "(3) Modbus wrote type TCOIL with value = 1", output)
            Assert.Equal(24, Text.RegularExpressions.Regex.Matches(output, "Compare Predefined OK").Count)
            Assert.DoesNotContain("failed", output)
        End Using
    End Sub

    <Fact>
    Public Sub ReversedWordOrderWritesAndReadsFloatAndUnsigned32Unchanged()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            Dim modbus As CClientControllerModbus = mainForm.clientControllerModbus
            Dim messageBuffer As CTestCoordinatorMessageBuffer

            ' Only Modbus columns are used; the four empty trailing columns keep the ten-column
            ' shape of the other scripts.
            OpenScript(mainForm, WriteScript("Parameter Name;Test Step Type;Modbus Command;Modbus Register;Modbus Data;Modbus Data Descriptor;;;;", _
                "Flow;Write;16;10;7.5,67896;TFLOAT,1,TUSIGN32,1;;;;", _
                "Flow;Read;3;10;;TFLOAT,1,TUSIGN32,1;;;;"))
            ' "IEEE Reversed" is the only setting changed, and the rest stay at the dialog
            ' defaults.
            AnswerNextDialog(Sub(dialog) SelectInDialog(dialog, "modbusDialogWordOrderComboBox", "IEEE Reversed"), True)
            modbus.ConfigureControllerData(mainForm.portList)
            modbus.StartSession()

            For testLineIndex As Integer = 0 To 1
                messageBuffer = RunStep(mainForm, modbus, testLineIndex)
                ' Values are taken in descriptor order, float first, from the start of the buffer
                ' that RunStep rewound.
                Assert.Equal(7.5F, messageBuffer.GetSingleFromMessageBuffer())
                Assert.Equal(67896UI, messageBuffer.Get32BitFromMessageBuffer())
            Next testLineIndex
            ' Reversed order puts the low word of 0x00010938 first.
            Assert.Equal(New Byte() {&H38, &H9, &H1, &H0}, Enumerable.Range(4, 4).Select(Function(i) modbus.modbusActiveX.MessageBuffer(i)).ToArray())
            ' A TFLOAT and a TUSIGN32 each take two registers, making 4.
            Assert.Contains("Modbus sending command 3 - reading 4 registers starting from index 10", OutputText(mainForm))
        End Using
    End Sub

End Class
