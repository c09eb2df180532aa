<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalibrateSubForm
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalibrateSubForm))
        Me.CalValText = New System.Windows.Forms.TextBox
        Me.HelpMeButton = New System.Windows.Forms.Button
        Me.OKButton = New System.Windows.Forms.Button
        Me.LabelTop = New System.Windows.Forms.Label
        Me.LabelCancer = New System.Windows.Forms.Label
        Me.LabelEquator = New System.Windows.Forms.Label
        Me.LabelCapricorn = New System.Windows.Forms.Label
        Me.LabelBottom = New System.Windows.Forms.Label
        Me.CurValText = New System.Windows.Forms.TextBox
        Me.Text2 = New System.Windows.Forms.Label
        Me.QuitButton = New System.Windows.Forms.Button
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.Text1 = New System.Windows.Forms.Label
        Me.BPButton = New System.Windows.Forms.Button
        Me.SRForBPText = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'CalValText
        '
        resources.ApplyResources(Me.CalValText, "CalValText")
        Me.CalValText.Name = "CalValText"
        '
        'HelpMeButton
        '
        resources.ApplyResources(Me.HelpMeButton, "HelpMeButton")
        Me.HelpMeButton.Name = "HelpMeButton"
        '
        'OKButton
        '
        resources.ApplyResources(Me.OKButton, "OKButton")
        Me.OKButton.Name = "OKButton"
        '
        'LabelTop
        '
        resources.ApplyResources(Me.LabelTop, "LabelTop")
        Me.LabelTop.Name = "LabelTop"
        '
        'LabelCancer
        '
        resources.ApplyResources(Me.LabelCancer, "LabelCancer")
        Me.LabelCancer.Name = "LabelCancer"
        '
        'LabelEquator
        '
        resources.ApplyResources(Me.LabelEquator, "LabelEquator")
        Me.LabelEquator.Name = "LabelEquator"
        '
        'LabelCapricorn
        '
        resources.ApplyResources(Me.LabelCapricorn, "LabelCapricorn")
        Me.LabelCapricorn.Name = "LabelCapricorn"
        '
        'LabelBottom
        '
        resources.ApplyResources(Me.LabelBottom, "LabelBottom")
        Me.LabelBottom.Name = "LabelBottom"
        '
        'CurValText
        '
        resources.ApplyResources(Me.CurValText, "CurValText")
        Me.CurValText.Name = "CurValText"
        Me.CurValText.ReadOnly = True
        '
        'Text2
        '
        resources.ApplyResources(Me.Text2, "Text2")
        Me.Text2.Name = "Text2"
        '
        'QuitButton
        '
        resources.ApplyResources(Me.QuitButton, "QuitButton")
        Me.QuitButton.Name = "QuitButton"
        '
        'MainMenu1
        '
        resources.ApplyResources(Me.MainMenu1, "MainMenu1")
        '
        'Text1
        '
        resources.ApplyResources(Me.Text1, "Text1")
        Me.Text1.Name = "Text1"
        '
        'BPButton
        '
        resources.ApplyResources(Me.BPButton, "BPButton")
        Me.BPButton.Name = "BPButton"
        '
        'SRForBPText
        '
        resources.ApplyResources(Me.SRForBPText, "SRForBPText")
        Me.SRForBPText.Name = "SRForBPText"
        Me.SRForBPText.ReadOnly = True
        '
        'CalibrateSubForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ControlBox = False
        Me.Controls.Add(Me.SRForBPText)
        Me.Controls.Add(Me.BPButton)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.QuitButton)
        Me.Controls.Add(Me.Text2)
        Me.Controls.Add(Me.CurValText)
        Me.Controls.Add(Me.LabelBottom)
        Me.Controls.Add(Me.LabelCapricorn)
        Me.Controls.Add(Me.LabelEquator)
        Me.Controls.Add(Me.LabelCancer)
        Me.Controls.Add(Me.LabelTop)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.HelpMeButton)
        Me.Controls.Add(Me.CalValText)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Name = "CalibrateSubForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CalValText As System.Windows.Forms.TextBox
    Friend WithEvents HelpMeButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents LabelTop As System.Windows.Forms.Label
    Friend WithEvents LabelCancer As System.Windows.Forms.Label
    Friend WithEvents LabelEquator As System.Windows.Forms.Label
    Friend WithEvents LabelCapricorn As System.Windows.Forms.Label
    Friend WithEvents LabelBottom As System.Windows.Forms.Label
    Friend WithEvents CurValText As System.Windows.Forms.TextBox
    Friend WithEvents Text2 As System.Windows.Forms.Label
    Friend WithEvents QuitButton As System.Windows.Forms.Button
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Text1 As System.Windows.Forms.Label
    Friend WithEvents BPButton As System.Windows.Forms.Button
    Friend WithEvents SRForBPText As System.Windows.Forms.TextBox
End Class
