''' <summary>
''' The serial ports of this computer, each offered to the Configure dialogs until one of them takes
''' it with OK. The number that ends a port's name is its portNumber, so COM3 gives 3 and /dev/ttyS0
''' gives 0.
''' </summary>
Public Class CPortList
    Public portDetailsCount As Integer
    Public portDetails() As CPortDetails

    Public Class CPortDetails
        Public portNumber As Integer
        Public portAvailable As Boolean
    End Class

    ''' <summary>
    ''' A port taken by one client's dialog is no longer listed by the other's.
    ''' </summary>
    Public Sub PortTaken(ByVal portNumber As Integer)
        SetPortAvailable(portNumber, False)
    End Sub

    Public Sub PortReleased(ByVal portNumber As Integer)
        SetPortAvailable(portNumber, True)
    End Sub

    Private Sub SetPortAvailable(ByVal portNumber As Integer, ByVal portAvailable As Boolean)
        Dim i As Integer

        For i = 0 To portDetailsCount - 1
            If portDetails(i).portNumber = portNumber Then
                portDetails(i).portAvailable = portAvailable
            End If
        Next i
    End Sub

    Public Sub New()
        Dim portNames() As String = IO.Ports.SerialPort.GetPortNames()
        Dim digitsStart As Integer

        portDetailsCount = portNames.Length
        ReDim portDetails(portDetailsCount)
        For i As Integer = 0 To portDetailsCount - 1
            digitsStart = portNames(i).Length
            Do While digitsStart > 0 AndAlso Char.IsDigit(portNames(i).Chars(digitsStart - 1))
                digitsStart = digitsStart - 1
            Loop
            portDetails(i) = New CPortDetails
            portDetails(i).portNumber = CInt(Val(portNames(i).Substring(digitsStart)))
            portDetails(i).portAvailable = True
        Next i
    End Sub

End Class
