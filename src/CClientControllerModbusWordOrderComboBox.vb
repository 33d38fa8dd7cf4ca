''' <summary>
''' Binds a combo box to the two IEEE word-order settings through two parallel two-slot arrays of
''' display strings and setting values, which the constructor fills at matching positions.
''' PopulateComboBox loads the strings and selects the first one. GetValueForComboIndex maps the
''' selection back through the values array.
''' </summary>
Public Class CClientControllerModbusWordOrderComboBox

    Private modbusWordOrderStrings(1) As String

    Private modbusWordOrderValues(1) As TClientControllerModbusWordOrderSettings

    Private comboBox As ComboBox


    Public Sub PopulateComboBox()
        Dim wordOrderStringItemIndex As Integer

        comboBox.Items.Clear()
        For wordOrderStringItemIndex = 0 To 1
            comboBox.Items.Add(modbusWordOrderStrings(wordOrderStringItemIndex))
        Next
        comboBox.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Needs a selection of 0 or 1, so PopulateComboBox must run first; a SelectedIndex of -1 would
    ''' index outside the array.
    ''' </summary>
    Public Function GetValueForComboIndex() As TClientControllerModbusWordOrderSettings
        GetValueForComboIndex = modbusWordOrderValues(comboBox.SelectedIndex)
    End Function

    Public Sub SetIndexForComboValue(ByRef value As TClientControllerModbusWordOrderSettings)
        Dim wordOrderValueItemIndex As Integer
        Dim entryFound As Boolean

        wordOrderValueItemIndex = 0
        entryFound = False
        ' Compares the loop index with the setting's own numeric value, not with the values array,
        ' so position i is selected when the setting equals i. If nothing matches, the selection
        ' is left as it was.
        While wordOrderValueItemIndex < TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_COUNT And entryFound = False
            If wordOrderValueItemIndex = value Then
                comboBox.SelectedIndex = wordOrderValueItemIndex
                entryFound = True
            Else
                wordOrderValueItemIndex += 1
            End If
        End While
    End Sub

    Public Sub New(ByRef comboBox As ComboBox)
        Me.comboBox = comboBox

        modbusWordOrderStrings(0) = "IEEE Normal"
        modbusWordOrderStrings(1) = "IEEE Reversed"

        modbusWordOrderValues(0) = TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_NORMAL
        modbusWordOrderValues(1) = TClientControllerModbusWordOrderSettings.MODBUS_WORD_ORDER_SETTINGS_IEEE_REVERSED
    End Sub

End Class
