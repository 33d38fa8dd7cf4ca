<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CClientControllerModbusDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.modbusDialogComPortLabel = New System.Windows.Forms.Label
        Me.modbusDialogComPortComboBox = New System.Windows.Forms.ComboBox
        Me.modbusDialogBaudRateLabel = New System.Windows.Forms.Label
        Me.modbusDialogBaudRateComboBox = New System.Windows.Forms.ComboBox
        Me.modbusDialogParityLabel = New System.Windows.Forms.Label
        Me.modbusDialogParityComboBox = New System.Windows.Forms.ComboBox
        Me.modbusDialogStopBitsLabel = New System.Windows.Forms.Label
        Me.modbusDialogStopBitsComboBox = New System.Windows.Forms.ComboBox
        Me.modbusDialogWordOrderLabel = New System.Windows.Forms.Label
        Me.modbusDialogWordOrderComboBox = New System.Windows.Forms.ComboBox
        Me.modbusDialogAddressLabel = New System.Windows.Forms.Label
        Me.modbusDialogAddressComboBox = New System.Windows.Forms.ComboBox
        Me.modbusDialogOKButton = New System.Windows.Forms.Button
        Me.modbusDialogCancelButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'modbusDialogComPortLabel
        '
        Me.modbusDialogComPortLabel.AutoSize = True
        Me.modbusDialogComPortLabel.Location = New System.Drawing.Point(12, 15)
        Me.modbusDialogComPortLabel.Name = "modbusDialogComPortLabel"
        Me.modbusDialogComPortLabel.Size = New System.Drawing.Size(90, 13)
        Me.modbusDialogComPortLabel.Text = "COM port"
        '
        'modbusDialogComPortComboBox
        '
        Me.modbusDialogComPortComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.modbusDialogComPortComboBox.Location = New System.Drawing.Point(110, 12)
        Me.modbusDialogComPortComboBox.Name = "modbusDialogComPortComboBox"
        Me.modbusDialogComPortComboBox.Size = New System.Drawing.Size(100, 21)
        Me.modbusDialogComPortComboBox.TabIndex = 0
        '
        'modbusDialogBaudRateLabel
        '
        Me.modbusDialogBaudRateLabel.AutoSize = True
        Me.modbusDialogBaudRateLabel.Location = New System.Drawing.Point(12, 42)
        Me.modbusDialogBaudRateLabel.Name = "modbusDialogBaudRateLabel"
        Me.modbusDialogBaudRateLabel.Size = New System.Drawing.Size(90, 13)
        Me.modbusDialogBaudRateLabel.Text = "Baud rate"
        '
        'modbusDialogBaudRateComboBox
        '
        Me.modbusDialogBaudRateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.modbusDialogBaudRateComboBox.Location = New System.Drawing.Point(110, 39)
        Me.modbusDialogBaudRateComboBox.Name = "modbusDialogBaudRateComboBox"
        Me.modbusDialogBaudRateComboBox.Size = New System.Drawing.Size(100, 21)
        Me.modbusDialogBaudRateComboBox.TabIndex = 1
        '
        'modbusDialogParityLabel
        '
        Me.modbusDialogParityLabel.AutoSize = True
        Me.modbusDialogParityLabel.Location = New System.Drawing.Point(12, 69)
        Me.modbusDialogParityLabel.Name = "modbusDialogParityLabel"
        Me.modbusDialogParityLabel.Size = New System.Drawing.Size(90, 13)
        Me.modbusDialogParityLabel.Text = "Parity"
        '
        'modbusDialogParityComboBox
        '
        Me.modbusDialogParityComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.modbusDialogParityComboBox.Location = New System.Drawing.Point(110, 66)
        Me.modbusDialogParityComboBox.Name = "modbusDialogParityComboBox"
        Me.modbusDialogParityComboBox.Size = New System.Drawing.Size(100, 21)
        Me.modbusDialogParityComboBox.TabIndex = 2
        '
        'modbusDialogStopBitsLabel
        '
        Me.modbusDialogStopBitsLabel.AutoSize = True
        Me.modbusDialogStopBitsLabel.Location = New System.Drawing.Point(12, 96)
        Me.modbusDialogStopBitsLabel.Name = "modbusDialogStopBitsLabel"
        Me.modbusDialogStopBitsLabel.Size = New System.Drawing.Size(90, 13)
        Me.modbusDialogStopBitsLabel.Text = "Stop bits"
        '
        'modbusDialogStopBitsComboBox
        '
        Me.modbusDialogStopBitsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.modbusDialogStopBitsComboBox.Location = New System.Drawing.Point(110, 93)
        Me.modbusDialogStopBitsComboBox.Name = "modbusDialogStopBitsComboBox"
        Me.modbusDialogStopBitsComboBox.Size = New System.Drawing.Size(100, 21)
        Me.modbusDialogStopBitsComboBox.TabIndex = 3
        '
        'modbusDialogWordOrderLabel
        '
        Me.modbusDialogWordOrderLabel.AutoSize = True
        Me.modbusDialogWordOrderLabel.Location = New System.Drawing.Point(12, 123)
        Me.modbusDialogWordOrderLabel.Name = "modbusDialogWordOrderLabel"
        Me.modbusDialogWordOrderLabel.Size = New System.Drawing.Size(90, 13)
        Me.modbusDialogWordOrderLabel.Text = "Word order"
        '
        'modbusDialogWordOrderComboBox
        '
        Me.modbusDialogWordOrderComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.modbusDialogWordOrderComboBox.Location = New System.Drawing.Point(110, 120)
        Me.modbusDialogWordOrderComboBox.Name = "modbusDialogWordOrderComboBox"
        Me.modbusDialogWordOrderComboBox.Size = New System.Drawing.Size(100, 21)
        Me.modbusDialogWordOrderComboBox.TabIndex = 4
        '
        'modbusDialogAddressLabel
        '
        Me.modbusDialogAddressLabel.AutoSize = True
        Me.modbusDialogAddressLabel.Location = New System.Drawing.Point(12, 150)
        Me.modbusDialogAddressLabel.Name = "modbusDialogAddressLabel"
        Me.modbusDialogAddressLabel.Size = New System.Drawing.Size(90, 13)
        Me.modbusDialogAddressLabel.Text = "Device address"
        '
        'modbusDialogAddressComboBox
        '
        Me.modbusDialogAddressComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.modbusDialogAddressComboBox.Location = New System.Drawing.Point(110, 147)
        Me.modbusDialogAddressComboBox.Name = "modbusDialogAddressComboBox"
        Me.modbusDialogAddressComboBox.Size = New System.Drawing.Size(100, 21)
        Me.modbusDialogAddressComboBox.TabIndex = 5
        '
        'modbusDialogOKButton
        '
        Me.modbusDialogOKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.modbusDialogOKButton.Location = New System.Drawing.Point(49, 183)
        Me.modbusDialogOKButton.Name = "modbusDialogOKButton"
        Me.modbusDialogOKButton.Size = New System.Drawing.Size(75, 23)
        Me.modbusDialogOKButton.TabIndex = 6
        Me.modbusDialogOKButton.Text = "OK"
        '
        'modbusDialogCancelButton
        '
        Me.modbusDialogCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.modbusDialogCancelButton.Location = New System.Drawing.Point(135, 183)
        Me.modbusDialogCancelButton.Name = "modbusDialogCancelButton"
        Me.modbusDialogCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.modbusDialogCancelButton.TabIndex = 7
        Me.modbusDialogCancelButton.Text = "Cancel"
        '
        'CClientControllerModbusDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AcceptButton = Me.modbusDialogOKButton
        Me.CancelButton = Me.modbusDialogCancelButton
        Me.ClientSize = New System.Drawing.Size(224, 218)
        Me.Controls.Add(Me.modbusDialogComPortLabel)
        Me.Controls.Add(Me.modbusDialogComPortComboBox)
        Me.Controls.Add(Me.modbusDialogBaudRateLabel)
        Me.Controls.Add(Me.modbusDialogBaudRateComboBox)
        Me.Controls.Add(Me.modbusDialogParityLabel)
        Me.Controls.Add(Me.modbusDialogParityComboBox)
        Me.Controls.Add(Me.modbusDialogStopBitsLabel)
        Me.Controls.Add(Me.modbusDialogStopBitsComboBox)
        Me.Controls.Add(Me.modbusDialogWordOrderLabel)
        Me.Controls.Add(Me.modbusDialogWordOrderComboBox)
        Me.Controls.Add(Me.modbusDialogAddressLabel)
        Me.Controls.Add(Me.modbusDialogAddressComboBox)
        Me.Controls.Add(Me.modbusDialogOKButton)
        Me.Controls.Add(Me.modbusDialogCancelButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CClientControllerModbusDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configure Modbus"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents modbusDialogComPortLabel As System.Windows.Forms.Label
    Friend WithEvents modbusDialogComPortComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents modbusDialogBaudRateLabel As System.Windows.Forms.Label
    Friend WithEvents modbusDialogBaudRateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents modbusDialogParityLabel As System.Windows.Forms.Label
    Friend WithEvents modbusDialogParityComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents modbusDialogStopBitsLabel As System.Windows.Forms.Label
    Friend WithEvents modbusDialogStopBitsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents modbusDialogWordOrderLabel As System.Windows.Forms.Label
    Friend WithEvents modbusDialogWordOrderComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents modbusDialogAddressLabel As System.Windows.Forms.Label
    Friend WithEvents modbusDialogAddressComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents modbusDialogOKButton As System.Windows.Forms.Button
    Friend WithEvents modbusDialogCancelButton As System.Windows.Forms.Button

End Class
