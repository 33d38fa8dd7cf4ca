''' <summary>
''' Turns start- and stop-session result codes into exclamation message boxes. Each announcer maps a
''' result to a suffix constant and shows the client name followed by that suffix. Neither class
''' keeps state.
''' </summary>
Public Class CStartSessionAnnouncer
    ''' <summary>
    ''' Each suffix begins with a space because it is appended directly to the client name, so
    ''' "Profibus" becomes "Profibus COM port is in use."
    ''' </summary>
    Public Const START_SESSION_RESULT_PORT_IN_USE_STRING As String = " COM port is in use."
    Public Const START_SESSION_RESULT_NOT_CONFIGURED_STRING As String = " is not configured."
    Public Const START_SESSION_RESULT_NO_HARDWARE_RESPONSE_STRING As String = " is not responding."
    Public Const START_SESSION_RESULT_SESSION_ALREADY_STARTED_STRING As String = " session already started."
    ''' <summary>
    ''' clientName is only read and never assigned, so passing it by reference leaves the caller's
    ''' variable unchanged.
    ''' </summary>
    Public Sub Announce(ByVal startSessionResult As TStartSessionResult, ByRef clientName As String)
        ' Only the four listed results raise a box; any other value falls through with no message.
        Select Case startSessionResult
            Case TStartSessionResult.START_SESSION_RESULT_PORT_IN_USE
                MsgBox(clientName & START_SESSION_RESULT_PORT_IN_USE_STRING, MsgBoxStyle.Exclamation)
            Case TStartSessionResult.START_SESSION_RESULT_NOT_CONFIGURED
                MsgBox(clientName & START_SESSION_RESULT_NOT_CONFIGURED_STRING, MsgBoxStyle.Exclamation)
            Case TStartSessionResult.START_SESSION_RESULT_NO_HARDWARE_RESPONSE
                MsgBox(clientName & START_SESSION_RESULT_NO_HARDWARE_RESPONSE_STRING, MsgBoxStyle.Exclamation)
            Case TStartSessionResult.START_SESSION_RESULT_SESSION_ALREADY_STARTED
                MsgBox(clientName & START_SESSION_RESULT_SESSION_ALREADY_STARTED_STRING, MsgBoxStyle.Exclamation)
        End Select
    End Sub
End Class
Public Class CStopSessionAnnouncer
    Public Const STOP_SESSION_RESULT_COULD_NOT_STOP_HARDWARE_STRING As String = " hardware could not be stopped."
    Public Const STOP_SESSION_RESULT_SESSION_NOT_STARTED_STRING As String = " session not started."
    ''' <summary>
    ''' Follows the same pattern as the start announcer: two results show a box, and every other
    ''' value shows nothing.
    ''' </summary>
    Public Sub Announce(ByVal stopSessionResult As TStopSessionResult, ByRef clientName As String)
        Select Case stopSessionResult
            Case TStopSessionResult.STOP_SESSION_RESULT_COULD_NOT_STOP_HARDWARE
                MsgBox(clientName & STOP_SESSION_RESULT_COULD_NOT_STOP_HARDWARE_STRING, MsgBoxStyle.Exclamation)
            Case TStopSessionResult.STOP_SESSION_RESULT_SESSION_NOT_STARTED
                MsgBox(clientName & STOP_SESSION_RESULT_SESSION_NOT_STARTED_STRING, MsgBoxStyle.Exclamation)
        End Select
    End Sub
End Class
