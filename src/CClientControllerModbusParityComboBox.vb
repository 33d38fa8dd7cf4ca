''' <summary>
''' Drives a parity ComboBox from two parallel arrays, filled by the constructor, that pair three
''' labels with the values 0, 1 and 2. PopulateComboBox shows the labels and selects the first one.
''' GetValueForComboIndex uses SelectedIndex to index the values array, so an unpopulated box, with
''' SelectedIndex -1, is out of range for it.
''' </summary>
Public Class CClientControllerModbusParityComboBox
    Dim modbusParityStrings(2) As String
    Dim modbusParityValues(2) As Short
    Dim comboBox As ComboBox
    Public Sub PopulateComboBox()
        Dim index As Integer
        comboBox.Items.Clear()
        For index = 0 To 2
            comboBox.Items.Add(modbusParityStrings(index))
        Next index
        comboBox.SelectedIndex = 0
    End Sub
    Public Function GetValueForComboIndex() As Short
        Return modbusParityValues(comboBox.SelectedIndex)
    End Function
    Public Sub SetIndexForComboValue(ByRef value As Short)
        Dim index As Integer = 0
        Dim found As Boolean = False

        ' The value is compared with the index itself, not with modbusParityValues, which matches
        ' because value i is stored at index i. A value outside the range leaves the selection as
        ' it was.
        While index < TClientControllerModbusParitySettings.MODBUS_PARITY_SETTINGS_COUNT And Not found
            If value = index Then
                comboBox.SelectedIndex = index
                found = True
            Else
                index = index + 1
            End If
        End While
    End Sub
    Public Sub New(ByRef comboBox As ComboBox)
        Me.comboBox = comboBox
        Me.modbusParityStrings(0) = "None"
        Me.modbusParityStrings(1) = "Odd"
        Me.modbusParityStrings(2) = "Even"

        Me.modbusParityValues(0) = 0
        Me.modbusParityValues(1) = 1
        Me.modbusParityValues(2) = 2
    End Sub
End Class
