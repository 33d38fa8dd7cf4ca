''' <summary>
''' Checks the HART client controller, each test on a main form of its own: configuration through a
''' dialog answered in advance, a write and read round trip, and refusal of bad command and index
''' columns when a script is opened. AnswerNextDialog is set before each ConfigureControllerData
''' call, and StartSession follows configuration before any step runs. The AxHartX control keeps
''' each command's written request bytes and answers a shorter request that matches their start with
''' those bytes, which lets a read step return what a write step sent.
''' </summary>
Public Class HARTClientTests

    ''' <summary>
    ''' Four empty columns after the HART block leave the second protocol's block unnamed, so these
    ''' scripts test HART alone.
    ''' </summary>
    Private Const HART_ONLY_HEADER As String = "Parameter Name;Test Step Type;HART Command;HART Index;HART Data;HART Data Descriptor;;;;"

    <Fact>
    Public Sub ConfigureCancelLeavesTheClientUnconfiguredAndOKStoresPortAndAddress()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            Dim hart As CClientControllerHART = mainForm.clientControllerHART
            Dim configLines() As String = Nothing

            ' Answered False, the dialog leaves StartSession reporting NOT_CONFIGURED; answered
            ' True with address 3 below, the session starts.
            AnswerNextDialog(Sub(dialog) SelectInDialog(dialog, "hARTDialogAddressComboBox", "3"), False)
            hart.ConfigureControllerData(mainForm.portList)
            Assert.Equal(TStartSessionResult.START_SESSION_RESULT_NOT_CONFIGURED, hart.StartSession())

            AnswerNextDialog(Sub(dialog) SelectInDialog(dialog, "hARTDialogAddressComboBox", "3"), True)
            hart.ConfigureControllerData(mainForm.portList)
            Assert.Equal(TStartSessionResult.START_SESSION_RESULT_OK, hart.StartSession())
            ' cAddrMode receives the address chosen in the dialog, and cComPort receives the
            ' portNumber of the first listed port, the digits that end its name.
            Assert.Equal(3, hart.hartActiveX.cAddrMode)
            Assert.Equal(mainForm.portList.portDetails(0).portNumber, hart.hartActiveX.cComPort)
            hart.GetConfigDetails(configLines)
            Assert.Equal(New String() {"COM port: COM" & hart.hartActiveX.cComPort.ToString, "HART address: 3"}, configLines)
        End Using
    End Sub

    <Fact>
    Public Sub WriteThenReadPutsTheValuesInTheCoordinatorsBufferWithAndWithoutAnIndex()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            Dim hart As CClientControllerHART = mainForm.clientControllerHART
            Dim messageBuffer As CTestCoordinatorMessageBuffer

            OpenScript(mainForm, WriteScript(HART_ONLY_HEADER, _
                "Indexed;Write;130;4;4660,2.5;TUSIGN16,1,TFLOAT,1;;;;", _
                "Indexed;Read;130;4;;TUSIGN16,1,TFLOAT,1;;;;", _
                "Plain;Write;131;;4660,2.5;TUSIGN16,1,TFLOAT,1;;;;", _
                "Plain;Read;131;;;TUSIGN16,1,TFLOAT,1;;;;"))
            AnswerNextDialog(Sub(dialog) Return, True)
            hart.ConfigureControllerData(mainForm.portList)
            hart.StartSession()

            For testLineIndex As Integer = 0 To 3
                messageBuffer = RunStep(mainForm, hart, testLineIndex)
                ' 4660 is &H1234 and 2.5 as an IEEE single is &H40200000, so a request holding
                ' them most significant byte first begins &H12, &H34, &H40, as checked below.
                Assert.Equal(4660US, messageBuffer.Get16BitFromMessageBuffer())
                Assert.Equal(2.5F, messageBuffer.GetSingleFromMessageBuffer())
            Next testLineIndex
            ' The device gets each value most significant byte first.
            Assert.Equal(&H12, hart.hartActiveX.xReqData(0))
            Assert.Equal(&H34, hart.hartActiveX.xReqData(1))
            Assert.Equal(&H40, hart.hartActiveX.xReqData(2))
            Assert.Contains("HART sending command 130 and index 4", OutputText(mainForm))
        End Using
    End Sub

    <Fact>
    Public Sub OpenRefusesACommandOrIndexThatIsNotANumberFrom0To255()
        Using mainForm As Global.HvPvM.HvPvM = OpenMainForm()
            Assert.Equal(TInputCSVParserResult.INPUT_CSV_PARSER_RESULT_MISSING_DATA, OpenScript(mainForm, WriteScript(HART_ONLY_HEADER, _
                "Set point;Write;abc;;12;TUSIGN8,1;;;;", _
                "Set point;Read;300;x;;TUSIGN8,1;;;;", _
                "Set point;Read;3;;;TUSIGN8,1;;;;")))

            Assert.EndsWith("HART test line 2 HART Command column contains invalid data." & vbLf & _
                            "HART test line 3 HART Command column contains an invalid value." & vbLf & _
                            "HART test line 3 HART Index column contains invalid data." & vbLf, OutputText(mainForm))
            Assert.Equal(Color.Red, LineColour(mainForm, "HART test line 2"))
            Assert.False(mainForm.ConfigureToolStripMenuItem.Enabled)
        End Using
    End Sub

End Class
