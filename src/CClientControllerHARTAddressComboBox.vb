''' <summary>
''' Wraps a ComboBox that lists HART addresses 0 to 15 as items whose index equals their value, so
''' getting or setting an address is getting or setting SelectedIndex. PopulateComboBox must run
''' before the other methods. A value outside 0 to 15 leaves the selection unchanged, and 7 selects
''' index 7.
''' </summary>
Public Class CClientControllerHARTAddressComboBox
    Private Const HART_ADDRESS_COMBO_BOX_ADDRESS_LOW = 0
    Private Const HART_ADDRESS_COMBO_BOX_ADDRESS_HIGH = 15
    Dim comboBox As ComboBox

    Public Sub PopulateComboBox()
        Dim counter As Integer

        comboBox.Items.Clear()

        For counter = HART_ADDRESS_COMBO_BOX_ADDRESS_LOW To HART_ADDRESS_COMBO_BOX_ADDRESS_HIGH
            comboBox.Items.Add(counter)
        Next counter
        comboBox.SelectedIndex = HART_ADDRESS_COMBO_BOX_ADDRESS_LOW


    End Sub

    Public Function GetValueForComboIndex() As Short
        GetValueForComboIndex = comboBox.SelectedIndex

    End Function

    Public Sub SetIndexForComboValue(ByRef value As Short)
        If value >= HART_ADDRESS_COMBO_BOX_ADDRESS_LOW And value <= HART_ADDRESS_COMBO_BOX_ADDRESS_HIGH Then
            comboBox.SelectedIndex = value
        End If

    End Sub

    Public Sub New(ByRef comboBox As ComboBox)
        MyBase.New()
        Me.comboBox = comboBox
    End Sub

End Class
