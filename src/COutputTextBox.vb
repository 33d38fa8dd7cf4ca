''' <summary>
''' Writes coloured log lines into a RichTextBox and can save its RTF through the CSV output parser.
''' The wrappers StoreContentToFile, AddLineToOutputTextBox, ClearOutputTextBox and
''' GetContentFromTextBox check InvokeRequired. When it is set, they marshal the work onto the box's
''' thread with Invoke. outputTextBoxIndex is the shared insertion point: AddLine writes at it and
''' then moves it to the end of the text, and Clear resets it to 0. The message helpers build on
''' AddLineToOutputTextBox, choosing a colour per kind of message and adding blank or separator
''' lines.
''' </summary>
Public Class COutputTextBox

    Private outputTextBox As RichTextBox
    Private outputTextBoxIndex As Integer
    Private lastErrorMessage As String

    ''' <summary>
    ''' These delegate types match the private workers, so Invoke can call them on the box's own
    ''' thread.
    ''' </summary>
    Private Delegate Sub DelegatedClear()
    Private Delegate Sub DelegatedAddLine(ByRef inText As String, ByVal textColour As System.Drawing.Color)
    Private Delegate Sub DelegatedStoreContent(ByVal filePath As String, ByVal fileName As String)
    Private Delegate Sub DelegatedGetContent(ByRef outContent As String)

    Public Sub StoreContentToFile(ByVal filePath As String, ByVal fileName As String)
        If outputTextBox.InvokeRequired Then
            Dim storeContentDelegate As New DelegatedStoreContent(AddressOf StoreContent)
            ' Invoke is synchronous, so the file has been written before this call returns.
            outputTextBox.Invoke(storeContentDelegate, New Object() {filePath, fileName})

        Else
            StoreContent(filePath, fileName)

        End If
    End Sub
    Public Sub StoreContent(ByVal filePath As String, ByVal fileName As String)
        Dim parser As COutputCSVParser
        Dim parserResult As TOutputCSVParserResult
        Dim parserAnnouncer As COutputCSVParserAnnouncer
        Dim content As String
        Dim projectData As CProjectData

        parser = New COutputCSVParser
        parserAnnouncer = New COutputCSVParserAnnouncer
        projectData = New CProjectData

        projectData.projectFileName = fileName
        projectData.projectPath = filePath

        ' The open result is handed to the announcer; the close below runs only if the parser
        ' reports the file as open.
        parserResult = parser.OpenOutputCSVFile(projectData)
        parserAnnouncer.Announce(parserResult)

        ' The RTF markup is saved, so colours are kept along with the text.
        content = outputTextBox.Rtf
        parser.WriteContent(content)

        If parser.outputCSVFileOpen Then
            parserAnnouncer.Announce(parser.CloseOutputCSVFile)
        End If

    End Sub

    Public Sub Clear()
        outputTextBox.Clear()
        ' Resetting the index makes the next AddLine write from position 0 of the emptied box.
        outputTextBoxIndex = 0
    End Sub
    Public Sub AddLineToOutputTextBox(ByRef inText As String, ByVal textColour As System.Drawing.Color)
        If outputTextBox.InvokeRequired Then
            Dim addLineDelegate As New DelegatedAddLine(AddressOf AddLine)
            outputTextBox.Invoke(addLineDelegate, New Object() {inText, textColour})
        Else
            AddLine(inText, textColour)
        End If
    End Sub

    Public Sub ClearOutputTextBox()
        If outputTextBox.InvokeRequired Then
            Dim clearDelegate As New DelegatedClear(AddressOf Clear)
            outputTextBox.Invoke(clearDelegate)
        Else
            Clear()
        End If
    End Sub

    Public Sub GetContentFromTextBox(ByRef outText As String)
        If outputTextBox.InvokeRequired Then
            Dim getContentDelegate As New DelegatedGetContent(AddressOf GetContent)
            ' Invoke writes the by-reference result back into the argument array.
            Dim getContentArguments() As Object = New Object() {outText}
            outputTextBox.Invoke(getContentDelegate, getContentArguments)
            outText = CStr(getContentArguments(0))
        Else
            GetContent(outText)
        End If
    End Sub

    ''' <summary>
    ''' Inserts the text plus CR LF at outputTextBoxIndex, then selects exactly the inserted
    ''' characters to colour them, so earlier lines keep their own colours.
    ''' </summary>
    Private Sub AddLine(ByRef inText As String, ByVal textColour As System.Drawing.Color)
        Dim windowsNewLine As String
        windowsNewLine = inText

        windowsNewLine = windowsNewLine & Chr(STRING_CONSTANTS_CARRIAGE_RETURN_CHARACTER)
        windowsNewLine = windowsNewLine & Chr(STRING_CONSTANTS_LINE_FEED_CHARACTER)

        outputTextBox.SelectionStart = outputTextBoxIndex
        ' Setting SelectedText with an empty selection inserts the text rather than replacing any.
        outputTextBox.SelectedText = windowsNewLine

        ' For example, with the index at 10, inserting "OK" plus CR LF selects 4 characters
        ' starting at 10 for colouring.
        outputTextBox.Select(outputTextBoxIndex, windowsNewLine.Length)

        outputTextBox.SelectionColor = textColour
        ' Lines are always added at the end, so the next one goes after the text now held. A
        ' RichTextBox on Windows keeps CR LF as one character and here as two, and TextLength
        ' counts whichever it keeps.
        outputTextBoxIndex = outputTextBox.TextLength
        ' Scrolling to the caret keeps the line just added in view.
        outputTextBox.ScrollToCaret()

    End Sub
    Public Sub AddBlankLine()
        AddLineToOutputTextBox("", Color.Black)
    End Sub

    Public Sub StartNew(ByRef inText As String, ByVal textcolour As Color)
        ' Clearing first resets the insertion index, so this line becomes the first in the box.
        ClearOutputTextBox()
        AddLineToOutputTextBox(inText, textcolour)
    End Sub

    Public Sub AddSpacedLine(ByRef inText As String, ByVal textcolour As Color)
        AddBlankLine()
        AddLineToOutputTextBox(inText, textcolour)
        AddBlankLine()
    End Sub

    Public Sub New(ByVal inTextBox As RichTextBox)
        outputTextBox = inTextBox
        outputTextBoxIndex = 0
    End Sub
    ''' <summary>
    ''' Colours are saved one character at a time before the font changes and are then reapplied,
    ''' so the cost grows with the length of the log. They are read from the box itself, because a
    ''' copy made through RTF may count a line end as one character where the box counts two.
    ''' </summary>
    Public Sub SetFontSize(ByVal fontSize As Double)
        Dim colours(outputTextBox.TextLength) As System.Drawing.Color
        Dim i As Integer
        Dim currentFont As System.Drawing.Font

        For i = 0 To outputTextBox.Text.Length - 1
            outputTextBox.Select(i, 1)
            colours(i) = outputTextBox.SelectionColor
        Next

        currentFont = outputTextBox.Font

        ' The family name is kept, but the font is built from name and size only, so its style is
        ' regular.
        outputTextBox.Font = New System.Drawing.Font(currentFont.Name, fontSize)

        For i = 0 To outputTextBox.Text.Length - 1
            outputTextBox.Select(i, 1)
            ' Each character gets back the colour saved at the same index before the font change.
            outputTextBox.SelectionColor = colours(i)
        Next

    End Sub

    Public Sub AddSeparatorLine()
        Dim count As Integer
        Dim stringToAdd As String

        stringToAdd = ""
        count = 0
        Do
            stringToAdd = stringToAdd + STRING_CONSTANTS_DIVIDER
            count = count + 1
        Loop While count <= 129 ' number of '=' to insert is 130.

        AddLineToOutputTextBox(stringToAdd, Color.Blue)

    End Sub

    Public Sub AddClientControllerConfig(ByRef clientName As String, ByVal clientControllerId As TClientControllerId, ByRef clientConfig() As String)
        Dim count As Integer
        Dim stringToAdd As String

        AddBlankLine()

        ' The id is zero-based, so an id of 0 is shown as protocol 1.
        stringToAdd = clientName + " protocol specified as protocol " + (clientControllerId + 1).ToString + "."

        AddLineToOutputTextBox(stringToAdd, Color.Black)

        AddBlankLine()

        ' Each config string becomes its own black line; an empty array adds nothing after the
        ' blank line.
        For count = 0 To clientConfig.Length - 1

            AddLineToOutputTextBox(clientConfig(count), Color.Black)
        Next

    End Sub

    Public Sub AddComment(ByRef commentText As String)
        AddLineToOutputTextBox(commentText, Color.Blue)
    End Sub

    Public Sub AddErrorMessage(ByRef errorMessageText As String)
        AddLineToOutputTextBox(errorMessageText, Color.Red)
        ' Each later error replaces the stored text.
        lastErrorMessage = errorMessageText
    End Sub

    Public Sub AddPassMessage(ByRef passMessageText As String)
        AddLineToOutputTextBox(passMessageText, Color.Green)
    End Sub

    Public Sub AddMessage(ByRef messageText As String)
        AddLineToOutputTextBox(messageText, Color.Black)
    End Sub

    Public Sub AddHeaderLine(ByRef projectData As CProjectData)
        ' Starting a header clears the box first, so each run's log begins fresh.
        StartNew("HvPvM test " + projectData.projectFileName + " started at " + Now(), Color.Black)
        AddSeparatorLine()
    End Sub

    Public Sub AddStopLine(ByRef projectData As CProjectData)

        ' Unlike the header, the stop line is appended without clearing the box.
        AddLineToOutputTextBox("HvPvM test " + projectData.projectFileName + " cancelled at " + Now(), Color.Black)
        AddSeparatorLine()

    End Sub

    Private Sub GetContent(ByRef outText As String)
        ' Reading Rtf rather than Text gives the caller the colours as well as the words.
        outText = outputTextBox.Rtf
    End Sub

End Class
