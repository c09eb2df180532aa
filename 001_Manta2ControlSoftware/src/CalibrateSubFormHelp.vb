''' <summary>Shows the help text for the current calibration step.</summary>
Public Class CalibrateSubFormHelp
    Inherits Form

    Private ReadOnly helpLabel As Label

    Public Sub New()
        SetUpDialog(Me, "Calibration Help", 420, 260)
        helpLabel = Place(Me, New Label, 12, 12, 396, 196)
        AcceptButton = PlaceButton(Me, "OK", DialogResult.OK, 165, 220)
    End Sub

    ''' <summary>
    ''' The property keeps no copy of its own: it reads and writes the help label's text directly,
    ''' so a new value shows at once, even while the box is open.
    ''' </summary>
    Public Property myLabel As String
        Get
            Return helpLabel.Text
        End Get
        Set(ByVal value As String)
            helpLabel.Text = value
        End Set
    End Property
End Class
