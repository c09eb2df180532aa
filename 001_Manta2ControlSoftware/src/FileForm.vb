''' <summary>
''' The probe's logged files, from the "dir" reply: download the chosen ones into the export
''' folder, view one, or delete them. Main's WriteFile saves each file and asks for the next.
''' </summary>
Public Class FileForm
    Inherits Form

    ''' <summary>
    ''' The first OnLoad sets this flag. While it stays set, later loads skip the set-up there.
    ''' </summary>
    Public alreadyShowing As Boolean = False
    ''' <summary>When set, all files are downloaded as soon as the listing arrives.</summary>
    Public exportAll As Boolean = False
    Public bytesReceived As Integer = 0
    ''' <summary>
    ''' bytesReceived and currentFileNo are reset when a download starts, and only SetFileLabel
    ''' shows them here. currentFileNo counts from zero.
    ''' </summary>
    Public currentFileNo As Integer = 0
    Friend ReadOnly ListView1 As ListView
    Private ReadOnly FileLabel As Label
    Private WithEvents DownloadButton, ViewButton, DeleteButton As Button
    ' The names chosen before the list was last cleared, chosen again by ReselectFiles.
    Private chosenNames As New List(Of String)
    ''' <summary>
    ''' OnLoad copies exportAll into this flag. ReselectFiles clears it once a non-empty listing has
    ''' been exported, so the export runs only for the first listing with files.
    ''' </summary>
    Private exportPending As Boolean = False

    Public Sub New()
        SetUpDialog(Me, "Manage Selratec Files", 420, 330)
        ListView1 = Place(Me, New ListView With {.View = View.Details, .FullRowSelect = True, .HideSelection = False}, 12, 12, 396, 230)
        ListView1.Columns.Add("File", 250)
        ListView1.Columns.Add("Size", 120)
        FileLabel = Place(Me, New Label, 12, 250, 396, 20)
        DownloadButton = PlaceButton(Me, "Download", DialogResult.None, 12, 285)
        ViewButton = PlaceButton(Me, "View", DialogResult.None, 112, 285)
        DeleteButton = PlaceButton(Me, "Delete", DialogResult.None, 212, 285)
        CancelButton = PlaceButton(Me, "Close", DialogResult.Cancel, 318, 285)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If Not alreadyShowing Then
            alreadyShowing = True
            exportPending = exportAll
            SetFileLabel()
        End If
    End Sub

    Public Sub InitFileList()
        ' The selection is saved by name before the items are cleared, because the items
        ' themselves are discarded. ReselectFiles matches the new items against these names.
        chosenNames = (From item As ListViewItem In ListView1.SelectedItems Select item.Text).ToList()
        ListView1.Items.Clear()
    End Sub

    Public Sub AddToFileList(ByVal itemToAdd As ListViewItem)
        ' A clone is added because a ListViewItem can belong to only one ListView at a time.
        ListView1.Items.Add(CType(itemToAdd.Clone, ListViewItem))
    End Sub

    ''' <summary>Adds a "name,size" line of the dir reply.</summary>
    Public Sub AddToFileList(ByVal fileDetails As String)
        ' A line split on Main.DATADELIMITER into fewer than two fields, such as a blank line,
        ' adds nothing.
        Dim fields() As String = fileDetails.Trim().Split(Main.DATADELIMITER)
        If fields.Length >= 2 Then ListView1.Items.Add(New ListViewItem(New String() {fields(0).Trim(), fields(1).Trim()}))
    End Sub

    Public Sub ReselectFiles()
        SetFileLabel()
        For Each item As ListViewItem In ListView1.Items
            ' Every item is set, so an item whose name was not saved ends up deselected.
            item.Selected = chosenNames.Contains(item.Text)
        Next
        ' When an export is pending, the whole listing is selected and downloaded. An empty
        ' listing keeps exportPending set for the next one.
        If exportPending And ListView1.Items.Count > 0 Then
            exportPending = False
            For Each item As ListViewItem In ListView1.Items
                item.Selected = True
            Next
            GetChosenFiles(False)
        End If
    End Sub

    Public Sub RedrawGraphs()
        For Each c As Control In Me.Controls
            c.Refresh()
        Next
    End Sub

    Public Sub SetFileLabel()
        ' During a transfer the label shows progress: for example, currentFileNo 0 and
        ' bytesReceived 512 give "(file 1): 512 bytes". Otherwise it shows how many files are
        ' listed.
        If Main.receivingFiles Then
            FileLabel.Text = "Receiving " & Main.savedFileName & " (file " & (currentFileNo + 1) & "): " & bytesReceived & " bytes"
        Else
            FileLabel.Text = ListView1.Items.Count & " files on the Selratec"
        End If
    End Sub

    ''' <summary>Asks the probe for the chosen files, one getfile at a time.</summary>
    Private Sub GetChosenFiles(ByVal viewing As Boolean)
        If ListView1.SelectedItems.Count = 0 Then
            MessageBox.Show("Choose a file first.")
            Exit Sub
        End If
        ' Only a download needs the export folder. If SetExportFileLocation returns False, nothing
        ' is requested.
        If Not viewing AndAlso Not Main.SetExportFileLocation(Main.savedSettings.exportFolderLocation) Then Exit Sub
        ' Selected names are joined with spaces, so choosing A.CSV and B.CSV gives "A.CSV B.CSV",
        ' and the first file, A.CSV, is requested. Viewing keeps only the first selected name.
        Dim names As String = String.Join(" ", (From item As ListViewItem In ListView1.SelectedItems Select item.Text).ToArray())
        If viewing Then names = ListView1.SelectedItems(0).Text
        Main.stringOfFilesToGet = names
        Main.savedFileName = names.Split(" "c)(0)
        Main.viewingFiles = viewing
        Main.receivingFiles = True
        currentFileNo = 0
        bytesReceived = 0
        SetFileLabel()
        ' The request is sent only after Main's flags and the counters are set, so they are in
        ' place before any reply arrives.
        Main.SendSerialData("getfile " & Main.savedFileName)
    End Sub

    Private Sub DownloadButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DownloadButton.Click
        GetChosenFiles(False)
    End Sub

    Private Sub ViewButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewButton.Click
        GetChosenFiles(True)
    End Sub

    Private Sub DeleteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteButton.Click
        If ListView1.SelectedItems.Count = 0 Then
            MessageBox.Show("Choose a file first.")
            Exit Sub
        End If
        Dim commands As String = ""
        For Each item As ListViewItem In ListView1.SelectedItems
            commands &= "delete " & item.Text & "|"
        Next
        ' Each selected file becomes a "delete" entry in Main's pipe-separated queue, which ends
        ' with "dir" to refresh the listing. For files A and B the queue is "delete A|delete
        ' B|dir".
        Main.commandsToExecute = commands & "dir"
        ' The queue always contains a pipe, because at least one file is selected, so only the
        ' first delete is sent here. ExecuteAsyncCommands pops each delete on its reply and sends
        ' the next one.
        Main.SendSerialData(Main.commandsToExecute.Substring(0, Main.commandsToExecute.IndexOf("|")))
    End Sub
End Class
