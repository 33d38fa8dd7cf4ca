''' <summary>
''' Holds one parsed file. Each array grows by one slot per Add, and the matching count, not the
''' array length, gives the number of entries.
''' </summary>
Public Class CInputCSVFile
    Public inputCSVFileHeaderLine As CInputCSVFileHeaderLine
    Public inputCSVFileCommentLines() As CInputCSVFileCommentLine
    Public inputCSVFileTestLines() As CInputCSVFileTestLine
    Public inputCSVFileLineTypes() As TInputCSVFileLineType

    Public inputCSVFileLineCount As Integer
    Public inputCSVFileCommentLineCount As Integer
    Public inputCSVFileTestLineCount As Integer

    Public Sub AddLineType(ByVal inputCSVFileLineType As TInputCSVFileLineType)
        ' ReDim Preserve to the current count gives count + 1 slots. For example, count 3 gives
        ' indices 0 to 3, and the new entry goes at 3.
        ReDim Preserve inputCSVFileLineTypes(inputCSVFileLineCount)

        inputCSVFileLineTypes(inputCSVFileLineCount) = inputCSVFileLineType

        inputCSVFileLineCount = inputCSVFileLineCount + 1
    End Sub
    Public Function AddHeaderLine(ByRef inputCSVFileLine As CInputCSVFileLine, ByRef outputControlArray As COutputControlArray, ByRef clientControllerList As CClientControllerList) As Boolean
        AddHeaderLine = inputCSVFileHeaderLine.AddInputCSVFileHeaderLine(inputCSVFileLine, outputControlArray, clientControllerList)
    End Function
    Public Sub AddCommentLine(ByRef inputCSVFileLine As CInputCSVFileLine, ByVal inputCSVFileLineNumber As Integer)
        ReDim Preserve inputCSVFileCommentLines(inputCSVFileCommentLineCount)

        inputCSVFileCommentLines(inputCSVFileCommentLineCount) = New CInputCSVFileCommentLine
        inputCSVFileCommentLines(inputCSVFileCommentLineCount).AddInputCSVFileCommentLine(inputCSVFileLine, inputCSVFileLineNumber)
        inputCSVFileCommentLineCount = inputCSVFileCommentLineCount + 1
    End Sub
    ''' <summary>
    ''' The header parameter shadows the field of the same name, so the header passed in is used,
    ''' not this object's own.
    ''' </summary>
    Public Function AddTestLine(ByRef inputCSVFileLine As CInputCSVFileLine, ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, ByRef outputControlArray As COutputControlArray, ByVal inputCSVFileLineNumber As Integer) As Boolean
        ReDim Preserve inputCSVFileTestLines(inputCSVFileTestLineCount)

        inputCSVFileTestLines(inputCSVFileTestLineCount) = New CInputCSVFileTestLine
        AddTestLine = inputCSVFileTestLines(inputCSVFileTestLineCount).AddInputCSVFileTestLine(inputCSVFileLine, inputCSVFileHeaderLine, inputCSVFileLineNumber, outputControlArray)
        ' The slot is kept and counted even when the check returned False.
        inputCSVFileTestLineCount = inputCSVFileTestLineCount + 1
    End Function
    Public Sub RemoveAll()
        inputCSVFileHeaderLine = New CInputCSVFileHeaderLine

        ' This leaves one empty slot in each array while the counts are zero.
        ReDim inputCSVFileCommentLines(0)
        ReDim inputCSVFileTestLines(0)
        ReDim inputCSVFileLineTypes(0)
        inputCSVFileLineCount = 0
        inputCSVFileCommentLineCount = 0
        inputCSVFileTestLineCount = 0
    End Sub
    Public Sub New()
        inputCSVFileHeaderLine = New CInputCSVFileHeaderLine

        ' RemoveAll sets up the arrays and counts, so a new instance matches a cleared one.
        RemoveAll()
    End Sub
End Class
