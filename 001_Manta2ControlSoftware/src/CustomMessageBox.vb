''' <summary>
''' The program's own message box: two lines, an optional help text, OK and Cancel. Show leaves it
''' open beside the main window; with autoClose it closes by itself after a moment.
''' </summary>
Public Class CustomMessageBox
    Inherits Form

    Public autoClose As Boolean = False
    ''' <summary>Set once an error has been shown; DiscoveryForm shows no more while it is set.</summary>
    Public ShowedError As Boolean = False
    Public HelpText As String = ""
    Private ReadOnly label1Box As Label
    Private ReadOnly label2Box As Label
    Private WithEvents HelpButton1, OKButton1, CancelButton1 As Button
    Private WithEvents closeTimer As New Timer With {.Interval = 2500}

    Public Sub New()
        SetUpDialog(Me, "Selratec", 360, 120)
        label1Box = Place(Me, New Label, 12, 12, 336, 20)
        label2Box = Place(Me, New Label, 12, 36, 336, 20)
        OKButton1 = PlaceButton(Me, "OK", DialogResult.OK, 62, 80)
        CancelButton1 = PlaceButton(Me, "Cancel", DialogResult.Cancel, 162, 80)
        AcceptButton = OKButton1
        CancelButton = CancelButton1
        HelpButton1 = Place(Me, New Button, 262, 80, 60, 28, "Help")
    End Sub

    Public Property Line1 As String
        Get
            Return label1Box.Text
        End Get
        Set(ByVal value As String)
            label1Box.Text = value
        End Set
    End Property

    Public Property Line2 As String
        Get
            Return label2Box.Text
        End Get
        Set(ByVal value As String)
            label2Box.Text = value
        End Set
    End Property

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        HelpButton1.Visible = Not String.IsNullOrEmpty(HelpText)
        closeTimer.Enabled = Visible And autoClose
    End Sub

    Private Sub closeTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles closeTimer.Tick
        closeTimer.Stop()
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>A box opened with Show is closed here; ShowDialog closes on the button's DialogResult.</summary>
    Private Sub Buttons_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton1.Click, CancelButton1.Click
        If Not Modal Then Close()
    End Sub

    Private Sub HelpButton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpButton1.Click
        MessageBox.Show(HelpText, Text)
    End Sub
End Class
