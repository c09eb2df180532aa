''' <summary>The GPS fix written beside each snapshot row while a GPS is active.</summary>
Public Class GPSForm
    Inherits Form

    Friend ReadOnly UTCTimeLabel, LatitudeLabel, LongitudeLabel As Label

    Public Sub New()
        SetUpDialog(Me, "GPS", 240, 90)
        UTCTimeLabel = Place(Me, New Label, 12, 10, 216, 20)
        LatitudeLabel = Place(Me, New Label, 12, 35, 216, 20)
        LongitudeLabel = Place(Me, New Label, 12, 60, 216, 20)
    End Sub
End Class
