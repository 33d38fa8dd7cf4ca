<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CClientControllerHARTDialog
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
        Me.hARTDialogComPortLabel = New System.Windows.Forms.Label
        Me.hARTDialogComPortComboBox = New System.Windows.Forms.ComboBox
        Me.hARTDialogAddressLabel = New System.Windows.Forms.Label
        Me.hARTDialogAddressComboBox = New System.Windows.Forms.ComboBox
        Me.hARTDialogOKButton = New System.Windows.Forms.Button
        Me.hARTDialogCancelButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'hARTDialogComPortLabel
        '
        Me.hARTDialogComPortLabel.AutoSize = True
        Me.hARTDialogComPortLabel.Location = New System.Drawing.Point(12, 15)
        Me.hARTDialogComPortLabel.Name = "hARTDialogComPortLabel"
        Me.hARTDialogComPortLabel.Size = New System.Drawing.Size(90, 13)
        Me.hARTDialogComPortLabel.Text = "COM port"
        '
        'hARTDialogComPortComboBox
        '
        Me.hARTDialogComPortComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.hARTDialogComPortComboBox.Location = New System.Drawing.Point(110, 12)
        Me.hARTDialogComPortComboBox.Name = "hARTDialogComPortComboBox"
        Me.hARTDialogComPortComboBox.Size = New System.Drawing.Size(100, 21)
        Me.hARTDialogComPortComboBox.TabIndex = 0
        '
        'hARTDialogAddressLabel
        '
        Me.hARTDialogAddressLabel.AutoSize = True
        Me.hARTDialogAddressLabel.Location = New System.Drawing.Point(12, 42)
        Me.hARTDialogAddressLabel.Name = "hARTDialogAddressLabel"
        Me.hARTDialogAddressLabel.Size = New System.Drawing.Size(90, 13)
        Me.hARTDialogAddressLabel.Text = "HART address"
        '
        'hARTDialogAddressComboBox
        '
        Me.hARTDialogAddressComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.hARTDialogAddressComboBox.Location = New System.Drawing.Point(110, 39)
        Me.hARTDialogAddressComboBox.Name = "hARTDialogAddressComboBox"
        Me.hARTDialogAddressComboBox.Size = New System.Drawing.Size(100, 21)
        Me.hARTDialogAddressComboBox.TabIndex = 1
        '
        'hARTDialogOKButton
        '
        Me.hARTDialogOKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.hARTDialogOKButton.Location = New System.Drawing.Point(49, 75)
        Me.hARTDialogOKButton.Name = "hARTDialogOKButton"
        Me.hARTDialogOKButton.Size = New System.Drawing.Size(75, 23)
        Me.hARTDialogOKButton.TabIndex = 2
        Me.hARTDialogOKButton.Text = "OK"
        '
        'hARTDialogCancelButton
        '
        Me.hARTDialogCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.hARTDialogCancelButton.Location = New System.Drawing.Point(135, 75)
        Me.hARTDialogCancelButton.Name = "hARTDialogCancelButton"
        Me.hARTDialogCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.hARTDialogCancelButton.TabIndex = 3
        Me.hARTDialogCancelButton.Text = "Cancel"
        '
        'CClientControllerHARTDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AcceptButton = Me.hARTDialogOKButton
        Me.CancelButton = Me.hARTDialogCancelButton
        Me.ClientSize = New System.Drawing.Size(224, 110)
        Me.Controls.Add(Me.hARTDialogComPortLabel)
        Me.Controls.Add(Me.hARTDialogComPortComboBox)
        Me.Controls.Add(Me.hARTDialogAddressLabel)
        Me.Controls.Add(Me.hARTDialogAddressComboBox)
        Me.Controls.Add(Me.hARTDialogOKButton)
        Me.Controls.Add(Me.hARTDialogCancelButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CClientControllerHARTDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configure HART"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents hARTDialogComPortLabel As System.Windows.Forms.Label
    Friend WithEvents hARTDialogComPortComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents hARTDialogAddressLabel As System.Windows.Forms.Label
    Friend WithEvents hARTDialogAddressComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents hARTDialogOKButton As System.Windows.Forms.Button
    Friend WithEvents hARTDialogCancelButton As System.Windows.Forms.Button

End Class
