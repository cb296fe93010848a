''' <summary>Tests of the coaching dashboard (bars against a target, results grid).</summary>
Public Class DashboardTests

    ''' <summary>Shows the dashboard as the Options checkbox does, Reset, then a target and a measure picked.</summary>
    Private Shared Function ShowCoach(measure As String, target As String) As BMSCoach
        ' Ticking this box is how the main form brings up the coaching window, so the test opens
        ' it the same way.
        App.Forms.MainForm.CheckBoxShowFeedback.Checked = True
        Dim coach = App.Forms.BMSCoach
        ' Reset clears the bars and reps left over from earlier tests.
        coach.ButtonReset.PerformClick()
        coach.TextBoxTarget.Text = target
        ' Selecting some other measure first makes the next line a real change. That way the
        ' selection handler runs even when measure was already selected.
        coach.ListBoxFeedback.SelectedItem = If(measure = "Peak Power", "Peak Force", "Peak Power")
        coach.ListBoxFeedback.SelectedItem = measure
        Return coach
    End Function

    Private Shared Sub HideCoach()
        App.Forms.MainForm.CheckBoxShowFeedback.Checked = False
    End Sub

    ''' <summary>The bar colours the chart shows, left to right: G green, R red.</summary>
    Private Shared Function Bars() As String
        Dim chart = App.Forms.BMSCoach.TChartFeedback
        ' last starts blank so the first coloured column always adds a letter.
        Dim seq = "", last = " "c
        Using bmp As New Bitmap(chart.Width, chart.Height)
            chart.DrawToBitmap(bmp, New Rectangle(Point.Empty, chart.Size))
            ' Each column takes the colour of its topmost exactly green or red pixel. A run of one
            ' colour collapses to one letter, and any blank column ends a run, so columns G G
            ' blank R blank R R read as GRR. Two bars of one colour that touch with no gap read as
            ' one.
            For x = 0 To bmp.Width - 1
                Dim c = " "c
                For y = 0 To bmp.Height - 1
                    Dim p = bmp.GetPixel(x, y).ToArgb()
                    If p = Color.Green.ToArgb() Then c = "G"c : Exit For
                    If p = Color.Red.ToArgb() Then c = "R"c : Exit For
                Next
                If c <> " "c AndAlso c <> last Then seq &= c
                last = c
            Next
        End Using
        Return seq
    End Function

    Private Shared Sub Rep(velocity As Single, force As Single)
        ' Sets the rep's peaks directly, then computes the training data before redrawing, so the
        ' dashboard shows this rep.
        peakvel = velocity : peakforce = force
        App.Forms.BMSCoach.CalculateTrainingData()
        App.Forms.BMSCoach.UpdateDashboard()
    End Sub

    <Fact>
    Public Sub OpenTrial_WithDashboardShown_AddsABarAndFillsTheGrid()
        Ui.Run(Sub()
                   Try
                       MediaFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MediaFiles") & "/"
                       SubjectFirstName = "Ann" : SubjectLastName = "Lee" : SubjectID = "A01" : SubjectImageFile = Nothing
                       Dim coach = ShowCoach("Peak Height", "0.1")
                       ' One exported trial gives one rep, and its height clears the 0.1 m target,
                       ' so it gets a green bar.
                       TrialTests.OpenExport(70, 1000)
                       Assert.Equal(1, reps)
                       Assert.Equal(maxdis, MaxHt(1))
                       Assert.Equal(Format(maxdis, "0.000"), coach.LabelValue.Text)
                       Assert.Equal("G", Bars())
                       Dim grid = coach.DataGridMeasures
                       Assert.Equal({"Ann Lee", "A01", "#1"}, grid.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))
                       ' The grid holds a subject row plus 14 measure rows. Row 1 is jump height
                       ' in m, and row 5 is peak force as whole newtons with at least three
                       ' digits.
                       Assert.Equal(15, grid.Rows.Count)
                       Assert.Equal({"Jump Height", Format(maxdis, "0.000"), "m"}, grid.Rows(1).Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))
                       Assert.Equal({"Peak Force", Format(peakforce, "000"), "N"}, grid.Rows(5).Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))
                       Assert.Equal("Lee", coach.LabelLastName.Text)

                       For i = 0 To SampleCount - 1                                  ' left side 60 %, right 40 %
                           forceleft(i) = 0.6F * force(i) : forceright(i) = 0.4F * force(i)
                       Next
                       ' With a 60/40 split the sides differ by 0.2 of the total force. For a 2000
                       ' N peak the bottom axis should reach about −400 N and be symmetric about
                       ' zero.
                       coach.PlotForce()
                       Dim symmetry = coach.TChartSymmetry.Axes.Bottom
                       Assert.InRange(symmetry.Minimum, -0.2 * peakforce - 1, -0.2 * peakforce + 1)
                       Assert.Equal(-symmetry.Minimum, symmetry.Maximum)
                   Finally
                       HideCoach()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub NewBars_GreenAtOrAboveTarget_RedBelow_MeasureChangeRecolours()
        Ui.Run(Sub()
                   Try
                       Dim coach = ShowCoach("Peak Velocity", "2")
                       ' Against a 2 m/s target, 2.5 is above and green, 1.5 is below and red, and
                       ' 2.0 is equal and green, so reaching the target counts as success.
                       Rep(2.5, 1500)
                       Assert.Equal("G", Bars())
                       Rep(1.5, 2500)
                       Assert.Equal("GR", Bars())
                       Rep(2.0, 1800)                                    ' at target
                       Assert.Equal("GRG", Bars())
                       Assert.Equal(Color.LightGreen, coach.LabelRatio.ForeColor)

                       ' Changing the target alone draws nothing. Bars change only when a rep
                       ' arrives or the chart is rebuilt.
                       coach.TextBoxTarget.Text = "2000"
                       Assert.Equal(3, coach.Bar1.Count)                 ' no new rep, no new bar
                       coach.ListBoxFeedback.SelectedItem = "Peak Force" ' rebuilt against 2000 N
                       ' The rebuilt forces 1500, 2500 and 1800 against 2000 N give red, green,
                       ' red.
                       Assert.Equal("RGR", Bars())
                       Assert.Equal("Peak Force", feedbackvariable)

                       ShowCoach("Min Velocity", "0.5")
                       minvel = -1.2F : Rep(2.5, 1500)                   ' below the target: green, as the rebuild shows it
                       minvel = 0.8F : Rep(2.5, 1500)
                       ' For Min Velocity the colouring is reversed: −1.2 is below 0.5 and green,
                       ' and 0.8 is above and red. Switching away and back rebuilds the same
                       ' colours the live reps had.
                       Assert.Equal("GR", Bars())
                       coach.ListBoxFeedback.SelectedItem = "Peak Force"
                       coach.ListBoxFeedback.SelectedItem = "Min Velocity"
                       Assert.Equal("GR", Bars())
                   Finally
                       HideCoach()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub EmptyOrTextTarget_DoesNotThrow()
        Ui.Run(Sub()
                   Try
                       ' The first rep runs with no target, then the target becomes text. Two reps
                       ' must still give two bars, and the target score falls back to 0.
                       Dim coach = ShowCoach("Peak Velocity", "")
                       Rep(2.5, 1500)
                       coach.TextBoxTarget.Text = "abc"
                       coach.ListBoxFeedback.SelectedItem = "Peak Force"
                       Rep(1.5, 1000)
                       Assert.Equal(2, Bars().Length)
                       Assert.Equal(0.0F, targetscore)
                   Finally
                       HideCoach()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub AfterReset_EditingTheTarget_AddsNoBar()
        Ui.Run(Sub()
                   Try
                       ' Shown without ShowCoach, so no target or measure is picked before Reset.
                       App.Forms.MainForm.CheckBoxShowFeedback.Checked = True
                       Dim coach = App.Forms.BMSCoach
                       coach.ButtonReset.PerformClick()                  ' the next rep goes through the rebuild
                       Rep(2.5, 1500)
                       Rep(1.5, 2500)
                       coach.TextBoxTarget.Text = "3"
                       ' Both reps drew a bar, and the target edit afterwards drew none.
                       Assert.Equal(2, coach.Bar1.Count)
                   Finally
                       HideCoach()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub VariableDisplay_PlacesEachTileWhereAsked()
        Ui.Run(Sub()
                   Dim panel = App.Forms.BMSCoach.PanelVariables
                   ' Each call adds its tile at the end of the panel's controls, so the last two
                   ' controls are these tiles in call order.
                   App.Forms.BMSCoach.VariableDisplay("Jump Height", "m", 0.45, 10, 20)
                   App.Forms.BMSCoach.VariableDisplay("Peak Force", "N", 2100, 90, 20)
                   Assert.Equal(New Point(10, 20), panel.Controls(panel.Controls.Count - 2).Location)
                   Assert.Equal(New Point(90, 20), panel.Controls(panel.Controls.Count - 1).Location)
               End Sub)
    End Sub

    <Fact>
    Public Sub GridPeakVelocity_IsTheLatestRep()
        Ui.Run(Sub()
                   Try
                       Dim coach = ShowCoach("Peak Velocity", "2")
                       ' Three reps in order. Row 3 of the summaries should show the last one,
                       ' 2.550 m/s to three decimals.
                       Rep(2.3, 1500) : Rep(1.96, 1500) : Rep(2.55, 1500)
                       coach.UpdateSummaries()
                       Assert.Equal({"Peak Velocity", "2.550", "m/s"}, coach.DataGridMeasures.Rows(3).Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))
                   Finally
                       HideCoach()
                   End Try
               End Sub)
    End Sub
End Class
