<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container()
        Me.mantaPort = New System.IO.Ports.SerialPort(Me.components)
        Me.Response = New System.Windows.Forms.TextBox()
        Me.TokenText = New System.Windows.Forms.TextBox()
        Me.UIDText = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LogoBox = New System.Windows.Forms.PictureBox()
        Me.CurCoefSetLbl = New System.Windows.Forms.Label()
        Me.LicenceEdit = New System.Windows.Forms.TextBox()
        Me.SNEdit = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.OnlineUpdateBtn = New System.Windows.Forms.Button()
        Me.UploadBtn = New System.Windows.Forms.Button()
        Me.CoefSubCatList = New System.Windows.Forms.ListView()
        Me.Description = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CoefCatCombo = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.LogoBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Response
        '
        Me.Response.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Response.Location = New System.Drawing.Point(9, 232)
        Me.Response.Multiline = True
        Me.Response.Name = "Response"
        Me.Response.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Response.Size = New System.Drawing.Size(571, 108)
        Me.Response.TabIndex = 25
        Me.Response.Visible = False
        '
        'TokenText
        '
        Me.TokenText.Location = New System.Drawing.Point(15, 447)
        Me.TokenText.Name = "TokenText"
        Me.TokenText.Size = New System.Drawing.Size(248, 20)
        Me.TokenText.TabIndex = 26
        Me.TokenText.Visible = False
        '
        'UIDText
        '
        Me.UIDText.Location = New System.Drawing.Point(269, 447)
        Me.UIDText.Name = "UIDText"
        Me.UIDText.Size = New System.Drawing.Size(284, 20)
        Me.UIDText.TabIndex = 28
        Me.UIDText.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ComboBox2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.ComboBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(609, 82)
        Me.GroupBox1.TabIndex = 30
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Selratec"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(379, 28)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(219, 13)
        Me.Label10.TabIndex = 31
        Me.Label10.Text = "Please select the port your Turb sensor is on."
        Me.Label10.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(135, 28)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(337, 13)
        Me.Label9.TabIndex = 30
        Me.Label9.Text = "Please select your Selratec from the Drop Down list and click Connect."
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(371, 44)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 28
        Me.Button4.Text = "Refresh"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(516, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "Turb Port"
        Me.Label2.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(150, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Selratec Port"
        '
        'ComboBox2
        '
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9"})
        Me.ComboBox2.Location = New System.Drawing.Point(573, 46)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(25, 21)
        Me.ComboBox2.TabIndex = 25
        Me.ComboBox2.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(290, 44)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 24
        Me.Button1.Text = "Connect"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(215, 46)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(69, 21)
        Me.ComboBox1.TabIndex = 23
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LogoBox)
        Me.GroupBox2.Controls.Add(Me.CurCoefSetLbl)
        Me.GroupBox2.Controls.Add(Me.LicenceEdit)
        Me.GroupBox2.Controls.Add(Me.SNEdit)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.OnlineUpdateBtn)
        Me.GroupBox2.Controls.Add(Me.UploadBtn)
        Me.GroupBox2.Controls.Add(Me.CoefSubCatList)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.CoefCatCombo)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 100)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(609, 219)
        Me.GroupBox2.TabIndex = 32
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Algorithms"
        '
        'LogoBox
        '
        Me.LogoBox.BackColor = System.Drawing.Color.Transparent
        Me.LogoBox.Image = Global.ObbeRa.My.Resources.Resources.logo_med_ps_back_flat_half
        Me.LogoBox.InitialImage = Nothing
        Me.LogoBox.Location = New System.Drawing.Point(23, 93)
        Me.LogoBox.Name = "LogoBox"
        Me.LogoBox.Size = New System.Drawing.Size(207, 97)
        Me.LogoBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.LogoBox.TabIndex = 33
        Me.LogoBox.TabStop = False
        '
        'CurCoefSetLbl
        '
        Me.CurCoefSetLbl.AutoSize = True
        Me.CurCoefSetLbl.Location = New System.Drawing.Point(45, 250)
        Me.CurCoefSetLbl.Name = "CurCoefSetLbl"
        Me.CurCoefSetLbl.Size = New System.Drawing.Size(0, 13)
        Me.CurCoefSetLbl.TabIndex = 47
        '
        'LicenceEdit
        '
        Me.LicenceEdit.Location = New System.Drawing.Point(257, 17)
        Me.LicenceEdit.Name = "LicenceEdit"
        Me.LicenceEdit.Size = New System.Drawing.Size(174, 20)
        Me.LicenceEdit.TabIndex = 46
        '
        'SNEdit
        '
        Me.SNEdit.Location = New System.Drawing.Point(77, 17)
        Me.SNEdit.Name = "SNEdit"
        Me.SNEdit.Size = New System.Drawing.Size(127, 20)
        Me.SNEdit.TabIndex = 45
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(223, 20)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(28, 13)
        Me.Label14.TabIndex = 44
        Me.Label14.Text = "Key:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(45, 20)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(25, 13)
        Me.Label13.TabIndex = 43
        Me.Label13.Text = "SN:"
        '
        'OnlineUpdateBtn
        '
        Me.OnlineUpdateBtn.Location = New System.Drawing.Point(451, 14)
        Me.OnlineUpdateBtn.Name = "OnlineUpdateBtn"
        Me.OnlineUpdateBtn.Size = New System.Drawing.Size(147, 23)
        Me.OnlineUpdateBtn.TabIndex = 40
        Me.OnlineUpdateBtn.Text = "Download Algorithms"
        Me.OnlineUpdateBtn.UseVisualStyleBackColor = True
        '
        'UploadBtn
        '
        Me.UploadBtn.Enabled = False
        Me.UploadBtn.Location = New System.Drawing.Point(348, 178)
        Me.UploadBtn.Name = "UploadBtn"
        Me.UploadBtn.Size = New System.Drawing.Size(165, 23)
        Me.UploadBtn.TabIndex = 42
        Me.UploadBtn.Text = "Upload Selected to Selratec"
        Me.UploadBtn.UseVisualStyleBackColor = True
        '
        'CoefSubCatList
        '
        Me.CoefSubCatList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Description})
        Me.CoefSubCatList.FullRowSelect = True
        Me.CoefSubCatList.GridLines = True
        Me.CoefSubCatList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.CoefSubCatList.HideSelection = False
        Me.CoefSubCatList.Location = New System.Drawing.Point(274, 54)
        Me.CoefSubCatList.MultiSelect = False
        Me.CoefSubCatList.Name = "CoefSubCatList"
        Me.CoefSubCatList.Size = New System.Drawing.Size(324, 109)
        Me.CoefSubCatList.TabIndex = 41
        Me.CoefSubCatList.UseCompatibleStateImageBehavior = False
        Me.CoefSubCatList.View = System.Windows.Forms.View.List
        '
        'Description
        '
        Me.Description.Width = 0
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(39, 54)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(31, 13)
        Me.Label12.TabIndex = 40
        Me.Label12.Text = "Type"
        '
        'CoefCatCombo
        '
        Me.CoefCatCombo.Enabled = False
        Me.CoefCatCombo.FormattingEnabled = True
        Me.CoefCatCombo.Location = New System.Drawing.Point(76, 54)
        Me.CoefCatCombo.Name = "CoefCatCombo"
        Me.CoefCatCombo.Size = New System.Drawing.Size(174, 21)
        Me.CoefCatCombo.TabIndex = 39
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(638, 318)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.UIDText)
        Me.Controls.Add(Me.TokenText)
        Me.Controls.Add(Me.Response)
        Me.Name = "Form1"
        Me.Text = "ObbeRa"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.LogoBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents mantaPort As IO.Ports.SerialPort
    Friend WithEvents Response As TextBox
    Friend WithEvents TokenText As TextBox
    Friend WithEvents UIDText As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Button4 As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents Button1 As Button
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents UploadBtn As Button
    Friend WithEvents CoefSubCatList As ListView
    Friend WithEvents Description As ColumnHeader
    Friend WithEvents Label12 As Label
    Friend WithEvents CoefCatCombo As ComboBox
    Friend WithEvents OnlineUpdateBtn As Button
    Friend WithEvents LicenceEdit As TextBox
    Friend WithEvents SNEdit As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents CurCoefSetLbl As Label
    Friend WithEvents LogoBox As PictureBox
End Class
