''' <summary>
''' Holds up to 33 graph controls in a fixed array, one per sensor parameter, and lays them out
''' either in wrapping rows or in a single horizontal strip, depending on the window width and a
''' vertical scroll bar. SetUpGraph builds a graph in a slot, parses its scale and adds it to the
''' form, while InitGraphs removes and disposes every slot before a new set is built. PlaceGraphs
''' runs again on load, on scroll and when a resize ends. It treats the scroll bar's Value as the
''' first slot shown and its Maximum, taken from Main.numberOfSensorParams, as the last slot shown.
''' </summary>
Public Class Graphs
    Public IsGraphInitialized As Boolean = False
    Public firstTimeLoaded As Boolean = True
    Public currentStart As Integer = 1
    Public graphArrayFull As Boolean = False
    Public GraphArray(32) As Graph
    Public Sub SetUpGraph(ByVal index As Integer, ByVal nameString As String, ByVal scale As String)
        Try
            ' Slots run from 0 to 32, so higher indexes are ignored without logging, and a
            ' negative index throws into the outer handler.
            If index > 32 Then
                Exit Sub
            End If
            GraphArray(index) = New Graph
            GraphArray(index).sensorTitle = nameString

            ' The scale text is tried three ways. For "12.5 mV", the full text and "12.5 m" (last
            ' character dropped) fail, and the first four characters "12.5" parse. If all three
            ' fail, the scale falls back to 2. The probe writes it with a dot, whatever the culture.
            Try
                GraphArray(index).scalingFactor = Convert.ToDecimal(scale, Globalization.CultureInfo.InvariantCulture)
            Catch ex As Exception
                Try
                    If scale.Length > 0 Then
                        scale = scale.Substring(0, scale.Length - 1)
                        GraphArray(index).scalingFactor = Convert.ToDecimal(scale, Globalization.CultureInfo.InvariantCulture)
                    Else
                        ' For an empty scale the error is logged, no scale is set, and the graph
                        ' is still added below.
                        Main.HandleError(nameString, ex, Main.LOGASEXC)
                    End If
                Catch ex2 As Exception
                    Try
                        If scale.Length > 0 Then

                            ' The text has already lost its last character here, and if fewer than
                            ' four characters remain Substring throws and the fallback of 2 is
                            ' used; for example "1mV" becomes "1m" and ends at 2.
                            scale = scale.Substring(0, 4)
                            GraphArray(index).scalingFactor = Convert.ToDecimal(scale, Globalization.CultureInfo.InvariantCulture)
                        Else
                            Main.HandleError(nameString, ex2, Main.LOGASEXC)
                        End If
                    Catch ex3 As Exception
                        GraphArray(index).scalingFactor = 2
                    End Try
                End Try
            End Try
            Me.Controls.Add(GraphArray(index))
            ' The flag is set once any graph is added and is not cleared by InitGraphs.
            IsGraphInitialized = True
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEXC)
        End Try


    End Sub
    Public Sub InitGraphs()
        Try
            currentStart = 0
            For i As Integer = 0 To GraphArray.Length - 1
                ' Emptying every slot leaves slot 0 as Nothing, so the next PlaceGraphs takes its
                ' hide-all branch.
                Me.Controls.Remove(GraphArray(i))
                GraphArray(i)?.Dispose()
                GraphArray(i) = Nothing
            Next
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEXC)
        End Try

    End Sub
    Public Sub RedrawGraphs()
        Try

            ' Every child control is refreshed, including the scroll bar and the button.
            For Each ctrl As Control In Me.Controls
                ctrl.Refresh()
            Next
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEXC)
        End Try
    End Sub

    Private Sub Graphs_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub Graphs_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A user's close only hides the window, so its graphs stay set up.
        e.Cancel = e.CloseReason = CloseReason.UserClosing
        Me.Hide()
    End Sub

    Private Sub Graphs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            VScrollBar1.Minimum = 0
            VScrollBar1.SmallChange = 1
            VScrollBar1.LargeChange = 2
            ' PlaceGraphs uses Maximum as the last slot index, and with LargeChange 2 the user can
            ' scroll Value up to Maximum minus 1.
            VScrollBar1.Maximum = Main.numberOfSensorParams
            VScrollBar1.Value = 0
            Call PlaceGraphs()
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEXC)
        End Try
    End Sub
    Private Sub Graphs_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        ' A click in the top-right 40 by 20 pixel corner of the form hides the window.
        If e.X > (Me.Width - 40) And e.Y < 20 Then
            Me.Hide()
        End If

    End Sub

    Private Sub Graphs_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

    End Sub

    Private Sub VScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        Try
            Call PlaceGraphs()
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEXC)
        End Try

    End Sub
    Private Sub PlaceGraphs()
        Try
            Dim row As Integer = 0
            Dim column As Integer = 0
            If GraphArray(0) Is Nothing = True Then
                For i As Integer = 0 To VScrollBar1.Maximum
                    GraphArray(i)?.Hide()
                Next
            ElseIf (GraphArray(0).Width * (VScrollBar1.Maximum + 20)) > Me.Width Then
                ' Slots before the scroll position are hidden, so scrolling moves the grid's start
                ' forward.
                For i As Integer = 0 To VScrollBar1.Value - 1
                    GraphArray(i).Hide()
                Next
                For i As Integer = VScrollBar1.Value To VScrollBar1.Maximum
                    ' With 200-pixel graphs on a 650-pixel form, columns 0 to 2 fit (200, 400,
                    ' 600), and the fourth graph goes to the wrap branch.
                    If ((column + 1) * (GraphArray(0).Width)) < Me.Width Then
                        GraphArray(i).Location = New System.Drawing.Point(((column * GraphArray(0).Width) + 5), (row * GraphArray(0).Height) + 9)
                        GraphArray(i).Show()
                        column += 1
                    ElseIf (GraphArray(0).Width - 20) > Me.Width Then
                        GraphArray(i).Location = New System.Drawing.Point(((column * GraphArray(0).Width) + 5), (row * GraphArray(0).Height) + 9)
                        GraphArray(i).Show()
                        row += 1
                        column = 0
                    Else
                        row += 1
                        ' The wrapped graph takes column 0 of the new row, so column is set to 1
                        ' for the next graph.
                        column = 1

                        GraphArray(i).Location = New System.Drawing.Point(((0 * GraphArray(0).Width) + 5), (row * GraphArray(0).Height) + 9)
                        GraphArray(i).Show()
                    End If
                Next
            Else
                For i As Integer = 0 To VScrollBar1.Maximum
                    ' Slot Value sits at x = 5, and earlier slots move to negative x, off the left
                    ' edge.
                    GraphArray(i).Location = New System.Drawing.Point(((i - VScrollBar1.Value) * GraphArray(0).Width + 5), 9)
                    GraphArray(i).Show()
                Next
            End If
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEXC)
        End Try
    End Sub

    ''' <summary>
    ''' Layout is redone only once dragging stops, not during each size change.
    ''' </summary>
    Private Sub Graphs_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        Try
            Call PlaceGraphs()
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEXC)
        End Try

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Hide()
    End Sub
End Class
