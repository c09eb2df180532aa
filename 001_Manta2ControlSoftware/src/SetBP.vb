''' <summary>
''' Dialog for setting a BP value, either typed in directly, computed from an elevation through a
''' quadratic fit, or requested from the device through Main's serial link. Typing in either text
''' box recomputes the other one, and SetBPTextBox fills the BP box from a reply string. OK and
''' Cancel close the form with the matching DialogResult for the caller to read.
''' </summary>
Public Class SetBP
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Dim Painted As Boolean
    Public bpExpected As Boolean = False
    ''' <summary>
    ''' Raises bpExpected and records "BP BP" in Main.commandsToExecute before sending it. Failures
    ''' are logged as events rather than rethrown.
    ''' </summary>
    Private Sub CheckBP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBP.Click
        Try
            bpExpected = True
            Main.commandsToExecute = "BP BP"
            Main.SendSerialData("BP BP")

        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Try
            bpExpected = True
            Main.SendSerialData("BP")
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
        End Try
    End Sub

    ''' <summary>
    ''' With no "&gt;", takes everything after "=". With "&gt;" but no "err", takes the text between
    ''' "=" and "&gt;", so "BP=755.2&gt;" gives "755.2". Otherwise takes the last space-separated
    ''' word.
    ''' </summary>
    Public Sub SetBPTextBox(ByVal value As String)
        If (value.IndexOf(">") = -1) Then
            BPTextBox.Text = value.Substring(value.IndexOf("=") + 1).Trim()
        ElseIf (value.IndexOf("err") = -1) Then
            BPTextBox.Text = value.Substring(value.IndexOf("=") + 1, value.IndexOf(">") - (value.IndexOf("=") + 1)).Trim()
        Else
            BPTextBox.Text = value.Substring(value.LastIndexOf(" ") + 1).Trim()
        End If
    End Sub

    Private Sub SetBP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The check button works only on units that report a depth sensor.
        If (Main.hasDepthSensor) Then
            CheckBP.Enabled = True
        Else
            CheckBP.Enabled = False
        End If
    End Sub
    Private Sub ELTextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ELTextBox.KeyUp
        Try
            If ELTextBox.Text.Length > 0 And IsNumeric(ELTextBox.Text) Then
                Dim ElevationDouble As Double = CType(ELTextBox.Text, Double)
                Dim BPDouble As Double
                ' The fit gives 760 at elevation 0. For example, 1000 gives 0.3808 - 27.436 + 760
                ' = 733.3448, shown as "733.34".
                BPDouble = 3.808 * (10 ^ -7) * ElevationDouble ^ 2 - 0.027436 * ElevationDouble + 760
                BPTextBox.Text = Format(BPDouble, "0.00")
            End If
        Catch ex As InvalidCastException
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
            BPTextBox.Text = 0
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEXC)
        End Try
    End Sub

    Private Sub BPTextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BPTextBox.KeyUp
        Try
            If BPTextBox.Text.Length > 0 And IsNumeric(BPTextBox.Text) Then
                Dim BPDouble As Double = CType(BPTextBox.Text, Double)
                Dim ElevationDouble As Double
                ' Inverts the fit using the smaller quadratic root, so 733.3448 maps back to about
                ' 1000. A BP below about 265.8 makes the square-root argument negative, and the
                ' result becomes NaN.
                ElevationDouble = (0.027436 - ((7.52734 * 10 ^ -4) - ((1.5232 * 10 ^ -6) * (760 - BPDouble))) ^ (1 / 2)) / (7.616 * 10 ^ -7)
                ELTextBox.Text = Format(ElevationDouble, "0.00")
            End If
        Catch ex As InvalidCastException
            Main.HandleError(Me.Name, ex, Main.LOGASEVENT)
            ELTextBox.Text = 0
        Catch Ex As Exception
            Main.HandleError(Me.Name, Ex, Main.LOGASEXC)
        End Try
    End Sub
End Class
