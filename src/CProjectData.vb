''' <summary>
''' Holds the project path and file name, plus a testRunning flag that starts False.
''' </summary>
Public Class CProjectData
    Public projectPath As String = ""
    Public testRunning As Boolean = False
    Public projectFileName As String = ""
End Class
