''' <summary>
''' Wraps a combo box offering nine baud rates. Display strings and numeric rates sit in two
''' parallel arrays indexed alike, so a selected position maps straight to a rate and back.
''' </summary>
Public Class CClientControllerModbusBaudRateComboBox

    Public Sub PopulateComboBox()

        baudRateComboBox.Items.Clear()

        For i = 0 To 8
            baudRateComboBox.Items.Add(modbusBaudRateStrings(i))
        Next i

        baudRateComboBox.SelectedIndex = 0

    End Sub

    Public Function GetValueForComboIndex() As Integer

        GetValueForComboIndex = modbusBaudRateValues(baudRateComboBox.SelectedIndex)

    End Function

    Public Sub SetIndexForComboValue(ByRef value As Integer)

        Dim currentIndex As Integer = 0
        Dim found As Boolean = False
        ' The bound comes from the settings enum count and must not exceed the nine array entries.
        ' A rate that is not in the table, such as 14400, leaves the selection unchanged, while
        ' 19200 selects index 4.
        While currentIndex < TClientControllerModbusBaudRateSettings.MODBUS_BAUD_RATE_SETTINGS_COUNT And found = False
            If value = modbusBaudRateValues(currentIndex) Then
                baudRateComboBox.SelectedIndex = currentIndex
                found = True
            Else
                currentIndex += 1
            End If
        End While

    End Sub

    Public Sub New(ByRef comboBox As ComboBox)
        baudRateComboBox = comboBox
        ' Each string must stay at the same index as its numeric value below.
        modbusBaudRateStrings(0) = "1200bps"
        modbusBaudRateStrings(1) = "2400bps"
        modbusBaudRateStrings(2) = "4800bps"
        modbusBaudRateStrings(3) = "9600bps"
        modbusBaudRateStrings(4) = "19200bps"
        modbusBaudRateStrings(5) = "38400bps"
        modbusBaudRateStrings(6) = "56000bps"
        modbusBaudRateStrings(7) = "57600bps"
        modbusBaudRateStrings(8) = "115200bps"
        modbusBaudRateValues(0) = 1200
        modbusBaudRateValues(1) = 2400
        modbusBaudRateValues(2) = 4800
        modbusBaudRateValues(3) = 9600
        modbusBaudRateValues(4) = 19200
        modbusBaudRateValues(5) = 38400
        modbusBaudRateValues(6) = 56000
        modbusBaudRateValues(7) = 57600
        modbusBaudRateValues(8) = 115200
    End Sub

    Private modbusBaudRateStrings(8) As String
    Private modbusBaudRateValues(8) As Integer
    Private baudRateComboBox As ComboBox

End Class
