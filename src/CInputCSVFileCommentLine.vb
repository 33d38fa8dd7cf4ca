''' <summary>
''' Only column 0 of the line is kept as the comment text; the other columns are dropped.
''' </summary>
Public Class CInputCSVFileCommentLine
    Public inputCSVFileCommentLine As String
    Public inputCSVFileCommentLineSourceLine As Integer

    Public Sub AddInputCSVFileCommentLine(ByRef inputCSVFileLine As CInputCSVFileLine, ByVal inputCSVFileLineNumber As Integer)
        'Add an input CSV file comment line; 1st column of inputCSVFileLine = comment
        inputCSVFileCommentLine = inputCSVFileLine.inputCSVFileColumns(0)
        inputCSVFileCommentLineSourceLine = inputCSVFileLineNumber
    End Sub
End Class
