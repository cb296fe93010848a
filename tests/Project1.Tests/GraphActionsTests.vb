''' <summary>Tests of the graph actions on the displayed trial.</summary>
Public Class GraphActionsTests

    <Fact>
    Public Sub CopyDataDisplayed_PutsTheShownRowsOnTheClipboard()
        Ui.Run(Sub()
                   TrialTests.OpenExport(70, 1000)
                   Dim bottom = App.Forms.MainForm.TChartBMS.Axes.Bottom
                   Dim actions = App.Forms.GraphActions
                   Try
                       bottom.Minimum = 1.0 : bottom.Maximum = 1.5              ' zoomed to 1.0 - 1.5 s
                       actions.Show()
                       actions.ButtonCopyGraphData.PerformClick()
                       ' The clipboard text holds one row per line, so it is split on newlines and
                       ' blank entries are dropped.
                       Dim lines = Clipboard.GetText().Split({vbNewLine}, StringSplitOptions.RemoveEmptyEntries)
                       Assert.Equal("time displacement velocity force", lines(0).Trim())
                       Assert.Equal(502, lines.Length)
                       Assert.Equal(String.Join(" ", "1.250", Format(displacement(1250), "0.000"), Format(velocity(1250), "0.000"),
                                                Format(force(1250), "0.000")), lines(251).Trim())
                       Assert.StartsWith("1.500 ", lines(501))
                   Finally
                       actions.Close()
                       ' Restores automatic scaling so that later tests see the whole trial.
                       bottom.Automatic = True
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub CropData_KeepsTheShownStretchAsTheTrial()
        Ui.Run(Sub()
                   Dim jump = TrialTests.OpenExport(70, 1000)
                   Dim flight = landing - takeoff
                   ' This is the sample at 1.0 s, which the crop should make the first sample.
                   Dim dipstart = forceraw(1000)
                   Dim bottom = App.Forms.MainForm.TChartBMS.Axes.Bottom
                   Dim actions = App.Forms.GraphActions
                   Try
                       bottom.Minimum = 1.0 : bottom.Maximum = 2.5
                       actions.Show()
                       Ui.Accept = True                                          ' answers "cannot be undone" with OK
                       actions.ButtonCropData.PerformClick()
                       Assert.NotEmpty(Ui.Dismissed)
                       ' Cropping 1.0 to 2.5 s at 1000 samples a second keeps 1500 samples. Times
                       ' shift back by 1.0 s, so takeoff moves by that much while flight time
                       ' stays within a few ms.
                       Assert.Equal(1500, SampleCount)
                       Assert.Equal(dipstart, forceraw(0))
                       Assert.InRange(takeoff, jump.Takeoff - 1.0 - 0.003, jump.Takeoff - 1.0 + 0.003)
                       Assert.InRange(landing - takeoff, flight - 0.002, flight + 0.002)
                   Finally
                       actions.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub VelocityBase_DrawsEachTraceInTimeOrder()
        Ui.Run(Sub()
                   TrialTests.OpenExport(70, 1000)
                   Dim actions = App.Forms.GraphActions
                   Try
                       actions.Show()
                       actions.RadioButtonGraphVelocityBase.Checked = True
                       ' In velocity base, the force trace's x values are the velocities, kept in
                       ' sample order rather than sorted.
                       Dim xs = App.Forms.MainForm.FastLineForce.XValues
                       Assert.Equal(SampleCount, xs.Count)
                       Assert.Equal(velocity.Take(SampleCount).Select(Function(v) CDbl(v)), Enumerable.Range(0, xs.Count).Select(Function(i) xs(i)))

                       Dim count = SampleCount                                   ' copy and crop take the whole trial, in time
                       actions.ButtonCopyGraphData.PerformClick()
                       Dim lines = Clipboard.GetText().Split({vbNewLine}, StringSplitOptions.RemoveEmptyEntries)
                       Assert.Equal(count + 1, lines.Length)
                       ' The header is followed by one line per sample, and the first sample is at
                       ' time zero.
                       Assert.StartsWith("0.000 ", lines(1))
                       Ui.Accept = True
                       actions.ButtonCropData.PerformClick()
                       ' In this mode the crop keeps every sample.
                       Assert.Equal(count, SampleCount)
                   Finally
                       ' Switches back to time base so that later tests get the default view.
                       actions.RadioButtonGraphTimeBase.Checked = True
                       actions.Close()
                   End Try
               End Sub)
    End Sub
End Class
