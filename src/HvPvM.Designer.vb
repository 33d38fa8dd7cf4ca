<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HvPvM
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HvPvM))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FileOpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FileExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ConfigureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ConfigureClientController1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ConfigureClientController2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FontSizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FontSize825ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FontSize10ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FontSize12ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FontSize15ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FontSize20ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.hvPvMMainFormStartButton = New System.Windows.Forms.Button
        Me.hvPvMMainFormStopButton = New System.Windows.Forms.Button
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.hVpMTextBoxOutput = New System.Windows.Forms.RichTextBox
        Me.AxIfakIsProDrv1 = New AxIfakIsProDrvLib.AxIfakIsProDrv
        Me.AxHartX1 = New AxHARTXLib.AxHartX
        Me.AxModbusActiveX1 = New AxModbusActiveXLib.AxModbusActiveX
        Me.MenuStrip1.SuspendLayout()
        CType(Me.AxIfakIsProDrv1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxHartX1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxModbusActiveX1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ConfigureToolStripMenuItem, Me.FontToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(555, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileOpenToolStripMenuItem, Me.FileExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'FileOpenToolStripMenuItem
        '
        Me.FileOpenToolStripMenuItem.Name = "FileOpenToolStripMenuItem"
        Me.FileOpenToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.FileOpenToolStripMenuItem.Text = "Open"
        '
        'FileExitToolStripMenuItem
        '
        Me.FileExitToolStripMenuItem.Name = "FileExitToolStripMenuItem"
        Me.FileExitToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.FileExitToolStripMenuItem.Text = "Exit"
        '
        'ConfigureToolStripMenuItem
        '
        Me.ConfigureToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConfigureClientController1ToolStripMenuItem, Me.ConfigureClientController2ToolStripMenuItem})
        Me.ConfigureToolStripMenuItem.Enabled = False
        Me.ConfigureToolStripMenuItem.Name = "ConfigureToolStripMenuItem"
        Me.ConfigureToolStripMenuItem.Size = New System.Drawing.Size(72, 20)
        Me.ConfigureToolStripMenuItem.Text = "Configure"
        '
        'ConfigureClientController1ToolStripMenuItem
        '
        Me.ConfigureClientController1ToolStripMenuItem.Name = "ConfigureClientController1ToolStripMenuItem"
        Me.ConfigureClientController1ToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.ConfigureClientController1ToolStripMenuItem.Text = "Client Controller 1"
        '
        'ConfigureClientController2ToolStripMenuItem
        '
        Me.ConfigureClientController2ToolStripMenuItem.Name = "ConfigureClientController2ToolStripMenuItem"
        Me.ConfigureClientController2ToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.ConfigureClientController2ToolStripMenuItem.Text = "Client Controller 2"
        '
        'FontToolStripMenuItem
        '
        Me.FontToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FontSizeToolStripMenuItem})
        Me.FontToolStripMenuItem.Name = "FontToolStripMenuItem"
        Me.FontToolStripMenuItem.Size = New System.Drawing.Size(43, 20)
        Me.FontToolStripMenuItem.Text = "Font"
        '
        'FontSizeToolStripMenuItem
        '
        Me.FontSizeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FontSize825ToolStripMenuItem, Me.FontSize10ToolStripMenuItem, Me.FontSize12ToolStripMenuItem, Me.FontSize15ToolStripMenuItem, Me.FontSize20ToolStripMenuItem})
        Me.FontSizeToolStripMenuItem.Name = "FontSizeToolStripMenuItem"
        Me.FontSizeToolStripMenuItem.Size = New System.Drawing.Size(94, 22)
        Me.FontSizeToolStripMenuItem.Text = "Size"
        '
        'FontSize825ToolStripMenuItem
        '
        Me.FontSize825ToolStripMenuItem.Name = "FontSize825ToolStripMenuItem"
        Me.FontSize825ToolStripMenuItem.Size = New System.Drawing.Size(112, 38)
        Me.FontSize825ToolStripMenuItem.Text = "8.25"
        '
        'FontSize10ToolStripMenuItem
        '
        Me.FontSize10ToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontSize10ToolStripMenuItem.Name = "FontSize10ToolStripMenuItem"
        Me.FontSize10ToolStripMenuItem.Size = New System.Drawing.Size(112, 38)
        Me.FontSize10ToolStripMenuItem.Text = "10"
        '
        'FontSize12ToolStripMenuItem
        '
        Me.FontSize12ToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontSize12ToolStripMenuItem.Name = "FontSize12ToolStripMenuItem"
        Me.FontSize12ToolStripMenuItem.Size = New System.Drawing.Size(112, 38)
        Me.FontSize12ToolStripMenuItem.Text = "12"
        '
        'FontSize15ToolStripMenuItem
        '
        Me.FontSize15ToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontSize15ToolStripMenuItem.Name = "FontSize15ToolStripMenuItem"
        Me.FontSize15ToolStripMenuItem.Size = New System.Drawing.Size(112, 38)
        Me.FontSize15ToolStripMenuItem.Text = "15"
        '
        'FontSize20ToolStripMenuItem
        '
        Me.FontSize20ToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontSize20ToolStripMenuItem.Name = "FontSize20ToolStripMenuItem"
        Me.FontSize20ToolStripMenuItem.Size = New System.Drawing.Size(112, 38)
        Me.FontSize20ToolStripMenuItem.Text = "20"
        '
        'hvPvMMainFormStartButton
        '
        Me.hvPvMMainFormStartButton.Location = New System.Drawing.Point(372, 395)
        Me.hvPvMMainFormStartButton.Name = "hvPvMMainFormStartButton"
        Me.hvPvMMainFormStartButton.Size = New System.Drawing.Size(80, 23)
        Me.hvPvMMainFormStartButton.TabIndex = 1
        Me.hvPvMMainFormStartButton.Text = "&Start"
        Me.hvPvMMainFormStartButton.UseVisualStyleBackColor = True
        '
        'hvPvMMainFormStopButton
        '
        Me.hvPvMMainFormStopButton.Location = New System.Drawing.Point(458, 395)
        Me.hvPvMMainFormStopButton.Name = "hvPvMMainFormStopButton"
        Me.hvPvMMainFormStopButton.Size = New System.Drawing.Size(80, 23)
        Me.hvPvMMainFormStopButton.TabIndex = 2
        Me.hvPvMMainFormStopButton.Text = "&Stop"
        Me.hvPvMMainFormStopButton.UseVisualStyleBackColor = True
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'hVpMTextBoxOutput
        '
        Me.hVpMTextBoxOutput.BackColor = System.Drawing.SystemColors.Window
        Me.hVpMTextBoxOutput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.hVpMTextBoxOutput.Location = New System.Drawing.Point(15, 38)
        Me.hVpMTextBoxOutput.Name = "hVpMTextBoxOutput"
        Me.hVpMTextBoxOutput.ReadOnly = True
        Me.hVpMTextBoxOutput.Size = New System.Drawing.Size(523, 342)
        Me.hVpMTextBoxOutput.TabIndex = 14
        Me.hVpMTextBoxOutput.Text = ""
        '
        'AxIfakIsProDrv1
        '
        Me.AxIfakIsProDrv1.Enabled = True
        Me.AxIfakIsProDrv1.Location = New System.Drawing.Point(113, 392)
        Me.AxIfakIsProDrv1.Name = "AxIfakIsProDrv1"
        Me.AxIfakIsProDrv1.OcxState = CType(resources.GetObject("AxIfakIsProDrv1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxIfakIsProDrv1.Size = New System.Drawing.Size(27, 25)
        Me.AxIfakIsProDrv1.TabIndex = 15
        Me.AxIfakIsProDrv1.Visible = False
        '
        'AxHartX1
        '
        Me.AxHartX1.Enabled = True
        Me.AxHartX1.Location = New System.Drawing.Point(205, 396)
        Me.AxHartX1.Name = "AxHartX1"
        Me.AxHartX1.OcxState = CType(resources.GetObject("AxHartX1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxHartX1.Size = New System.Drawing.Size(32, 32)
        Me.AxHartX1.TabIndex = 16
        Me.AxHartX1.Visible = False
        '
        'AxModbusActiveX1
        '
        Me.AxModbusActiveX1.Enabled = True
        Me.AxModbusActiveX1.Location = New System.Drawing.Point(0, 378)
        Me.AxModbusActiveX1.Name = "AxModbusActiveX1"
        Me.AxModbusActiveX1.OcxState = CType(resources.GetObject("AxModbusActiveX1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxModbusActiveX1.Size = New System.Drawing.Size(100, 50)
        Me.AxModbusActiveX1.TabIndex = 17
        '
        'HvPvM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(555, 430)
        Me.Controls.Add(Me.AxModbusActiveX1)
        Me.Controls.Add(Me.AxHartX1)
        Me.Controls.Add(Me.AxIfakIsProDrv1)
        Me.Controls.Add(Me.hVpMTextBoxOutput)
        Me.Controls.Add(Me.hvPvMMainFormStopButton)
        Me.Controls.Add(Me.hvPvMMainFormStartButton)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "HvPvM"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "HvPvM"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.AxIfakIsProDrv1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxHartX1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxModbusActiveX1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileOpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConfigureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents hvPvMMainFormStartButton As System.Windows.Forms.Button
    Friend WithEvents hvPvMMainFormStopButton As System.Windows.Forms.Button
    Friend WithEvents ConfigureClientController1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConfigureClientController2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents FileExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents hVpMTextBoxOutput As System.Windows.Forms.RichTextBox
    Friend WithEvents FontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontSizeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontSize825ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontSize10ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontSize12ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontSize15ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontSize20ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AxIfakIsProDrv1 As AxIfakIsProDrvLib.AxIfakIsProDrv
    Friend WithEvents AxHartX1 As AxHARTXLib.AxHartX
    Friend WithEvents AxModbusActiveX1 As AxModbusActiveXLib.AxModbusActiveX

End Class
