<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CClientControllerProfibusDialog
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
        Me.profibusDialogComPortLabel = New System.Windows.Forms.Label
        Me.profibusDialogComPortComboBox = New System.Windows.Forms.ComboBox
        Me.profibusDialogBaudRateLabel = New System.Windows.Forms.Label
        Me.profibusDialogBaudRateComboBox = New System.Windows.Forms.ComboBox
        Me.profibusDialogOKButton = New System.Windows.Forms.Button
        Me.profibusDialogCancelButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'profibusDialogComPortLabel
        '
        Me.profibusDialogComPortLabel.AutoSize = True
        Me.profibusDialogComPortLabel.Location = New System.Drawing.Point(12, 15)
        Me.profibusDialogComPortLabel.Name = "profibusDialogComPortLabel"
        Me.profibusDialogComPortLabel.Size = New System.Drawing.Size(90, 13)
        Me.profibusDialogComPortLabel.Text = "COM port"
        '
        'profibusDialogComPortComboBox
        '
        Me.profibusDialogComPortComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.profibusDialogComPortComboBox.Location = New System.Drawing.Point(110, 12)
        Me.profibusDialogComPortComboBox.Name = "profibusDialogComPortComboBox"
        Me.profibusDialogComPortComboBox.Size = New System.Drawing.Size(100, 21)
        Me.profibusDialogComPortComboBox.TabIndex = 0
        '
        'profibusDialogBaudRateLabel
        '
        Me.profibusDialogBaudRateLabel.AutoSize = True
        Me.profibusDialogBaudRateLabel.Location = New System.Drawing.Point(12, 42)
        Me.profibusDialogBaudRateLabel.Name = "profibusDialogBaudRateLabel"
        Me.profibusDialogBaudRateLabel.Size = New System.Drawing.Size(90, 13)
        Me.profibusDialogBaudRateLabel.Text = "Baud rate"
        '
        'profibusDialogBaudRateComboBox
        '
        Me.profibusDialogBaudRateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.profibusDialogBaudRateComboBox.Location = New System.Drawing.Point(110, 39)
        Me.profibusDialogBaudRateComboBox.Name = "profibusDialogBaudRateComboBox"
        Me.profibusDialogBaudRateComboBox.Size = New System.Drawing.Size(100, 21)
        Me.profibusDialogBaudRateComboBox.TabIndex = 1
        '
        'profibusDialogOKButton
        '
        Me.profibusDialogOKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.profibusDialogOKButton.Location = New System.Drawing.Point(49, 75)
        Me.profibusDialogOKButton.Name = "profibusDialogOKButton"
        Me.profibusDialogOKButton.Size = New System.Drawing.Size(75, 23)
        Me.profibusDialogOKButton.TabIndex = 2
        Me.profibusDialogOKButton.Text = "OK"
        '
        'profibusDialogCancelButton
        '
        Me.profibusDialogCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.profibusDialogCancelButton.Location = New System.Drawing.Point(135, 75)
        Me.profibusDialogCancelButton.Name = "profibusDialogCancelButton"
        Me.profibusDialogCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.profibusDialogCancelButton.TabIndex = 3
        Me.profibusDialogCancelButton.Text = "Cancel"
        '
        'CClientControllerProfibusDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AcceptButton = Me.profibusDialogOKButton
        Me.CancelButton = Me.profibusDialogCancelButton
        Me.ClientSize = New System.Drawing.Size(224, 110)
        Me.Controls.Add(Me.profibusDialogComPortLabel)
        Me.Controls.Add(Me.profibusDialogComPortComboBox)
        Me.Controls.Add(Me.profibusDialogBaudRateLabel)
        Me.Controls.Add(Me.profibusDialogBaudRateComboBox)
        Me.Controls.Add(Me.profibusDialogOKButton)
        Me.Controls.Add(Me.profibusDialogCancelButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CClientControllerProfibusDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configure Profibus"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents profibusDialogComPortLabel As System.Windows.Forms.Label
    Friend WithEvents profibusDialogComPortComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents profibusDialogBaudRateLabel As System.Windows.Forms.Label
    Friend WithEvents profibusDialogBaudRateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents profibusDialogOKButton As System.Windows.Forms.Button
    Friend WithEvents profibusDialogCancelButton As System.Windows.Forms.Button

End Class
