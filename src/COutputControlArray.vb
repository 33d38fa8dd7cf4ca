''' <summary>
''' Holds a reference to one COutputTextBox passed in at construction.
''' </summary>
Public Class COutputControlArray
    Public outputTextBox As COutputTextBox
    Public Sub New(ByRef outputTextBox As COutputTextBox)
        Me.outputTextBox = outputTextBox
    End Sub
End Class
