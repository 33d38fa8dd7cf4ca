''' <summary>
''' Holds two strings, which AddInputCSVUniqueProtocolData overwrites by copying elements 0 and 1 of
''' the caller's array.
''' </summary>
Public Class CInputCSVFileUniqueProtocolData
    Public inputCSVFileUniqueProtocolData(1) As String

    Public Sub AddInputCSVUniqueProtocolData(ByRef inputCSVUniqueProtocolData() As String)
        For i As Integer = 0 To 1
            inputCSVFileUniqueProtocolData(i) = inputCSVUniqueProtocolData(i)
        Next i
    End Sub

End Class
