' Dialog that lets the user either pick an existing log file from a list filled one row at a time
' by callers, or name a new one. A pick leaves the name in chosenFile and closes with DialogResult
' OK, while Cancel leaves chosenFile unchanged. Callers empty the list with InitExistingFileList,
' then add rows through either AddToExistingFileList overload. Creating a new log also stores a
' two-part command in Main.commandsToExecute and sends only its first part over serial.
Option Explicit On

Public Class NewMantaLog
    Private Painted As Boolean

    ''' <summary>
    ''' Holds the selected or newly created file name, set just before the dialog closes with OK.
    ''' </summary>
    Public chosenFile As String

    'redraws to stop annoying repaint issues
    Public Sub RedrawGraphs()
        For Each c As Control In Me.Controls
            Me.ListView1.Update()
            c.Refresh()
        Next

    End Sub

    Public Sub InitExistingFileList()

        ListView1.Items.Clear()
        ListView1.Update()

    End Sub

    ''' <summary>
    ''' Adds a clone so the caller's item is not shared with this list, since a ListViewItem can
    ''' belong to only one ListView at a time.
    ''' </summary>
    Public Sub AddToExistingFileList(ByVal itemToAdd As ListViewItem)
        Try
            Try
                Dim item1 As New ListViewItem
                item1 = itemToAdd.Clone
                ListView1.Items.Add(item1)
            Catch ex As Exception
                Dim item1 As New ListViewItem
                item1 = itemToAdd.Clone
                ListView1.Items.Add(item1)
            End Try
        Catch ex As Exception
            Main.HandleError(ex.Message, ex, Main.LOGASEVENT)
        End Try
    End Sub

    ''' <summary>
    ''' Splits one delimited line and shows its first two fields in the first two columns. A line
    ''' with fewer than two fields throws, which logs the error, sends dir to request a fresh
    ''' listing and empties the list so the reply can refill it.
    ''' </summary>
    Public Sub AddToExistingFileList(ByVal filedetailsToAdd As String)
        Try
            Try
                Dim myItems As String()
                myItems = filedetailsToAdd.Split(Main.DATADELIMITER)
                Dim item1 As New ListViewItem(New String() {myItems(0), myItems(1)})
                ListView1.Items.Add(item1)
            Catch ex As Exception
                Main.HandleError(ex.Message, ex, Main.LOGASEVENT)
                Main.SendSerialData("dir")
                ListView1.Items.Clear()
            End Try
        Finally

        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            If Not String.IsNullOrEmpty(TextBox1.Text) Then
                'filenames cannot be: cal.log
                If String.Equals(TextBox1.Text, "cal.log", StringComparison.CurrentCultureIgnoreCase) Then
                    MessageBox.Show("This filename is reserved.")
                    Exit Sub
                End If
                If TextBox1.Text = "cal.log" Then
                    MessageBox.Show("This filename is reserved.")
                    Exit Sub
                End If
                'no spaces in filename
                If TextBox1.Text.IndexOf(" ") <> -1 Then
                    MessageBox.Show("Filenames cannot contain spaces.")
                    Exit Sub
                End If
                'no command separator in filename
                If TextBox1.Text.IndexOf("|") <> -1 Then
                    MessageBox.Show("Filenames cannot contain '|'.")
                    Exit Sub
                End If
                'no ".log" in filename
                If Not TextBox1.Text.EndsWith(".log") Then
                    TextBox1.Text += ".log"
                End If

                ' The row matches the listing columns: name, size 0, type log, and today's date as
                ' month-day-two-digit year with no leading zeros.
                Dim item1 As New ListViewItem(New String() {TextBox1.Text, "0", "log", Month(Now()).ToString + "-" + DateAndTime.Day(Now()).ToString + "-" + (Year(Now()).ToString.Substring(2))})
                Dim i As Integer
                ' Deselects every row so that only the new row ends up selected.
                For i = 0 To ListView1.Items.Count - 1
                    ListView1.Items(i).Selected = False
                Next
                ListView1.Items.Add(item1)
                chosenFile = item1.Text
                ListView1.Update()
                item1.Selected = True
                ListView1.Focus()
                ' Only the log -on -f part before the | is sent now; the wconfig part stays in
                ' commandsToExecute.
                Main.commandsToExecute = "log -on -f " + TextBox1.Text + "|wconfig"
                Main.SendSerialData(Main.commandsToExecute.Substring(0, Main.commandsToExecute.IndexOf("|")))
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.TRACEONLY)
        End Try
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
            ' With nothing selected, SelectedIndices(0) throws; the handler logs it and the dialog
            ' stays open.
            chosenFile = ListView1.Items(ListView1.SelectedIndices(0)).Text
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.TRACEONLY)
        End Try
    End Sub

    Private Sub NewMantaLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = ""
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.TRACEONLY)
        End Try
    End Sub
End Class
