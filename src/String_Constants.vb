''' <summary>
''' Collects shared text constants: the field and item separators, markers, a comment prefix, a
''' divider, the quote character, the decimal point and a substitution character.
''' </summary>
Module String_Constants

    Public Const STRING_CONSTANTS_SEPARATOR_CHARACTER As String = ";"
    ''' <summary>
    ''' The line-end characters are held as integer character codes, not as strings.
    ''' </summary>
    Public Const STRING_CONSTANTS_CARRIAGE_RETURN_CHARACTER As Integer = 13
    Public Const STRING_CONSTANTS_LINE_FEED_CHARACTER As Integer = 10

    Public Const STRING_CONSTANTS_ITEM_SEPARATOR_CHARACTER As String = ","

    Public Const STRING_CONSTANTS_ITEM_IGNORE As String = "*"
    Public Const STRING_CONSTANTS_ELLIPSIS As String = " . . . . ."

    Public Const STRING_CONSTANTS_START_LEFT As String = ">"
    Public Const STRING_CONSTANTS_START_RIGHT As String = "<"
    Public Const STRING_CONSTANTS_COMMENT As String = "//"
    Public Const STRING_CONSTANTS_DIVIDER As String = "="
    Public Const STRING_CONSTANTS_STRING_INDICATOR As String = """"

    'The Decimal Point
    Public Const STRING_CONSTANTS_DECIMAL_POINT As String = "."

    Public Const STRING_CONSTANTS_SUBSTITUTION_CHARACTER = "?"

    ''' <summary>
    ''' Start and end codes of the visible ASCII range, both meant as inclusive values.
    ''' </summary>
    Public Const STRING_CONSTANTS_ASCII_VISIBLE_CHARS_START As Integer = 32
    Public Const STRING_CONSTANTS_ASCII_VISIBLE_CHARS_END As Integer = 126

End Module
