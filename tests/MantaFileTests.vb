Imports System.IO
Imports Manta2_Control_Software

' The file manager's jobs against the probe's stand-in.
Partial Public Class MantaTests
    ''' <summary>
    ''' Reads the item texts through Ui.OnUi, on the list's own thread; the tests poll this with
    ''' Ui.WaitFor until it matches what they expect.
    ''' </summary>
    Function FileNames(files As FileForm) As String()
        Return Ui.OnUi(files, Function() files.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
    End Function

    Sub ChooseAndClick(files As FileForm, name As String, button As String)
        ' Queued with BeginInvoke so the test is not held while the button's dialog is open; every
        ' item is set, so a name that matches none, such as an empty one, leaves nothing selected.
        files.BeginInvoke(Sub()
                              For Each item As ListViewItem In files.ListView1.Items
                                  item.Selected = item.Text = name
                              Next
                              files.Controls.OfType(Of Button).First(Function(b) b.Text = button).PerformClick()
                          End Sub)
    End Sub

    <Fact>
    Public Sub M15_FilesAreListedDownloadedAndDeleted()
        StartConnected()
        Click(main.ManageMantaFilesToolStripMenuItem)
        Dim files = Shown(Of FileForm)()
        ' The calibration record stays out of the list.
        Ui.WaitFor(Function() FileNames(files).SequenceEqual({"LOG001.log", "LOG002.log"}))

        ' Export to the saved folder: Yes; the save dialog keeps the file's name there.
        app.Reply = DialogResult.Yes
        app.FileName = Path.Combine(work, "LOG002.log")
        ChooseAndClick(files, "LOG002.log", "Download")
        Ui.WaitFor(Function() app.Said("All Files Written"))
        ' The getfile reply is the file's rows, each followed by CR LF, and then the prompt, so
        ' the last piece of the split is the prompt and is dropped; the saved file should hold the
        ' name line, then those rows.
        Dim rows = probe.Ask("getfile LOG002.log").Split({vbCrLf}, StringSplitOptions.None)
        Assert.Equal({"LOG002.log"}.Concat(rows.Take(rows.Length - 1)).ToArray(), File.ReadAllLines(Path.Combine(work, "LOG002.log")))

        ChooseAndClick(files, "LOG001.log", "Delete")
        Ui.WaitFor(Function() FileNames(files).SequenceEqual({"LOG002.log"}))
        ' cal.log is not counted, so one file is left after the delete.
        Ui.WaitOnUi(files, Function() files.Controls.OfType(Of Label).First().Text = "1 files on the Selratec")
        Assert.DoesNotContain("LOG001.log", probe.Ask("dir"))
    End Sub

    <Fact>
    Public Sub M15_DownloadWithNoFileChosenAsksForOne()
        StartConnected()
        Click(main.ManageMantaFilesToolStripMenuItem)
        Dim files = Shown(Of FileForm)()
        Ui.WaitFor(Function() FileNames(files).Length = 2)
        ChooseAndClick(files, "", "Download")
        Ui.WaitFor(Function() app.Said("Choose a file first."))
        Assert.DoesNotContain(probe.Received(), Function(l) l.StartsWith("getfile"))
    End Sub

    <Fact>
    Public Sub M17_CalLogOpensTheViewerWithItsRows()
        StartConnected()
        Click(main.CalRecordToolStripMenuItem)
        Dim viewer = Shown(Of ViewFile)()
        Dim rows = probe.Ask("getfile cal.log").Split({vbCrLf}, StringSplitOptions.None)
        Ui.WaitOnUi(viewer, Function() viewer.ListView1.Items.Count = rows.Length - 1)
        Assert.Equal(rows(1).Split(","c), Ui.OnUi(viewer, Function() viewer.ListView1.Items(1).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray()))
        Assert.Equal("Viewing cal.log", Ui.OnUi(viewer, Function() viewer.Text))
    End Sub
End Class
