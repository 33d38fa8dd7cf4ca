''' <summary>
''' Declares what every client controller must offer: an identity through a name and a
''' TClientControllerId, a session lifecycle of configuring port data, starting and stopping, and
''' the handling of test input. That handling runs from claiming test types and checking unique test
''' data to processing one CSV test step, whose error text comes back through the ByRef errorText.
''' </summary>
Public Interface CClientController
    Property clientName() As String
    Property clientControllerId() As TClientControllerId

    Function ConfigureControllerData(ByRef portList As CPortList) As Boolean
    Function StartSession() As TStartSessionResult
    Function StopSession(ByRef portList As CPortList) As TStopSessionResult
    Function ProcessTestStep(ByRef inputCSVFileLine As CInputCSVFileTestLine, ByRef dataDescriptor As CDataDescriptor, _
                         ByRef dataField As CDataField, ByRef messageBuffer As CTestCoordinatorMessageBuffer, _
                         ByRef outputControlArray As COutputControlArray, ByRef errorText As String) As TTestStepResult
    Function IsOwnedTestType(ByRef testDetails() As String) As Boolean
    Function CheckUniqueTestData(ByRef inputCSVFile As CInputCSVFile, ByRef outputControlArray As COutputControlArray) As Boolean
    Function GetConfigDetails(ByRef configLineList() As String) As Boolean

End Interface
