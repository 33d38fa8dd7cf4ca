''' <summary>
''' The ComClass attribute exposes the public members to COM under the three GUIDs below.
''' </summary>
<ComClass(ComClass1.ClassId, ComClass1.InterfaceId, ComClass1.EventsId)> _
Public Class ComClass1
#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "3884e85d-f93b-41a2-8daa-7a8a6d3873de"
    ''' <summary>
    ''' InterfaceId names the class interface, and EventsId names the events interface.
    ''' </summary>
    Public Const InterfaceId As String = "d8522179-e099-4406-8c06-807d2d30fe9f"
    Public Const EventsId As String = "f1dbf6a0-3569-46a4-a810-4216fbc8a648"
#End Region

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters. Otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.
    Public Sub New()
        MyBase.New()
    End Sub
End Class
