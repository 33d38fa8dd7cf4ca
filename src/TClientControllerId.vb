''' <summary>
''' Numbers the two client controller slots from 0, with COUNT last.
''' </summary>
Public Enum TClientControllerId
    CLIENT_CONTROLLER_ID_1 = 0
    CLIENT_CONTROLLER_ID_2
    CLIENT_CONTROLLER_ID_COUNT
End Enum
