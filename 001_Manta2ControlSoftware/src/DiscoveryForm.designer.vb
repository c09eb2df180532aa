<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DiscoveryForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.LabelDiscoveringState = New System.Windows.Forms.Label
        Me.BluetoothDeviceInfoBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.labelState = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.ComboBoxDevices = New System.Windows.Forms.ComboBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.textBoxReceive = New System.Windows.Forms.TextBox
        Me.textBoxSend = New System.Windows.Forms.TextBox
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        CType(Me.BluetoothDeviceInfoBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelDiscoveringState
        '
        Me.LabelDiscoveringState.AutoSize = True
        Me.LabelDiscoveringState.Location = New System.Drawing.Point(13, 257)
        Me.LabelDiscoveringState.Name = "LabelDiscoveringState"
        Me.LabelDiscoveringState.Size = New System.Drawing.Size(18, 26)
        Me.LabelDiscoveringState.TabIndex = 0
        Me.LabelDiscoveringState.Text = " "
        '
        'BluetoothDeviceInfoBindingSource
        '
        Me.BluetoothDeviceInfoBindingSource.DataSource = GetType(InTheHand.Net.Sockets.BluetoothDeviceInfo)
        '
        'labelState
        '
        Me.labelState.AutoSize = True
        Me.labelState.Location = New System.Drawing.Point(13, 24)
        Me.labelState.Name = "labelState"
        Me.labelState.Size = New System.Drawing.Size(77, 26)
        Me.labelState.TabIndex = 5
        Me.labelState.Text = "Label1"
        '
        'Button1
        '
        Me.Button1.Enabled = False
        Me.Button1.Location = New System.Drawing.Point(699, 73)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(130, 40)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Refresh"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ComboBoxDevices
        '
        Me.ComboBoxDevices.DataSource = Me.BluetoothDeviceInfoBindingSource
        Me.ComboBoxDevices.DisplayMember = "DeviceName"
        Me.ComboBoxDevices.Enabled = False
        Me.ComboBoxDevices.FormattingEnabled = True
        Me.ComboBoxDevices.Location = New System.Drawing.Point(18, 73)
        Me.ComboBoxDevices.Name = "ComboBoxDevices"
        Me.ComboBoxDevices.Size = New System.Drawing.Size(480, 33)
        Me.ComboBoxDevices.TabIndex = 8
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(504, 73)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(189, 40)
        Me.Button2.TabIndex = 9
        Me.Button2.Text = "Connect"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'textBoxReceive
        '
        Me.textBoxReceive.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textBoxReceive.Location = New System.Drawing.Point(15, 201)
        Me.textBoxReceive.Multiline = True
        Me.textBoxReceive.Name = "textBoxReceive"
        Me.textBoxReceive.Size = New System.Drawing.Size(811, 0)
        Me.textBoxReceive.TabIndex = 10
        Me.textBoxReceive.Visible = False
        '
        'textBoxSend
        '
        Me.textBoxSend.Location = New System.Drawing.Point(28, 147)
        Me.textBoxSend.Name = "textBoxSend"
        Me.textBoxSend.Size = New System.Drawing.Size(617, 31)
        Me.textBoxSend.TabIndex = 12
        Me.textBoxSend.Visible = False
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(652, 147)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(174, 48)
        Me.Button4.TabIndex = 13
        Me.Button4.Text = "Send"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(699, 13)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(130, 40)
        Me.Button5.TabIndex = 15
        Me.Button5.Text = "Hide"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'DiscoveryForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(841, 134)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.textBoxSend)
        Me.Controls.Add(Me.textBoxReceive)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.ComboBoxDevices)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.labelState)
        Me.Controls.Add(Me.LabelDiscoveringState)
        Me.Name = "DiscoveryForm"
        Me.Text = "List Bluetooth Selratec"
        CType(Me.BluetoothDeviceInfoBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelDiscoveringState As System.Windows.Forms.Label
    Friend WithEvents BluetoothDeviceInfoBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents labelState As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ComboBoxDevices As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents textBoxReceive As System.Windows.Forms.TextBox
    Friend WithEvents textBoxSend As System.Windows.Forms.TextBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
End Class
