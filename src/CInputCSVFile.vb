''' <summary>
''' Holds one parsed input CSV file: a header line object plus growable arrays of comment lines,
''' test lines and a per-line type record, each paired with a count of filled slots. Every Add
''' method grows its array with ReDim Preserve to the current count, fills that new slot, then
''' increments the count, so a count always equals the number of filled slots. Header checks are
''' delegated to CInputCSVFileHeaderLine, and each test line is built by CInputCSVFileTestLine with
''' a header line supplied by the caller. CheckUniqueProtocolColumn walks the stored test lines, so
''' it is only meaningful after they have been added. RemoveAll returns everything to the empty
''' state and is also run by the constructor.
''' </summary>
Public Class CInputCSVFile
    Public inputCSVFileHeaderLine As CInputCSVFileHeaderLine
    Public inputCSVFileCommentLines() As CInputCSVFileCommentLine
    Public inputCSVFileTestLines() As CInputCSVFileTestLine
    ''' <summary>
    ''' One entry per AddLineType call, in call order; inputCSVFileLineCount counts these entries,
    ''' not the comment or test lines.
    ''' </summary>
    Public inputCSVFileLineTypes() As TInputCSVFileLineType

    Public inputCSVFileLineCount As Integer
    Public inputCSVFileCommentLineCount As Integer
    Public inputCSVFileTestLineCount As Integer

    Public Sub AddLineType(ByVal inputCSVFileLineType As TInputCSVFileLineType)
        ' Upper bound equal to the count gives count + 1 elements, so the new slot is index count;
        ' e.g. count 3 gives elements 0 to 3, index 3 is written, and the count becomes 4.
        ReDim Preserve inputCSVFileLineTypes(inputCSVFileLineCount)

        inputCSVFileLineTypes(inputCSVFileLineCount) = inputCSVFileLineType

        inputCSVFileLineCount = inputCSVFileLineCount + 1
    End Sub
    Public Function AddHeaderLine(ByRef inputCSVFileLine As CInputCSVFileLine, ByRef outputControlArray As COutputControlArray, ByRef clientControllerList As CClientControllerList) As Boolean
        ' Passes the header object's result straight back; after RemoveAll this is a fresh header
        ' object whose client count starts at 0.
        AddHeaderLine = inputCSVFileHeaderLine.AddInputCSVFileHeaderLine(inputCSVFileLine, outputControlArray, clientControllerList)
    End Function
    Public Sub AddCommentLine(ByRef inputCSVFileLine As CInputCSVFileLine, ByVal inputCSVFileLineNumber As Integer)
        ReDim Preserve inputCSVFileCommentLines(inputCSVFileCommentLineCount)

        inputCSVFileCommentLines(inputCSVFileCommentLineCount) = New CInputCSVFileCommentLine
        inputCSVFileCommentLines(inputCSVFileCommentLineCount).AddInputCSVFileCommentLine(inputCSVFileLine, inputCSVFileLineNumber)
        inputCSVFileCommentLineCount = inputCSVFileCommentLineCount + 1
    End Sub
    Public Function AddTestLine(ByRef inputCSVFileLine As CInputCSVFileLine, ByRef inputCSVFileHeaderLine As CInputCSVFileHeaderLine, ByRef outputControlArray As COutputControlArray, ByVal inputCSVFileLineNumber As Integer) As Boolean
        ReDim Preserve inputCSVFileTestLines(inputCSVFileTestLineCount)

        inputCSVFileTestLines(inputCSVFileTestLineCount) = New CInputCSVFileTestLine
        ' The slot is kept and the count incremented even when AddInputCSVFileTestLine returns
        ' False, so rejected lines stay in the array and are visited by CheckUniqueProtocolColumn.
        AddTestLine = inputCSVFileTestLines(inputCSVFileTestLineCount).AddInputCSVFileTestLine(inputCSVFileLine, inputCSVFileHeaderLine, inputCSVFileLineNumber, outputControlArray)
        inputCSVFileTestLineCount = inputCSVFileTestLineCount + 1
    End Function
    ''' <summary>
    ''' Checks one of a protocol's two unique columns on every test line where that protocol has a
    ''' data descriptor or data: a whole number from 0 to maxValue, or blank where canBeBlank. Each
    ''' fault adds one red line, worded like CInputCSVFileLine.CheckWholeNumberColumn's messages.
    ''' </summary>
    Public Function CheckUniqueProtocolColumn(ByVal clientControllerId As TClientControllerId, ByVal column As Integer, ByRef clientControllerName As String, ByRef clientControllerNameColumn As String, ByVal maxValue As Integer, ByVal canBeBlank As Boolean, ByRef outputControlArray As COutputControlArray) As Boolean
        Dim i As Integer
        Dim columnText As String
        Dim columnValue As Integer
        Dim faultText As String

        CheckUniqueProtocolColumn = True
        For i = 0 To inputCSVFileTestLineCount - 1
            With inputCSVFileTestLines(i)
                ' A protocol with neither descriptors nor data on this line is skipped, so its
                ' empty unique columns are not reported.
                If .inputCSVFileTestLineDataDescriptor(clientControllerId).dataDescriptorCount > 0 Or .inputCSVFileTestLineData(clientControllerId).dataFieldEntryCount > 0 Then
                    columnText = .inputCSVFileTestLineUniqueProtocolData(clientControllerId).inputCSVFileUniqueProtocolData(column)
                    faultText = ""
                    If columnText = "" Then
                        If Not canBeBlank Then faultText = " column contains no data."
                    ElseIf columnText.Contains(STRING_CONSTANTS_DECIMAL_POINT) Then
                        faultText = " column contains floating point data."
                    ElseIf Not Integer.TryParse(columnText, columnValue) Then
                        faultText = " column contains invalid data."
                    ElseIf columnValue < 0 Or columnValue > maxValue Then
                        faultText = " column contains an invalid value."
                    End If
                    If faultText <> "" Then
                        outputControlArray.outputTextBox.AddErrorMessage(clientControllerName & " test line " & .inputCSVFileTestLineSourceLineNumber.ToString & " " & clientControllerNameColumn & faultText)
                        ' The loop carries on after a fault, so every faulty line gets its own
                        ' message in a single pass.
                        CheckUniqueProtocolColumn = False
                    End If
                End If
            End With
        Next i
    End Function
    Public Sub RemoveAll()
        inputCSVFileHeaderLine = New CInputCSVFileHeaderLine

        ' ReDim (0) leaves one element holding Nothing; with the counts back at 0, the next Add
        ' reuses slot 0 through ReDim Preserve.
        ReDim inputCSVFileCommentLines(0)
        ReDim inputCSVFileTestLines(0)
        ReDim inputCSVFileLineTypes(0)
        inputCSVFileLineCount = 0
        inputCSVFileCommentLineCount = 0
        inputCSVFileTestLineCount = 0
    End Sub
    Public Sub New()
        inputCSVFileHeaderLine = New CInputCSVFileHeaderLine

        RemoveAll()
    End Sub
End Class
