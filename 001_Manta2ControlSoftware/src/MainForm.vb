' Lets the user choose or confirm the folder that log exports are written to, and declares
' controls of the main form. SetExportFileLocation takes the folder path by reference and writes
' any newly chosen folder back into it. The click handler passes the saved settings field, so the
' user's choice is kept in the settings. Any exception from the dialogs is passed to HandleError
' instead of escaping the handler.
Option Explicit On


Imports System.IO.Ports
Imports System.IO


Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set export file path using a dialog box
    ''' </summary>
    Public Function SetExportFileLocation(ByRef exportPath As String)

        ' In Visual Basic, comparing a string to Nothing treats Nothing as an empty string, so a
        ' Nothing or empty path reaches the Else branch below. Both cases become the "none"
        ' marker.
        If exportPath <> Nothing Then
            If exportPath.Length > 0 Then
                ' Opens the folder browser at the current path, in case the user later asks to
                ' pick a different folder.
                FolderBrowserDialog1.SelectedPath = exportPath
            Else
                exportPath = "none"
            End If
        Else
            exportPath = "none"
        End If

        ' A stored path that is literally "none" also goes straight to the browser without a
        ' confirmation prompt.
        If exportPath = "none" Then
            ' OK replaces the caller's path and reports success. Closing the dialog any other way
            ' leaves the path as "none" and falls through to return False.
            If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                exportPath = FolderBrowserDialog1.SelectedPath
                Return True
            Else
                MessageBox.Show("No Export Folder was defined, so log file cannot be exported")
            End If
        Else
            Dim exportResult As DialogResult
            ' Yes keeps the current path, No opens the folder browser, and Cancel aborts. For
            ' example, with a saved path of C:\Logs, choosing No and picking D:\Out changes the
            ' caller's variable to D:\Out and returns True.
            exportResult = MessageBox.Show("Export to " & exportPath & "?", "Exporting", _
                                            MessageBoxButtons.YesNoCancel, _
                                            MessageBoxIcon.Question, _
                                            MessageBoxDefaultButton.Button1)
            If exportResult = Windows.Forms.DialogResult.Yes Then
                Return True
            ElseIf exportResult = Windows.Forms.DialogResult.No Then
                If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    exportPath = FolderBrowserDialog1.SelectedPath
                    Return True
                Else
                    MessageBox.Show("No Export Folder was defined, so log file cannot be exported")
                End If
            Else ' Cancel
                MessageBox.Show("Export Canceled")
            End If
        End If
        ' Reached only when no folder was accepted. The caller's path is then either unchanged or
        ' set to "none".
        Return False

    End Function

    Private Sub SetExportFileLocation_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            ' The field is passed by reference, so a folder picked in the dialog is stored
            ' straight into the settings. The True or False result is not used here.
            SetExportFileLocation(savedSettings.exportFolderLocation)
        Catch ex As Exception
            HandleError(Me.Name, ex, SHOWMSG + LOGASEXC)
        End Try

    End Sub

    ''' <summary>
    ''' These controls are declared WithEvents so that handler methods can attach to their events
    ''' with Handles clauses.
    ''' </summary>
    Friend WithEvents SetSnapshotLocation As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents pictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents TakeaSnapshotWithAnnotate As System.Windows.Forms.Button
    Friend WithEvents CopyPDAFilesToPC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents SensorInfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SensorsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScrollInterval1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScrollInterval2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScrollInterval5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScrollInterval10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScrollInterval60 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScrollInterval15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScrollInterval30 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetMantaTimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetBPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WipeOneCycle As System.Windows.Forms.Button
    Friend WithEvents Manta2VersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DebugScrollMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteACustomParameterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ControlSoftwareVersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Restart As System.Windows.Forms.Button
    Friend WithEvents ClearScreen2 As System.Windows.Forms.Button
    Friend WithEvents ClearScreen As System.Windows.Forms.Button
    Friend WithEvents ObbeRaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
