''' <summary>Shows a file's CSV text: one row a line, one column a field.</summary>
Public Class ViewFile
    Inherits Form

    Friend ReadOnly ListView1 As ListView

    Public Sub New()
        ClientSize = New Size(640, 400)
        ListView1 = Place(Me, New ListView With {.View = View.Details, .FullRowSelect = True, .GridLines = True}, 0, 0, 640, 400)
        ListView1.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Each call replaces the earlier contents. Every non-empty line becomes one row, split on
    ''' every comma.
    ''' </summary>
    Public Sub FillListView(ByVal fileText As String)
        ListView1.Items.Clear()
        ListView1.Columns.Clear()
        ' Splitting on both CR and LF while dropping empty entries handles CRLF and LF endings
        ' alike and skips blank lines.
        For Each line As String In fileText.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Dim fields() As String = line.Split(","c)
            ' Untitled columns grow to fit the widest row so far. Rows of 3 then 5 fields give 5
            ' columns, with the shorter row's last cells empty.
            While ListView1.Columns.Count < fields.Length
                ListView1.Columns.Add("", 90)
            End While
            ListView1.Items.Add(New ListViewItem(fields))
        Next
    End Sub
End Class
