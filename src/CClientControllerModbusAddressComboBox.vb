''' <summary>
''' Wraps a combo box listing Modbus device addresses 1 to 127, mapping an address to its list
''' position as position = address - 1.
''' </summary>
Public Class CClientControllerModbusAddressComboBox

    Public Sub PopulateComboBox()

        addressComboBox.Items.Clear()

        For i = MODBUS_ADDRESS_COMBO_BOX_ADDRESS_LOW To MODBUS_ADDRESS_COMBO_BOX_ADDRESS_HIGH
            addressComboBox.Items.Add(i)
        Next i

        addressComboBox.SelectedIndex = 0

    End Sub

    Public Function GetValueForComboIndex() As Short

        GetValueForComboIndex = CType(addressComboBox.SelectedIndex + 1, Short)

    End Function

    Public Sub SetIndexForComboValue(ByRef value As Short)

        ' An out-of-range value leaves the current selection unchanged; address 10 selects index
        ' 9.
        If value >= MODBUS_ADDRESS_COMBO_BOX_ADDRESS_LOW And value <= MODBUS_ADDRESS_COMBO_BOX_ADDRESS_HIGH Then
            addressComboBox.SelectedIndex = value - 1
        End If

    End Sub

    Public Sub New(ByRef comboBox As ComboBox)
        addressComboBox = comboBox
    End Sub

    Private addressComboBox As ComboBox
    Private Const MODBUS_ADDRESS_COMBO_BOX_ADDRESS_LOW As Integer = 1
    Private Const MODBUS_ADDRESS_COMBO_BOX_ADDRESS_HIGH As Integer = 127

End Class
