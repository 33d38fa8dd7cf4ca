''' <summary>
''' Drives a stop-bits ComboBox from two parallel arrays, filled by the constructor, that pair the
''' labels "1" and "2" with their TClientControllerModbusStopBitsSettings values. PopulateComboBox
''' shows the labels and selects the first one. GetValueForComboIndex maps the selection back to a
''' setting, and SetIndexForComboValue selects the entry that holds a given setting.
''' </summary>
Public Class CClientControllerModbusStopBitsComboBox
    Dim modbusStopBitsStrings(1) As String
    Dim modbusStopBitsValues(1) As TClientControllerModbusStopBitsSettings
    Dim comboBox As ComboBox
    Public Sub PopulateComboBox()
        Dim index As Integer
        comboBox.Items.Clear()
        For index = 0 To 1
            comboBox.Items.Add(modbusStopBitsStrings(index))
        Next index
        comboBox.SelectedIndex = 0
    End Sub
    Public Function GetValueForComboIndex() As TClientControllerModbusStopBitsSettings
        Return modbusStopBitsValues(comboBox.SelectedIndex)
    End Function
    Public Sub SetIndexForComboValue(ByRef value As TClientControllerModbusStopBitsSettings)
        Dim index As Integer = 0
        Dim found As Boolean = False

        ' Searches the stored values instead of assuming that a value equals its index. A setting
        ' not in the array leaves the current selection unchanged.
        While index < 2 And Not found
            If value = Me.modbusStopBitsValues(index) Then
                comboBox.SelectedIndex = index
                found = True
            Else
                index = index + 1
            End If
        End While
    End Sub
    Public Sub New(ByRef comboBox As ComboBox)
        Me.comboBox = comboBox
        Me.modbusStopBitsStrings(0) = "1"
        Me.modbusStopBitsStrings(1) = "2"

        Me.modbusStopBitsValues(0) = TClientControllerModbusStopBitsSettings.MODBUS_STOP_BIT_SETTINGS_ONE
        Me.modbusStopBitsValues(1) = TClientControllerModbusStopBitsSettings.MODBUS_STOP_BIT_SETTINGS_TWO
    End Sub
End Class
