' Declares three result codes: success, out of range, and invalid data.
Option Strict On
Option Explicit On
Public Enum TStringFunctionsResult
    ''' <summary>
    ''' Members are unnumbered, so this one is 0 and is the enum's default value.
    ''' </summary>
    STRING_FUNCTIONS_RESULT_OK
    STRING_FUNCTIONS_RESULT_OUT_OF_RANGE
    STRING_FUNCTIONS_RESULT_INVALID_DATA
End Enum
