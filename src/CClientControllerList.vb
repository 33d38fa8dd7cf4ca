''' <summary>
''' Holds client controllers in an array whose first clientCount slots are in use;
''' AddClientController looks the name up through GetClientControllerByName and only appends when no
''' entry already has that clientName.
''' </summary>
Public Class CClientControllerList
    Public clientCount As Integer
    Public clientList() As CClientController

    Public Function GetClientControllerByName(ByRef clientControllerName As String, ByRef clientController As CClientController) As Boolean
        Dim found As Boolean
        Dim i As Integer

        i = 0
        found = False

        If clientCount > 0 Then
            Do While i < clientCount And Not found
                If clientList(i).clientName = clientControllerName Then
                    clientController = clientList(i)
                    found = True
                Else
                    i = i + 1
                End If
            Loop
        End If

        GetClientControllerByName = found

    End Function
    Public Function AddClientController(ByRef clientController As CClientController) As Boolean
        Dim clientInList As CClientController = Nothing
        ' A duplicate name leaves the list unchanged and the function returns its default, False.
        If Not GetClientControllerByName(clientController.clientName, clientInList) Then
            ' With clientCount at 2 the array grows to indices 0 to 2 and the new entry lands at
            ' index 2.
            ReDim Preserve clientList(clientCount)
            clientList(clientCount) = clientController
            clientCount = clientCount + 1
            AddClientController = True
        End If
    End Function
    Public Sub New()
        clientCount = 0
        ReDim clientList(0)
    End Sub


End Class
