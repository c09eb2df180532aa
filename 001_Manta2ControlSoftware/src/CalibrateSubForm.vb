Imports System.Drawing.Drawing2D
''' <summary>
''' Calibration dialog driven by instrument text: SetButtons, SetTextBox and AddValueToGraph feed
''' it, and Paint draws a rolling chart of the latest readings.
''' </summary>
Public Class CalibrateSubForm
    ''' <summary>
    ''' Caps the readings Paint keeps, and sets the horizontal step graphWidth / (NUMBEROFPOINTS -
    ''' 1). With 60 points there are 59 gaps. Example: Width 500 gives graphWidth 430 and a step of
    ''' about 7.29 px.
    ''' </summary>
    Const NUMBEROFPOINTS = 60
    ''' <summary>
    ''' Must be set by the caller before the form loads. Load trims it, puts that form in the title,
    ''' then swaps spaces for underscores, so after load this field holds the underscored name that
    ''' was sent.
    ''' </summary>
    Public SensorType As String
    ''' <summary>
    ''' Assigned a new surface from CreateGraphics in each paint that draws the chart, and disposed
    ''' at the end of that paint. It is not kept between paints.
    ''' </summary>
    Dim graphBox As Graphics
    ''' <summary>
    ''' Draws the reading line, segment by segment, from newest to oldest.
    ''' </summary>
    Dim penColorSensor As Pen = New Pen(Color.Red)
    ''' <summary>
    ''' Paint sets this pen to dashed before drawing the 25% and 75% gridlines.
    ''' </summary>
    Dim penColorTropics As Pen = New Pen(Color.Black)
    ''' <summary>
    ''' No dash style is set on this pen, so the midpoint line is drawn solid.
    ''' </summary>
    Dim penColorEquator As Pen = New Pen(Color.Black)
    ''' <summary>
    ''' Fills the plot rectangle on each graph paint, wiping the previous trace before the new one
    ''' is drawn.
    ''' </summary>
    Dim backGroundBrushColor As SolidBrush = New SolidBrush(Color.LightGray)
    ''' <summary>
    ''' Readings in arrival order, oldest at index 0. AddValueToGraph appends, Paint trims the front
    ''' to NUMBEROFPOINTS, the first ten paints after load empty it, and the OK, Quit and BP buttons
    ''' and CloseWithError clear it.
    ''' </summary>
    Dim graphPoints As New List(Of Double)
    ''' <summary>
    ''' Set to True at the end of each paint that draws the chart.
    ''' </summary>
    Dim paintedYet As Boolean
    ''' <summary>
    ''' Counts paints since load. While it is below 10, each paint throws away the readings instead
    ''' of drawing.
    ''' </summary>
    Dim firstTimeLoaded As Integer
    ''' <summary>
    ''' Load does not reset this flag, so once True it stays True for later paints of this instance.
    ''' </summary>
    Public successfulYet As Boolean = False
    ''' <summary>
    ''' Holds the text after "Help" in the last help token, before Val turns it into helpStep.
    ''' </summary>
    Dim myHelp As String
    ''' <summary>
    ''' Chooses the help text. It starts at 0, which matches no Case in HelpButton_Click.
    ''' </summary>
    Dim helpStep As Integer
    ''' <summary>
    ''' Mirrors the current graph visibility. ShowGraph compares against it to refresh only on a
    ''' change, and Paint draws the chart only while it is True.
    ''' </summary>
    Dim graphsShouldShow As Boolean = False

    ''' <summary>
    ''' Reads an "#OPTION" line as space-separated tokens, sets up the value box, the BP button and
    ''' the two button captions, and records the help step. Example: "#OPTION x Yes No" ignores "x"
    ''' at index 1, then sets OK to "Yes" and Quit to "No".
    ''' </summary>
    Public Sub SetButtons(ByVal readString As String)

        Try
            ' Consecutive spaces give empty tokens. These match no flag but still use up a
            ' position, which moves the captions along.
            Dim readArray() As String = readString.Split(" ")
            Dim i As Long
            CalValText.Visible = False
            BPButton.Visible = False
            ' Only strings containing "#OPTION" change the buttons. The value box and BP button
            ' are hidden on every call, while helpStep keeps its last value when no help token
            ' arrives.
            If Not readString.IndexOf("#OPTION") = -1 Then
                ' Token 0 is skipped. Flag tokens are tested before positions, so a caption
                ' containing "val", "bp" or "help" is taken as a flag.
                For i = 1 To readArray.Length - 1
                    If Not readArray(i).ToLower.IndexOf("val") = -1 Then
                        ' Each flag token undoes the other's visibility, so when both "val" and
                        ' "bp" appear, the later token wins.
                        CalValText.Visible = True
                        BPButton.Visible = False
                        ' Puts the cursor in the value box so the calibration value can be typed
                        ' straight away. Enter then submits it through CalValText_KeyPress.
                        CalValText.Focus()
                    ElseIf Not readArray(i).ToLower.IndexOf("bp") = -1 Then
                        CalValText.Visible = False
                        ' A later "val" token in the same line hides this button again.
                        BPButton.Visible = True
                    ElseIf Not readArray(i).ToLower.IndexOf("help") = -1 Then
                        ' Example: "Help04" yields helpStep 4.
                        myHelp = readArray(i).Substring(readArray(i).IndexOf("Help") + 4)
                        'Val modifies the format of a string; Val("04") = "4"
                        helpStep = Val(myHelp)
                    ElseIf (i = 2) Or (((BPButton.Visible) Or (CalValText.Visible)) And i = 3) Then
                        ' When "val" or "bp" has already made a box visible, position 3 lands here
                        ' as well. OK then takes token 3, overwriting token 2, and Quit takes
                        ' token 4. Example: "#OPTION val A B C" leaves OK as "B" and Quit as "C".
                        OKButton.Text = readArray(i)
                    ElseIf (i = 3) Or (((BPButton.Visible) Or (CalValText.Visible)) And i = 4) Then
                        ' Without a visible box this is token 3. With one, it is token 4.
                        QuitButton.Text = readArray(i)
                    End If
                Next i
            End If
            ' Without a value box, OK takes focus so Enter presses it.
            If Not CalValText.Visible = True Then
                OKButton.Focus()
            End If

        Catch ex As Exception
            ' Changes made before the exception stay in place. The dialog is not closed.
            Main.HandleError(Me.Name, ex, Main.LOGASEXC)
        End Try
    End Sub

    ''' <summary>
    ''' Every reading shows the graph again, even after SetTextBox hid it.
    ''' </summary>
    Public Sub AddValueToGraph(ByVal value As Single)

        ' No cap is applied here. Paint drops the oldest readings beyond NUMBEROFPOINTS, and
        ' during the first ten paints after load it drops them all.
        graphPoints.Add(value)
        ' After the first reading, this refreshes only when the graph was hidden. Otherwise the
        ' flag already matches and nothing happens.
        ShowGraph(True)
        ' Invalidate only queues a paint, and several readings can arrive before it runs. Paint
        ' then draws all of them at once, or during the first ten paints discards all of them.
        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Shows or hides the current-value box and the five axis labels together, and keeps
    ''' graphsShouldShow in step with them.
    ''' </summary>
    Public Sub ShowGraph(ByVal value As Boolean)

        ' The value box is hidden along with the labels, so a text update also hides the latest
        ' number.
        CurValText.Visible = value
        LabelTop.Visible = value
        LabelCancer.Visible = value
        LabelEquator.Visible = value
        LabelCapricorn.Visible = value
        LabelBottom.Visible = value
        ' Refresh only when visibility flips, forcing an immediate repaint. Routine updates rely
        ' on the Invalidate in AddValueToGraph.
        If Not value = graphsShouldShow Then
            graphsShouldShow = value
            ' The chart is drawn straight onto the form with CreateGraphics, so nothing retains
            ' it. Refresh repaints at once, and the Paint that follows redraws the chart only when
            ' graphsShouldShow is True, so hiding the graph erases it.
            Me.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Handles the instrument's text messages. TEXT1 sets the main line and can fill the side box.
    ''' TEXT2 sets the second line.
    ''' </summary>
    Public Sub SetTextBox(ByVal value As String)

        ' Trimming first lets a marker at either end be found and keeps the stored text free of
        ' padding.
        value = value.Trim

        ' "#TEXT1:" wins over "#TEXT2:" when both appear. A new TEXT1 always clears Text2.
        If Not value.IndexOf("#TEXT1:") = -1 Then
            ' The side box is hidden unless this message has a "[" part, so an older side value
            ' does not linger.
            SRForBPText.Visible = False
            ' Replace removes every copy of the marker, not only the first.
            value = value.Replace("#TEXT1:", "")
            ' Text after "[" goes to the side box with a trailing "]" trimmed. Example: "#TEXT1:
            ' SRF is [98%]" shows "SRF is" and "98%".
            If value.IndexOf("[") > -1 Then
                Dim mainText As String
                Dim sensorReadingText As String
                ' Hides the graph while a side value is shown. The call at the end of the method
                ' then does nothing, because the flag is already False.
                ShowGraph(False)
                SRForBPText.Visible = True
                ' The text up to the first "[" becomes the main line.
                mainText = value.Substring(0, value.IndexOf("["))
                ' Everything after the first "[" goes to the side box, including any later
                ' brackets.
                sensorReadingText = value.Substring(value.IndexOf("[") + 1)
                Text1.Text = mainText.Trim()
                sensorReadingText = sensorReadingText.Trim()
                ' Trim removes "]" only at the ends. Example: "98%] ok" stays "98%] ok", but
                ' "98%]" becomes "98%".
                SRForBPText.Text = sensorReadingText.Trim(New Char() {"]"c})
            Else
                ' With no bracket, the whole message goes to Text1 and the side box stays hidden.
                Text1.Text = value.Trim
            End If
            ' Runs on both TEXT1 paths, so the second line never outlasts a new first line.
            Text2.Text = ""
        ElseIf Not value.IndexOf("#TEXT2:") = -1 Then
            value = value.Replace("#TEXT2:", "")
            ' TEXT2 leaves Text1 and the side box as they are.
            Text2.Text = value.Trim
        End If

        ' Any text update hides the graph until the next reading arrives.
        ShowGraph(False)

    End Sub

    ''' <summary>
    ''' Resets the dialog's display state, sets the title from SensorType, and sends the calibration
    ''' command that starts the exchange with the instrument.
    ''' </summary>
    Private Sub CalibrateSubForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Reset the ten-paint discard count and old readings for this session.
            firstTimeLoaded = 0
            ' Readings left over from an earlier showing of this instance are dropped. The first
            ' ten paints would discard them anyway.
            graphPoints.Clear()
            ' Triggers a Refresh only if graphsShouldShow is still True from an earlier showing.
            ' Otherwise the flag already matches.
            ShowGraph(False)
            CalValText.Text = ""
            CurValText.Text = ""
            CalValText.Focus()
            ' SensorType must be set before the form loads; Trim on Nothing throws, and the Catch
            ' only logs it.
            SensorType = SensorType.Trim
            ' Example: SensorType " Specific Cond " gives the title "Calibrate Sensor Specific
            ' Cond".
            Text = "Calibrate Sensor " + SensorType
            ' The title keeps the spaces, but the command gets underscores so the sensor name
            ' stays one token in "Cal <name>".
            SensorType = SensorType.Replace(" ", "_")
            ' Continuing that example, this sends "Cal Specific_Cond". When Trim throws, neither
            ' the title nor the command is set.
            Main.SendSerialData("Cal " + SensorType)
        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEXC)
        End Try

    End Sub

    Private Sub CalibrateSubForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        ' Each paint takes one of three paths. A success flag closes the dialog or hides the
        ' graph. A paint in the warm-up count discards readings. Otherwise the chart is drawn, but
        ' only while the graph is meant to show.
        Try

            ' successfulYet is public and only acted on here. The next paint closes the dialog
            ' with OK, unless the value box holds "SRF", in which case the graph is hidden
            ' instead.
            If successfulYet Then
                ' The "SRF" test looks anywhere in the value box text and is case-sensitive.
                If CalValText.Text.IndexOf("SRF") > -1 Then
                    ShowGraph(False)
                Else
                    ' With a modal dialog, setting DialogResult alone ends it. Close also covers a
                    ' form shown without ShowDialog.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            ElseIf firstTimeLoaded < 10 Then
                ' Each paint in the warm-up count empties the list, so every reading that arrives
                ' before the tenth paint is thrown away.
                graphPoints.Clear()
                ' Paints from any cause count here, such as resizing or uncovering, not only
                ' paints queued by readings.
                firstTimeLoaded += 1
            ElseIf graphsShouldShow Then

                Dim taller As Integer
                Dim shorter As Integer
                Dim i As Short = 0
                Dim zoomYBottom As Double

                ' Example: Height 400 gives graphBottomLoc 359 and graphHeight 199.
                Dim graphLeftLoc As Short = 40
                Dim graphTopLoc As Short = 160
                ' Height and Width are outer window sizes, so the border and title bar are
                ' included in these margins.
                Dim graphBottomLoc As Short = Me.Height - 41
                Dim graphHeight As Short = graphBottomLoc - graphTopLoc
                ' Example: Width 500 leaves a 430 px wide plot, with 40 px on the left for labels
                ' and 30 px on the right.
                Dim graphWidth As Short = Me.Width - 30 - graphLeftLoc

                ' Five value labels start 10 px above the plot top and are spaced graphHeight / 4
                ' apart. Example: a 199 px plot spaces them 49.75 px apart.
                Dim labelLoc As Point
                ' The labels sit at the left edge, in the 40 px margin to the left of the plot.
                labelLoc.X = 0
                labelLoc.Y = graphTopLoc - 10
                LabelTop.Location = labelLoc
                ' Each step rounds from the previous rounded value. Example: from 150, steps of
                ' 49.75 give 199.75, 249.75, 299.75 and 349.75, which round to 200, 250, 300 and
                ' 350.
                labelLoc.Y = CType(labelLoc.Y + (graphHeight / 4), Integer)
                LabelCancer.Location = labelLoc
                labelLoc.Y = CType(labelLoc.Y + (graphHeight / 4), Integer)
                LabelEquator.Location = labelLoc
                labelLoc.Y = CType(labelLoc.Y + (graphHeight / 4), Integer)
                LabelCapricorn.Location = labelLoc
                labelLoc.Y = CType(labelLoc.Y + (graphHeight / 4), Integer)
                LabelBottom.Location = labelLoc

                ' The chart goes straight onto the form instead of onto e.Graphics. The form keeps
                ' nothing of it, so a later repaint that skips drawing leaves the area blank.
                graphBox = Me.CreateGraphics
                ' Filling the rectangle first covers the previous trace, because nothing else
                ' clears this area between graph paints.
                graphBox.FillRectangle(backGroundBrushColor, graphLeftLoc, graphTopLoc, graphWidth, graphHeight)

                ' Margin added above the highest reading and below the lowest one, so the line
                ' never runs along the top or bottom edge.
                Dim yGap As Integer = 2
                ' Decimal holds the fractional x steps and gridline heights, and they are
                ' converted to Single when drawn.
                Dim x1, x2 As Decimal
                Dim y1, y2 As Decimal
                x1 = graphLeftLoc
                x2 = x1 + graphWidth
                ' Dashed lines at 25% and 75% of the plot height, solid line at the midpoint.
                y1 = graphTopLoc + (graphHeight - (graphHeight * 0.75))
                ' Example: a 199 px plot puts the dashed lines at 209.75 and 309.25. The midpoint
                ' 259.5 becomes 260, because Integer conversion rounds halves to even.
                Dim y3 As Integer = graphTopLoc + (graphHeight - (graphHeight * 0.5))
                y2 = graphTopLoc + (graphHeight - (graphHeight * 0.25))
                ' Set on every graph paint, so the dashed style does not depend on earlier
                ' drawing.
                penColorTropics.DashStyle = Drawing2D.DashStyle.Dash

                graphBox.DrawLine(penColorTropics, x1, y1, x2, y1)
                graphBox.DrawLine(penColorTropics, x1, y2, x2, y2)
                ' Drawn through Single casts because y3 is an Integer while the other coordinates
                ' are Decimal.
                graphBox.DrawLine(penColorEquator, CType(x1, Single), CType(y3, Single), CType(x2, Single), CType(y3, Single))

                ' Keep only the newest NUMBEROFPOINTS readings. The Short counters below rely on
                ' this cap staying small.
                Do While graphPoints.Count > NUMBEROFPOINTS

                    ' Removes from the front, so the newest readings are kept.
                    graphPoints.RemoveAt(0)

                Loop

                ' First pass finds the vertical range. taller is the running maximum plus yGap and
                ' shorter the running minimum minus yGap. Only one bound moves per point (ElseIf).
                ' Example: readings 5, 8, 3 give taller 7 then 10, and shorter 3 then 1.
                Do While i < graphPoints.Count
                    If graphPoints(i) > 1000000000 Then
                        ' The first reading seeds both bounds. For every reading, the two bounds
                        ' start exactly 4 apart, so the division in the second pass never meets a
                        ' zero range.
                        If i = 0 Then
                            ' CType to Integer rounds, and a reading beyond Integer range throws
                            ' here. The Catch then logs it and the rest of this paint is skipped.
                            taller = CType(graphPoints(i) + yGap, Integer)
                            shorter = CType(graphPoints(i) - yGap, Integer)
                        Else
                            If graphPoints(i) > taller - yGap Then
                                taller = CType(graphPoints(i) + yGap, Integer)
                            ElseIf graphPoints(i) < shorter + yGap Then
                                shorter = CType(graphPoints(i) - yGap, Integer)
                            End If
                        End If
                        ' Every branch advances i once, so each reading is visited exactly once.
                        i += 1
                    ElseIf graphPoints(i) < -1000000000 Then
                        If i = 0 Then
                            ' Readings below the lower limit set the bounds around -1000000000
                            ' instead of the reading itself, so Integer conversion is not
                            ' attempted.
                            taller = -1000000000 + 2
                            shorter = -1000000000 - 2
                        Else
                            If graphPoints(i) > taller - yGap Then
                                taller = -1000000000 + 2
                            ElseIf graphPoints(i) < shorter + yGap Then
                                shorter = -1000000000 - 2
                            End If
                        End If
                        i += 1
                    Else
                        If i = 0 Then
                            ' Example: a first reading of 0.5 gives taller 2 and shorter -2,
                            ' because 2.5 and -1.5 round to even.
                            taller = CType(graphPoints(i) + yGap, Integer)
                            shorter = CType(graphPoints(i) - yGap, Integer)
                        Else
                            If graphPoints(i) > taller - yGap Then
                                taller = CType(graphPoints(i) + yGap, Integer)
                            ElseIf graphPoints(i) < shorter + yGap Then
                                shorter = CType(graphPoints(i) - yGap, Integer)
                            End If
                        End If
                        i += 1
                    End If
                Loop

                ' With no readings, both bounds stay 0 and all five labels show 0. The drawing
                ' loop below then does not run.
                LabelTop.Text = taller.ToString
                ' Middle labels are successive midpoints, parsed back from label text. Example:
                ' taller 10, shorter 1 gives equator 5.5, Cancer 7.75 and Capricorn 3.25.
                LabelEquator.Text = ((shorter + taller) * 0.5).ToString
                ' Uses the rounded string of LabelEquator, so the current culture's decimal format
                ' must read back through CDbl.
                LabelCancer.Text = ((CDbl(LabelEquator.Text) + taller) * 0.5).ToString
                LabelCapricorn.Text = ((shorter + CDbl(LabelEquator.Text)) * 0.5).ToString
                ' Top and bottom show the padded bounds, not the actual highest and lowest
                ' readings.
                LabelBottom.Text = shorter.ToString

                Dim redZone As Boolean = False
                ' The count is at most NUMBEROFPOINTS here, so it fits in a Short.
                i = CType(graphPoints.Count - 1, Short)

                ' Second pass draws newest to oldest, starting at the right edge and stepping left
                ' by graphWidth / 59. That way a full set of 60 points spans the whole width.
                Do While i >= 0

                    ' Readings beyond plus or minus 1000000000 are plotted at that limit.
                    If graphPoints(i) > 1000000000 Then
                        If shorter > 0 Then
                            zoomYBottom = (1000000000 / (taller + shorter))
                        Else
                            zoomYBottom = (1000000000 - shorter) / (taller - shorter)
                        End If
                    ElseIf graphPoints(i) < -1000000000 Then
                        If shorter > 0 Then
                            zoomYBottom = (-1000000000 / (taller + shorter))
                        Else
                            zoomYBottom = (-1000000000 - shorter) / (taller - shorter)
                        End If
                    Else
                        If shorter > 0 Then
                            zoomYBottom = (graphPoints(i) - shorter) / (taller - shorter)
                        Else
                            ' Linear map between shorter and taller, measured up from
                            ' graphBottomLoc. Example: shorter -2, taller 2, reading 0 gives 0.5 *
                            ' graphHeight above the bottom.
                            zoomYBottom = (graphPoints(i) - shorter) / (taller - shorter)
                        End If
                    End If
                    ' Converts the 0 to 1 fraction into pixels above the bottom of the plot.
                    zoomYBottom *= graphHeight
                    ' Screen y grows downward, so the height is subtracted from the bottom.
                    ' Example: fraction 0.5 on a 199 px plot with bottom 359 gives 259.5.
                    zoomYBottom = graphBottomLoc - zoomYBottom

                    ' The newest point only seeds x2/y2; each later point draws a segment back to
                    ' the previous one. x2 here overwrites the gridline value.
                    If Not i = graphPoints.Count - 1 Then
                        ' The previous point's x becomes the start of the new segment.
                        x1 = x2
                        ' Example: graphWidth 430 steps about 7.29 px left per reading. With fewer
                        ' than 60 readings the line stops short of the left edge.
                        x2 = x1 - (graphWidth / (NUMBEROFPOINTS - 1))
                    Else
                        ' The newest reading always sits at the right edge of the plot.
                        x2 = graphLeftLoc + graphWidth
                    End If

                    If Not i = graphPoints.Count - 1 Then
                        ' The previous point's y becomes the start of the segment, mirroring x1
                        ' above.
                        y1 = y2
                        ' Rounds to a whole pixel. Example: 259.5 becomes 260.
                        y2 = CType(zoomYBottom, Integer)
                        ' Each segment runs from the newer point to the next older one. Sixty
                        ' readings give 59 segments.
                        graphBox.DrawLine(penColorSensor, CType(x1, Single), CType(y1, Single), CType(x2, Single), CType(y2, Single))
                    Else
                        ' The first, newest point only records its y. A single reading therefore
                        ' draws no line.
                        y2 = CType(zoomYBottom, Integer)
                    End If

                    i -= 1
                Loop
                ' Disposed here because a new surface is created on every graph paint.
                graphBox.Dispose()

                ' Show the newest reading cut, not rounded, to two decimals. Example: "7.12345"
                ' becomes "7.12". Without a "." the text is left as is.
                If Not graphPoints.Count = 0 Then
                    ' The Double is turned into text using the current culture. Where the decimal
                    ' separator is a comma, the "." test below fails and the full text is shown.
                    CurValText.Text = graphPoints(graphPoints.Count - 1)

                    If Not CurValText.Text.IndexOf(".") = -1 Then
                        ' Cuts only when more than two digits follow the point. Example: "7.1"
                        ' stays "7.1".
                        If CurValText.Text.Length > CurValText.Text.IndexOf(".") + 3 Then
                            CurValText.Text = CurValText.Text.Substring(0, CurValText.Text.IndexOf(".") + 3)
                        End If
                    End If
                End If

                paintedYet = True
            End If


        Catch ex As Exception
            Main.HandleError(Me.Name, ex, Main.LOGASEXC)
        End Try
    End Sub

    ''' <summary>
    ''' Handles Enter in the value box. Whatever the OK button currently says is acted on, not only
    ''' an OK submit.
    ''' </summary>
    Private Sub CalValText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CalValText.KeyPress

        ' Enter (CR or LF) in the value box acts as an OK click.
        If e.KeyChar = ControlChars.Lf Or e.KeyChar = ControlChars.Cr Then
            ' The key event arguments are passed in as the click's EventArgs, and the click
            ' handler does not read them.
            OKButton_Click(sender, e)
        End If

    End Sub

    Private Sub HelpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpMeButton.Click
        ' Step numbers come from the last help token. For a number with no Case here (such as 0 or
        ' 24 to 26), myLabel is left as it was and the dialog shows the previous text.
        Select Case helpStep
            ' Val reads the leading digits, so both "Help1" and "Help01" land on this Case.
            Case 1
                CalibrateSubFormHelp.myLabel = "Make sure that your conductivity sensor is well-maintained and ready for calibration." + "  " + _
                "Type the value of your calibration standard in the shaded box." + "  " + _
                "Turn the Selratec upside down, screw on the open-ended calibration cup, and pour your calibration standard into the cup until at least one inch of calibration solution covers the sensor." + "  " + _
                "Make sure there are no bubbles in the conductivity sensor." + "  " + _
                "The unshaded box indicates the current Selratec reading for the parameter you're calibrating." + "  " + _
                "When this reading has stabilized to your satisfaction, click OK to continue the calibration process, or click Quit to return to the Main Menu with no change to your sensor's calibration."
            Case 2
                CalibrateSubFormHelp.myLabel = "SRF stands for Sensor Response Factor." + "  " + _
                "An SRF of 100% means that the response of your sensor is exactly typical." + "  " + _
                "An SRF of less than 100% means your response is slightly less than typical; over 100% means slightly more than typical." + "  " + _
                "Generally, an SRF between 70% and 130% is quite acceptable." + "  " + _
                "An SRF outside that range can mean that your sensor is faulty or requiresa maintenance, or that your calibration standard may be inaccurate." + "  " + _
                "Click OK to accept the calibration you have just made, or click Quit to return to the Main Menu with no change to your sensor's calibration."
            Case 3
                CalibrateSubFormHelp.myLabel = "Make sure that your ORP sensor and the reference electrode are well-maintained and ready for calibration." + "  " + _
                "Type the value of your calibration standard in the shaded box." + "  " + _
                "Turn the Selratec upside down, screw on the open-ended calibration cup, and pour your calibration standard into the cup until at least one inch of calibration solution covers the sensor." + "  " + _
                "The unshaded box indicates the current Selratec reading for the parameter you're calibrating." + "  " + _
                "When this reading has stabilized to your satisfaction, click OK to continue the calibration process, or click Quit to return to the Main Menu with no change to your sensor's calibration."
            Case 4
                CalibrateSubFormHelp.myLabel = "Make sure that your chlorophyll sensor is well-maintained and ready for calibration." + "  " + _
                "Type the value of your calibration standard in the shaded box." + "  " + _
                "Turn the Selratec upside down, screw on the open-ended calibration cup, and pour your calibration standard into the cup until at least one inch of calibration solution covers the sensor." + "  " + _
                "The unshaded box indicates the current Selratec reading for the parameter you're calibrating." + "  " + _
                "When this reading has stabilized to your satisfaction, click OK to continue the calibration process, or click Quit to return to the Main Menu with no change to your sensor's calibration."
            Case 5
                CalibrateSubFormHelp.myLabel = "Make sure that your depth sensor is well-maintained and ready for calibration." + "  " + _
                 "Make sure that the Selratec is not in water, and that the storage cup is not attched to the Selratec." + "  " + _
                "The unshaded box indicates the current Selratec reading for the parameter you're calibrating; this calibration will set that reading to zero." + "  " + _
                "When this reading has stabilized to your satisfaction, click OK to continue the calibration process, or click Quit to return to the Main Menu with no change to your sensor's calibration."
            Case 6
                CalibrateSubFormHelp.myLabel = "Make sure that your TDG sensor is well-maintained and ready for calibration." + "  " + _
                "Type the local barometric pressure, in mm Hg, in the shaded box." + "  " + _
                "Make sure that the Selratec is not in water, and that the storage cup is not attched to the Selratec." + "  " + _
                "The unshaded box indicates the current Selratec reading for the parameter you're calibrating." + "  " + _
                "When this reading has stabilized to your satisfaction, click OK to continue the calibration process, or click Quit to return to the Main Menu with no change to your sensor's calibration."
            Case 7
                CalibrateSubFormHelp.myLabel = "Make sure that your sensor is well-maintained and ready for calibration." + "  " + _
                "The first calibration point is always a non-zero point value close to what you anticipate reading in the field." + "  " + _
                "Turn the Selratec upside down, screw on the open-ended calibration cup, and pour your calibration standard into the cup until at least an inch of calibration solution covers the sensor." + "  " + _
                "The unshaded box indicates the current Selratec reading for the parameter you're calibrating; this calibration will set that reading to your calibration point." + "  " + _
                "When this reading has stabilized to your satisfaction, click OK to continue the calibration process, or click Quit to return to the Main Menu with no change to your sensor's calibration."
            Case 8
                CalibrateSubFormHelp.myLabel = "If you make a lot of readings at near zero, it's probably a good idea to calibrate zero as a second calibration point." + "  " + _
                "Turn the Selratec upside down, screw on the open-ended calibration cup, and pour your calibration standard into the cup until at least one inch of calibration solution covers the sensor." + "  " + _
                "The unshaded box indicates the current Selratec reading for the parameter you're calibrating." + "  " + _
                "When this reading has stabilized to your satisfaction, click OK to continue the calibration process, or click Quit to return to the Main Menu with no change to your sensor's calibration."
            Case 9
                CalibrateSubFormHelp.myLabel = "Make sure that your pH sensor and reference electrodes are well-maintained and ready for calibration." + "  " + _
                "Type the value of your first pH calibration solution in the shaded box  " + _
                "Turn the Selratec upside down, screw on the open-ended calibration cup, and pour your calibration standard into the cup until at least one inch of calibration solution covers the sensor." + "  " + _
                "The unshaded box indicates the current Selratec reading for the parameter you're calibrating." + "  " + _
                "When this reading has stabilized to your satisfaction, click OK to continue the calibration process, or click Quit to return to the Main Menu with no change to your sensor's calibration."
            Case 10
                CalibrateSubFormHelp.myLabel = "Type the value of your second pH calibration solution in the shaded box; this should be a value close to what you anticipate reading in the field." + "  " + _
                "Turn the Selratec upside down, screw on the open-ended calibration cup, and pour your calibration standard into the cup until at least one inch of calibration solution covers the sensor." + "  " + _
                "The unshaded box indicates the current Selratec reading for the parameter you're calibrating." + "  " + _
                "When this reading has stabilized to your satisfaction, click OK to continue the calibration process, or click Quit to return to the Main Menu with no change to your sensor's calibration."
            Case 11
                CalibrateSubFormHelp.myLabel = "Make sure that your ISE and reference electrodes are well-maintained and ready for calibration." + "  " + _
                "Type the value of your first ISE calibration solution in the shaded box  " + _
                "Turn the Selratec upside down, screw on the open-ended calibration cup, and pour your calibration standard into the cup until at least one inch of calibration solution covers the sensor." + "  " + _
                "The unshaded box indicates the current Selratec reading for the parameter you're calibrating." + "  " + _
                "When this reading has stabilized to your satisfaction, click OK to continue the calibration process, or click Quit to return to the Main Menu with no change to your sensor's calibration."
            Case 12
                CalibrateSubFormHelp.myLabel = "Type the value of your second ISE calibration solution in the shaded box; this should be a value close to what you anticipate reading in the field." + "  " + _
                "Turn the Selratec upside down, screw on the open-ended calibration cup, and pour your calibration standard into the cup until at least one inch of calibration solution covers the sensor." + "  " + _
                "The unshaded box indicates the current Selratec reading for the parameter you're calibrating." + "  " + _
                "When this reading has stabilized to your satisfaction, click OK to continue the calibration process, or click Quit to return to the Main Menu with no change to your sensor's calibration."
            Case 13
                CalibrateSubFormHelp.myLabel = "The Selratec always uses its most recent barometric pressure calibration when calculating DO readings." + "  " + _
                "If you wish to change the Selratec's BP setting, you have three choices.  " + _
                "First, if your Selratec is equipped with a depth sensor, you can click the ""get BP"" box to reset the BP to the BP value the Selratec measures with its dpeth transducer (the Selratec has to be out of the water, with no storage cup attached).  " + _
                "Second, you can determine the local BP with a barometer or weather forecast and type that value in the third box.  " + _
                "Third, you can type in your elevation in feet above sea level to have the Selratec calculate the theoretical BP for your altitude."
            Case 14
                CalibrateSubFormHelp.myLabel = "DO can be reported as mg/l of dissolved oxygen or as % saturation, and can be calibrated in either mg/l or % saturation, but not both." + "  " + _
                    "The mg/l calibration is usually done to match the Selratec reading with a trusted reading from another source, such as another instrument or a Winkler titration.  " + _
                    "Otherwise, the % saturation method is easy to prepare a water-saturated air environment (old-fashioned method) or air-saturated water environment (preferred method)." + "  " + _
                    "So, when given the option of mg/l or % saturation calibration methods, most people click the % saturation box."
            Case 15
                CalibrateSubFormHelp.myLabel = "Make sure that your DO sensor is well-maintained and ready for calibration." + "  " + _
                "For a mg/l DO calibration you must have a sample of water for which you know the DO value in mg/l." + "  " + _
                "Turn the Selratec upside down, screw on the open-ended calibration cup, and pour your calibration standard into the cup until at least one inch of calibration solution covers the sensor." + "  " + _
                "The unshaded box indicates the current Selratec reading for the parameter you're calibrating  " + _
                "When this reading has stabilized to your satisfaction, click OK to continue the calibration process, or click Quit to return to the Main Menu with no change to your sensor's calibration."
            Case 16
                CalibrateSubFormHelp.myLabel = "Make sure that your DO sensor is well-maintained and ready for calibration." + "  " + _
                 "Prepare a 100% saturation standard by vigourously shaking up a half-liter of tap water in a one-liter bottle, and then letting the saolution stand for three minutes. " + _
                "Turn the Selratec upside down, screw on the open-ended calibration cup, and pour your calibration standard into the cup until at least one inch of calibration solution covers the sensor." + "  " + _
                "The unshaded box indicates the current Selratec reading for the parameter you're calibrating  " + _
                "When this reading has stabilized to your satisfaction, click OK to continue the calibration process, or click Quit to return to the Main Menu with no change to your sensor's calibration."
            Case 17
                CalibrateSubFormHelp.myLabel = "Unlike Clark DO sensors, which have a one-point calibration, that ODO and HDO optical DO sensors can be calibrated with one-point or two-point calibrations." + "  " + _
                "A small number of Selratec users have accidently backed themselves into a calibration corner by typing the wrong calibration values during ODO and HDO calibrations, but you can restore the sensors' default settings by clicking the RESET box." + "  " + _
                "You can then re-calibrate the sensor if you wish."
            Case 18
                CalibrateSubFormHelp.myLabel = "DO can be reported as mg/l of dissolved oxygen or as % saturation, and can be calibrated in either mg/l or % saturation, but not both." + "  " + _
                    "The mg/l calibration is usually done to match the Selratec reading with a trusted reading from another source, such as a Winkler titration (old-fashioned method)." + "  " + _
                    "The more-common % saturation calibration can be done as a one-point calibration at 100%, or a two-point calibration at 100% and zero." + "  " + _
                    "The one-point % saturation method is recommended."
            Case 19
                CalibrateSubFormHelp.myLabel = "Make sure that your DO sensor is well-maintained and ready for calibration." + "  " + _
                    "Prepare a zero standard by dissolving sodium sulfite in water, or by bubbling nitrogen through water, or by buying zero-DO standards." + "  " + _
                    "Turn the Selratec upside down, screw on the open-ended calibration cup, and pour your calibration standard into the cup until at least one inch of calibration solution covers the sensor." + "  " + _
                    "The unshaded box indicates the current Selratec reading for the parameter you're calibrating  " + _
                    "When this reading has stabilized to your satisfaction, click OK to continue the calibration process, or click Quit to return to the Main Menu with no change to your sensor's calibration."
            Case 20
                CalibrateSubFormHelp.myLabel = "The HDO's sensing element is contained in the cap that unscrews from the tip opf the HDO sensor." + "  " + _
                    "Beause this sensing element has a finite lifetime, the sensor  produces a numerical indication of the condition of the sensing element."
            Case 21
                CalibrateSubFormHelp.myLabel = "Make sure that your level sensor and the desiccant cartridge are well-maintained and ready for calibration." + "  " + _
                "Make sure that the Selratec is not in water, and that the storage cup is not attched to the Selratec." + "  " + _
                "The unshaded box indicates the current Selratec reading for the parameter you're calibrating; this calibration will set that reading to zero." + "  " + _
                "When this reading has stabilized to your satisfaction, click OK to continue the calibration process, or click Quit to return to the Main Menu with no change to your sensor's calibration."
            Case 22
                CalibrateSubFormHelp.myLabel = "It may sound silly to ask that you type in the value of your zero calibration standard.  However, we let you type in a value in case your zero standard has a slight offset - for instance, if your de-ionized water has a slight blue-green algae offset due to trace organics in the water."
            Case 23
                CalibrateSubFormHelp.myLabel = "pH is typically calibrated using 2 point, a zero (7) and an offset (4 or 10).  If you are unsure what pH you may see in your tests, or expect a wide range, it might make sense to calibrate at 3 points."
            Case 27
                ' This Case and 23 are the highest steps. A token such as "Help27" must set
                ' helpStep to 27 to show this text.
                CalibrateSubFormHelp.myLabel = "The SRF for HDO is actually the sensor cap quality, a 100 means the cap is new or like new, a lower number means the quality is degrading.  Hamilton recommends replacement when the quality is 35 or below.  Even though this SRF is shown, the cal may fail at the next step if the reading wasn't stable enough."
        End Select
        ' ShowDialog is modal, so calibration input waits until help is closed.
        CalibrateSubFormHelp.ShowDialog()
    End Sub

    ''' <summary>
    ''' The caption decides what is sent. "OK" sends the typed value plus a space, and "Quit" sends
    ''' Exit and cancels. Any other caption is sent verbatim as the reply to an #OPTION prompt.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' Cleared on every click. The BP flag therefore survives only when the dialog ends through
        ' the BP button.
        Main.shouldShowBP = False
        ' StartsWith is case-sensitive, so a caption "ok" falls through to the verbatim branch and
        ' sends "ok".
        If OKButton.Text.StartsWith("OK") Then
            ' Example: typing 12.5 sends "12.5 ", with the trailing space.
            Main.SendSerialData(CalValText.Text + " ")
        ElseIf OKButton.Text.StartsWith("Quit") Then
            ' Exit is sent before the dialog cancels. The lines after End If still run on the
            ' closing form.
            Main.SendSerialData("Exit")
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            graphPoints.Clear()
            Me.Close()
        ElseIf OKButton.Text.StartsWith("NO") Then
            ' Any caption starting with "NO", such as "NONE", sends "CAL" instead of the caption.
            Main.SendSerialData("CAL")
        Else
            ' Example: a caption "Yes" set by SetButtons is sent as "Yes".
            Main.SendSerialData(OKButton.Text)
        End If
        ' Runs after every branch, including after Close.
        graphPoints.Clear()
        ' Emptied so that a later reading and a fresh entry start clean after the instrument
        ' answers.
        CurValText.Text = ""
        CalValText.Text = ""
    End Sub

    ''' <summary>
    ''' Cancels without sending Exit to the instrument.
    ''' </summary>
    Public Sub CloseWithError()
        ' Nothing is sent, and the text boxes keep their contents.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        graphPoints.Clear()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Same dispatch as OKButton_Click, keyed on this button's caption.
    ''' </summary>
    Private Sub QuitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuitButton.Click
        ' Shares its flag reset with OKButton_Click. Only the BP button sets the flag.
        Main.shouldShowBP = False
        If QuitButton.Text.StartsWith("OK") Then
            ' A Quit button whose caption is "OK" also submits the typed value, so the captions
            ' from SetButtons decide which button submits.
            Main.SendSerialData(CalValText.Text + " ")
        ElseIf QuitButton.Text.StartsWith("Quit") Then
            Main.SendSerialData("Exit")
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            graphPoints.Clear()
            Me.Close()
        ElseIf QuitButton.Text.StartsWith("NO") Then
            ' Matches the "NO" rule of the OK button and sends "CAL".
            Main.SendSerialData("CAL")
        Else
            Main.SendSerialData(QuitButton.Text)
        End If
        ' Runs after every branch, as in OKButton_Click.
        graphPoints.Clear()
        CurValText.Text = ""
        CalValText.Text = ""
    End Sub

    ''' <summary>
    ''' Sends Exit and blocks the UI thread for one second before closing. shouldShowBP is set only
    ''' here; the OK and Quit buttons clear it.
    ''' </summary>
    Private Sub BPButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPButton.Click
        ' Set first. The modal dialog closes once the handler returns, after the sleep and the
        ' clean-up below.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Main.SendSerialData("Exit")
        ' Blocks the UI thread. Paints, readings that need the UI and clicks all wait until it
        ' ends.
        Threading.Thread.Sleep(1000)
        graphPoints.Clear()
        CurValText.Text = ""
        CalValText.Text = ""
        ' Set after the clean-up, so it is still True when the dialog returns. An OK or Quit click
        ' on a later showing clears it.
        Main.shouldShowBP = True
        Me.Close()
    End Sub
End Class
