''' <summary>
''' Request kinds for an output text box: clear, add a message, or transfer content.
''' </summary>
Public Enum TOutputTextBoxRequestType
    OUTPUT_TEXT_BOX_TYPE_REQUEST_CLEAR = 0
    OUTPUT_TEXT_BOX_TYPE_ADD_MESSAGE
    OUTPUT_TEXT_BOX_TYPE_TRANSFER_CONTENT
End Enum
