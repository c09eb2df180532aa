''' <summary>
''' One parameter's graph in the Graphs window: its title and the rolling line of its last values.
''' dataSet is a ring of NUMOFPOINTS + 1 values that Main writes at Graphs.currentStart.
''' </summary>
Public Class Graph
    Inherits UserControl

    Public NUMOFPOINTS As Integer = 100
    Public dataSet(NUMOFPOINTS) As Decimal
    Public sensorTitle As String = ""
    Public scalingFactor As Decimal = 2

    Public Sub New()
        Me.Size = New Size(220, 140)
        Me.BackColor = Color.White
        Me.BorderStyle = BorderStyle.FixedSingle
        Me.DoubleBuffered = True
    End Sub

    ''' <summary>The values written so far, oldest first.</summary>
    Private Function Points() As List(Of Decimal)
        Dim values As New List(Of Decimal)
        If Graphs.graphArrayFull Then
            For i As Integer = 0 To NUMOFPOINTS
                values.Add(dataSet((Graphs.currentStart + i) Mod (NUMOFPOINTS + 1)))
            Next
        Else
            For i As Integer = 0 To Math.Min(Graphs.currentStart, NUMOFPOINTS + 1) - 1
                values.Add(dataSet(i))
            Next
        End If
        Return values
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.DrawString(sensorTitle, Me.Font, Brushes.Black, 2, 2)
        Dim values As List(Of Decimal) = Points()
        If values.Count = 0 Then Exit Sub
        Dim low As Decimal = values.Min()
        ' The span is at least the scaling factor, so a steady value draws as a flat line.
        Dim span As Decimal = Math.Max(values.Max() - low, Math.Abs(scalingFactor))
        If span = 0 Then span = 1
        Dim top As Integer = 20
        Dim plotHeight As Integer = Me.ClientSize.Height - top - 4
        Dim dx As Single = CSng((Me.ClientSize.Width - 4) / Math.Max(NUMOFPOINTS, 1))
        e.Graphics.DrawString(values(values.Count - 1).ToString(), Me.Font, Brushes.Blue, Me.ClientSize.Width - 70, 2)
        Dim line(values.Count - 1) As PointF
        For i As Integer = 0 To values.Count - 1
            line(i) = New PointF(2 + i * dx, CSng(top + plotHeight * (1 - (values(i) - low) / span)))
        Next
        If line.Length > 1 Then
            e.Graphics.DrawLines(Pens.Blue, line)
        Else
            e.Graphics.FillRectangle(Brushes.Blue, line(0).X, line(0).Y - 1, 2, 2)
        End If
    End Sub
End Class
