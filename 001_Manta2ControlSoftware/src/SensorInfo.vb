''' <summary>
''' The probe's parameters, one checkbox each, the ones it reports now checked. paramSensorTable
''' holds the "p -l" lines, each wrapped in commas, so ",," separates two lines.
''' </summary>
Public Class SensorInfo
    Inherits Form

    Public paramSensorTable As String = ""
    Friend ReadOnly ListView1 As ListView

    Public Sub New()
        SetUpDialog(Me, "Sensors and Parameters", 320, 300)
        ListView1 = Place(Me, New ListView, 12, 12, 296, 236)
        ListView1.View = View.Details
        ListView1.CheckBoxes = True
        ListView1.Columns.Add("Parameter", 270)
        AcceptButton = PlaceButton(Me, "OK", DialogResult.OK, 60, 260)
        CancelButton = PlaceButton(Me, "Cancel", DialogResult.Cancel, 170, 260)
    End Sub

    Public Sub InitParamTable()
        paramSensorTable = ""
    End Sub

    Public Sub AddToParamSensorTable(ByVal line As String)
        paramSensorTable &= "," & line.Trim() & ","
    End Sub

    Public Sub InitInfoList()
        ListView1.Items.Clear()
    End Sub

    ''' <summary>One item per "p -l" line, checked when Main.params lists that parameter.</summary>
    Public Sub AddToInfoList()
        Dim current As New List(Of String)
        For Each p As String In Main.params
            current.Add(p.Split(","c)(0).Replace("_", " ").Trim())
        Next
        For Each line As String In paramSensorTable.Split(New String() {",,"}, StringSplitOptions.RemoveEmptyEntries)
            Dim name As String = line.Split(","c)(0).Trim()
            If name.Length > 0 Then
                ListView1.Items.Add(name).Checked = current.Contains(name)
            End If
        Next
    End Sub

    Public Sub RedrawGraphs()
        For Each c As Control In Me.Controls
            c.Refresh()
        Next
    End Sub
End Class
