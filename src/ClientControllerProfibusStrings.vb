''' <summary>
''' Holds fixed string constants: four labels numbered 0 to 3 and the client name Profibus.
''' </summary>
Friend Module ClientControllerProfibusStrings
    Public Const CLIENT_CONTROLLER_PROFIBUS_COLUMN_0 As String = "Profibus Slot"
    Public Const CLIENT_CONTROLLER_PROFIBUS_COLUMN_1 As String = "Profibus Index"
    Public Const CLIENT_CONTROLLER_PROFIBUS_COLUMN_2 As String = "Profibus Data"
    Public Const CLIENT_CONTROLLER_PROFIBUS_COLUMN_3 As String = "Profibus Data Descriptor"
    ''' <summary>
    ''' This name has no trailing space, so a suffix appended to it must supply its own separator.
    ''' </summary>
    Public Const CLIENT_CONTROLLER_PROFIBUS_CLIENT_NAME As String = "Profibus"
End Module
