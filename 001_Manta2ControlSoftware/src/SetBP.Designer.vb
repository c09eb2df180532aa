<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetBP
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents BarometricPressureLabel As System.Windows.Forms.Label
    Friend WithEvents ElevationLabel As System.Windows.Forms.Label
    Friend WithEvents BPTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ELTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CheckBP As System.Windows.Forms.Button
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetBP))
        Me.BarometricPressureLabel = New System.Windows.Forms.Label
        Me.ElevationLabel = New System.Windows.Forms.Label
        Me.BPTextBox = New System.Windows.Forms.TextBox
        Me.ELTextBox = New System.Windows.Forms.TextBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.CheckBP = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button3 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button4 = New System.Windows.Forms.Button
        Me.MainMenu2 = New System.Windows.Forms.MainMenu(Me.components)
        Me.SuspendLayout()
        '
        'BarometricPressureLabel
        '
        resources.ApplyResources(Me.BarometricPressureLabel, "BarometricPressureLabel")
        Me.BarometricPressureLabel.Name = "BarometricPressureLabel"
        '
        'ElevationLabel
        '
        resources.ApplyResources(Me.ElevationLabel, "ElevationLabel")
        Me.ElevationLabel.Name = "ElevationLabel"
        '
        'BPTextBox
        '
        resources.ApplyResources(Me.BPTextBox, "BPTextBox")
        Me.BPTextBox.Name = "BPTextBox"
        '
        'ELTextBox
        '
        resources.ApplyResources(Me.ELTextBox, "ELTextBox")
        Me.ELTextBox.Name = "ELTextBox"
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        '
        'CheckBP
        '
        resources.ApplyResources(Me.CheckBP, "CheckBP")
        Me.CheckBP.Name = "CheckBP"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Button3
        '
        resources.ApplyResources(Me.Button3, "Button3")
        Me.Button3.Name = "Button3"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Button4
        '
        resources.ApplyResources(Me.Button4, "Button4")
        Me.Button4.Name = "Button4"
        '
        'MainMenu2
        '
        resources.ApplyResources(Me.MainMenu2, "MainMenu2")
        '
        'SetBP
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckBP)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ELTextBox)
        Me.Controls.Add(Me.BPTextBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ElevationLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.BarometricPressureLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu2
        Me.MinimizeBox = False
        Me.Name = "SetBP"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents MainMenu2 As System.Windows.Forms.MainMenu
End Class
