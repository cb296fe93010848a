''' <summary>
''' A small tool window that acts on the chart and trial data held by MainForm and by shared
''' module-level variables. It copies the visible span of the checked plot channels to the clipboard
''' as space-delimited text. It can also copy or print the chart image, switch the x axis between
''' time and velocity, shift a comparison trace, and crop the trial to the visible window. Most
''' handlers change shared state and then call MainForm.PlotSeries or ProcessAndPlot so the chart
''' redraws from it. A timer that runs from Load to Closed keeps the window in front.
''' </summary>
Public Class GraphActions

    Private Sub GraphActions_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' The window's top-left corner is placed at the mouse pointer when it first appears.
        Me.Left = Cursor.Position.X
        Me.Top = Cursor.Position.Y

    End Sub

    Private Sub ButtonCopyGraphData_Click(sender As Object, e As EventArgs) Handles ButtonCopyGraphData.Click

        Dim AllText As String = ""
        Dim Delimiter As String = " "

        ' The header row lists time and then each checked channel in a fixed order. The data rows
        ' test the same checkboxes in the same order, so the columns line up, and every row ends
        ' with a trailing delimiter.
        Clipboard.Clear()

        AllText = AllText & "time" & Delimiter
        If MainForm.CheckBoxPlotDisplacement.Checked Then AllText = AllText & "displacement" & Delimiter
        If MainForm.CheckBoxPlotVelocity.Checked Then AllText = AllText & "velocity" & Delimiter
        If MainForm.CheckBoxPlotAcceleration.Checked Then AllText = AllText & "acceleration" & Delimiter
        If MainForm.CheckBoxPlotPower.Checked Then AllText = AllText & "power" & Delimiter
        If MainForm.CheckBoxPlotForce.Checked Then AllText = AllText & "force" & Delimiter
        If MainForm.CheckBoxPlotLeftForce.Checked Then AllText = AllText & "leftforce" & Delimiter
        If MainForm.CheckBoxPlotRightForce.Checked Then AllText = AllText & "rightforce" & Delimiter
        AllText = AllText & vbNewLine

        Dim j As Integer
        Dim LeftIndex, RightIndex As Integer

        ' Determine left and right x axis indecies
        LeftIndex = MainForm.TChartBMS.Axes.Bottom.Minimum * SampleRate
        ' Axis limits are read as seconds. Assigning to Integer rounds to the nearest index, so
        ' 0.25 s at 2000 samples/s gives index 500. On a velocity base the limits are velocities,
        ' and the whole trial is shown, so all of it is taken.
        RightIndex = MainForm.TChartBMS.Axes.Bottom.Maximum * SampleRate
        If graphvelocitybased Then LeftIndex = 0 : RightIndex = SampleCount - 1

        ' Both ends are inclusive, so a 0 to 1 s window at 2000 samples/s gives 2001 rows.
        For j = LeftIndex To RightIndex

            ' The time column is recomputed from the index, so j = 500 at 2000 samples/s prints
            ' 0.250, and every value is rounded to three decimals.
            AllText = AllText & Format(j / SampleRate, "0.000") & Delimiter
            If MainForm.CheckBoxPlotDisplacement.Checked Then AllText = AllText & Format(displacement(j), "0.000") & Delimiter
            If MainForm.CheckBoxPlotVelocity.Checked Then AllText = AllText & Format(velocity(j), "0.000") & Delimiter
            If MainForm.CheckBoxPlotAcceleration.Checked Then AllText = AllText & Format(acceleration(j), "0.000") & Delimiter
            If MainForm.CheckBoxPlotPower.Checked Then AllText = AllText & Format(power(j), "0.000") & Delimiter
            If MainForm.CheckBoxPlotForce.Checked Then AllText = AllText & Format(force(j), "0.000") & Delimiter
            If MainForm.CheckBoxPlotLeftForce.Checked Then AllText = AllText & Format(forceleft(j), "0.000") & Delimiter
            If MainForm.CheckBoxPlotRightForce.Checked Then AllText = AllText & Format(forceright(j), "0.000") & Delimiter

            AllText = AllText & vbNewLine

        Next

        Clipboard.SetText(AllText)

    End Sub

    Private Sub ButtonCopyGraph_Click(sender As Object, e As EventArgs) Handles ButtonCopyGraph.Click
        ' The buffer style is switched off before exporting. The PNG is always 1500 by 1000 pixels
        ' in colour, whatever the on-screen chart size.
        MainForm.TChartBMS.Graphics3D.BufferStyle = Steema.TeeChart.Drawing.BufferStyle.None
        With MainForm.TChartBMS.Export.Image.PNG
            .Height = 1000
            .Width = 1500
            .GrayScale = False
            .CopyToClipboard()
        End With
    End Sub

    Private Sub ButtonPrintGraph_Click(sender As Object, e As EventArgs) Handles ButtonPrintGraph.Click

        ' Opens the chart's print preview rather than printing straight away.
        MainForm.TChartBMS.Printer.Preview()

    End Sub

    Private Sub GraphActions_Leave(sender As Object, e As EventArgs) Handles Me.Leave

        ' When focus leaves, the window pulls itself forward and becomes TopMost so it stays above
        ' MainForm.
        Me.BringToFront()
        Me.TopMost = True

    End Sub

    Private Sub GraphActions_Load(sender As Object, e As EventArgs) Handles Me.Load

        TimerGraphActions.Enabled = True

        ' The button caption decides what ButtonCompare does, so it is matched to the shared
        ' Comparison flag when the window loads.
        If Comparison Then ButtonCompare.Text = "Close Comparison"

    End Sub

    Private Sub GraphActions_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        TimerGraphActions.Enabled = False

    End Sub

    Private Sub TimerGraphActions_Tick(sender As Object, e As EventArgs) Handles TimerGraphActions.Tick

        Me.BringToFront()

    End Sub

    Private Sub ButtonCompare_Click(sender As Object, e As EventArgs) Handles ButtonCompare.Click
        ' Toggles on the caption. Opening sets Comparison and has MainForm load a comparison file,
        ' while closing clears the flag and replots without it.
        If ButtonCompare.Text = "Open Comparison" Then
            ButtonCompare.Text = "Close Comparison"
            Comparison = True
            MainForm.OpenComparisonDataFile(True)
        Else
            ButtonCompare.Text = "Open Comparison"
            Comparison = False
            MainForm.PlotSeries()
        End If
    End Sub

    Private Sub ButtonRight1_Click(sender As Object, e As EventArgs) Handles ButtonRight1.Click

        ' The offset is shared state that accumulates across clicks with no limit here, and
        ' PlotSeries applies it when it redraws. The other three shift buttons work the same way
        ' with steps of -1, -10 and +10.
        comparisonoffset += 1
        MainForm.PlotSeries()

    End Sub

    Private Sub ButtonLeft1_Click(sender As Object, e As EventArgs) Handles ButtonLeft1.Click

        comparisonoffset -= 1
        MainForm.PlotSeries()

    End Sub

    Private Sub ButtonLeft10_Click(sender As Object, e As EventArgs) Handles ButtonLeft10.Click

        comparisonoffset -= 10
        MainForm.PlotSeries()

    End Sub

    Private Sub ButtonRight10_Click(sender As Object, e As EventArgs) Handles ButtonRight10.Click

        comparisonoffset += 10
        MainForm.PlotSeries()

    End Sub

    Private Sub RadioButtonGraphTimeBase_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonGraphTimeBase.CheckedChanged

        ' Both flags are set together so that exactly one of them is true, which the copy and crop
        ' handlers rely on through graphvelocitybased.
        graphtimebased = True
        graphvelocitybased = False
        MainForm.TChartBMS.Axes.Bottom.Title.Text = "time (s)"
        MainForm.PlotSeries()

    End Sub

    Private Sub RadioButtonGraphVelocityBase_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonGraphVelocityBase.CheckedChanged

        graphtimebased = False
        graphvelocitybased = True

        MainForm.TChartBMS.Axes.Bottom.Title.Text = "velocity (m/s)"
        MainForm.PlotSeries()

    End Sub

    Private Sub ButtonCropData_Click(sender As Object, e As EventArgs) Handles ButtonCropData.Click
        ' Only OK goes on, while Cancel leaves the data and the axes untouched.
        If MsgBox("Cropping the data cannot be undone. Continue?", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
        Dim LeftIndex, RightIndex As Integer

        ' Determine left and right x axis indecies
        LeftIndex = MainForm.TChartBMS.Axes.Bottom.Minimum * SampleRate
        RightIndex = MainForm.TChartBMS.Axes.Bottom.Maximum * SampleRate
        ' On a velocity base the whole trial is shown, so all SampleCount samples are kept.
        If graphvelocitybased Then LeftIndex = 0 : RightIndex = SampleCount
        CropTrial(LeftIndex, RightIndex)

        ' After the crop, the axis is reset to span the remaining samples, for example 3000
        ' samples at 2000 samples/s gives 0 to 1.5 s.
        MainForm.TChartBMS.Axes.Bottom.Minimum = 0
        MainForm.TChartBMS.Axes.Bottom.Maximum = SampleCount / SampleRate

        ' The new end time is written into the time target box, and ProcessAndPlot then
        ' reprocesses and redraws the cropped trial.
        MainForm.TextTimeTarget.Text = Str(MainForm.TChartBMS.Axes.Bottom.Maximum)
        MainForm.ProcessAndPlot()
    End Sub
End Class
