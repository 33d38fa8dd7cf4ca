''' <summary>
''' Wraps a ComboBox that lists available serial ports as "COM" plus the port number, and converts
''' between the selected item and that number. PopulateComboBox fills the list and selects the first
''' item, GetValueForComboIndex strips the prefix to read the number back, and SetIndexForComboValue
''' selects the item whose text matches a number.
''' </summary>
Public Class CComPortComboBox
    Private comboBox As System.Windows.Forms.ComboBox
    Public Sub PopulateComboBox(ByRef portList As CPortList)

        Dim i As Integer
        comboBox.Items.Clear()

        If portList.portDetailsCount > 0 Then
            For i = 0 To portList.portDetailsCount - 1
                If portList.portDetails(i).portAvailable Then
                    comboBox.Items.Add("COM" + portList.portDetails(i).portNumber.ToString)
                End If
            Next
        End If
        If comboBox.Items.Count > 0 Then
            comboBox.SelectedIndex = 0
        End If

    End Sub
    Public Function GetValueForComboIndex() As Int16
        Dim value As String
        Dim comIndex As Int16
        comIndex = 0
        If comboBox.SelectedIndex <> -1 Then
            value = comboBox.Items(comboBox.SelectedIndex).ToString
            ' Removing the first three characters turns "COM7" into "7"; with nothing selected the
            ' result stays 0.
            value = value.Remove(0, 3)

            comIndex = CShort(value)
        End If
        GetValueForComboIndex = comIndex

    End Function
    Public Sub SetIndexForComboValue(ByRef value As Int16)
        Dim comText As String
        Dim done As Boolean
        Dim i As Integer

        done = False
        comText = "COM" + value.ToString
        i = 0
        ' If no item matches, the current selection is left as it was.
        Do While i < comboBox.Items.Count And Not done
            If comboBox.Items(i) = comText Then
                comboBox.SelectedIndex = i
                done = True
            Else
                i = i + 1
            End If
        Loop

    End Sub
    Public Sub New(ByRef comboBox As System.Windows.Forms.ComboBox)
        Me.comboBox = comboBox
    End Sub
End Class
