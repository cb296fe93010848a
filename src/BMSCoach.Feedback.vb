' Drives the feedback dashboard of the BMSCoach form, which shows each repetition's chosen measure
' against a typed target. The load handler sets the audio checkbox from audiotrue, sizes the
' controls and titles the force and symmetry chart axes. UpdateDashboard shows the latest
' repetition's value and its ratio to the target. It either adds one coloured bar per new
' repetition or, when NewGraph is set, redraws every repetition. The shared counter bars and the
' flag NewGraph decide which path runs. Closing the form unchecks the main form's show-feedback
' checkbox.
Partial Public Class BMSCoach

    ''' <summary>
    ''' The axis titles are swapped between the two charts: the force graph has time on the bottom
    ''' and force on the left, while the symmetry chart has force on the bottom and time on the
    ''' left.
    ''' </summary>
    Private Sub FormDashboard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Audio feedback
        If audiotrue Then
            Me.CheckBoxAudioFeedback.Checked = True
        Else
            Me.CheckBoxAudioFeedback.Checked = False
        End If

        ' Set size of form objects
        DashboardFormResize()

        ' Reset TChart
        TChartForceGraph.Axes.Bottom.Title.Text = "time (s)"
        TChartForceGraph.Axes.Bottom.Title.Shape.Color = Color.LightYellow
        TChartForceGraph.Axes.Left.Title.Text = "force (N)"
        TChartForceGraph.Axes.Left.Title.Shape.Color = Color.LightYellow

        ' TChart Axis
        TChartForceGraph.Axes.Bottom.Title.Font.Size = 10
        TChartForceGraph.Axes.Bottom.Title.Font.Color = Color.White

        TChartForceGraph.Axes.Left.Title.Font.Size = 10
        TChartForceGraph.Axes.Left.Title.Font.Color = Color.White

        'TChart Symmetrygraph
        TChartSymmetry.Axes.Bottom.Title.Text = "force (N)"
        TChartSymmetry.Axes.Bottom.Title.Shape.Color = Color.LightYellow
        TChartSymmetry.Axes.Left.Title.Text = "time (s)"
        TChartSymmetry.Axes.Left.Title.Shape.Color = Color.LightYellow

        ' TChart Axis
        TChartSymmetry.Axes.Bottom.Title.Font.Size = 10
        TChartSymmetry.Axes.Bottom.Title.Font.Color = Color.White

        TChartSymmetry.Axes.Left.Title.Font.Size = 10
        TChartSymmetry.Axes.Left.Title.Font.Color = Color.White

        ' Reset and the repaint run last, after the checkbox state and the chart titles are
        ' already in place.
        Reset()

        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Unchecks the main form's show-feedback box so that it no longer claims the dashboard is open
    ''' once this form has closed.
    ''' </summary>
    Private Sub FormDashboard_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' reset the checkbox on the main form
        My.Forms.MainForm.CheckBoxShowFeedback.CheckState = CheckState.Unchecked

    End Sub

    ''' <summary>
    ''' Called repeatedly during collection. Each value comes from the arrays at index reps, so the
    ''' labels always describe the latest repetition.
    ''' </summary>
    Public Sub UpdateDashboard()
        Dim ratio As Double
        Dim measure As String

        ' When feedback is switched off, this returns before the list box or any label is read.
        If Not showfeedback Then Exit Sub

        ' With no item selected, measure stays empty and matches no case below, so LabelValue
        ' keeps whatever text it held before.
        measure = ""

        If Not (ListBoxFeedback.SelectedItem Is Nothing) Then
            measure = ListBoxFeedback.SelectedItem.ToString()
        End If

        ' Leaves before touching any label during a calibration mode or while the form is hidden.
        If calmode <> datacollect Or Not Me.Visible Then Exit Sub
        ' Str puts a leading space before a non-negative number, so 5 becomes " 5". Val reads it
        ' back as 5 in the checks below.
        LabelCount.Text = Str(reps)

        ' Heights and velocities show three decimals, while force and power are rounded to whole
        ' units.
        Select Case measure
            Case "Peak Height"
                LabelValue.Text = Format(MaxHt(reps), "0.000")
                TChartFeedback.Axes.Left.Title.Text = "Distance (m)"
            Case "Min Height"
                LabelValue.Text = Format(MinHt(reps), "0.000")
                TChartFeedback.Axes.Left.Title.Text = "Distance (m)"
            Case "Peak Velocity"
                LabelValue.Text = Format(MaxV(reps), "0.000")
                TChartFeedback.Axes.Left.Title.Text = "Velocity (m/s)"
            Case "Min Velocity"
                LabelValue.Text = Format(MinV(reps), "0.000")
                TChartFeedback.Axes.Left.Title.Text = "Velocity (m/s)"
            Case "Peak Force"
                LabelValue.Text = Format(PkForce(reps), "0")
                TChartFeedback.Axes.Left.Title.Text = "Peak Force (N)"

            Case "Peak Power"
                LabelValue.Text = Format(PkPower(reps), "0")
                TChartFeedback.Axes.Left.Title.Text = "Power (W)"
        End Select

        ' The ratio is taken from the formatted text, so rounding applies first. For example, a
        ' force of 1234.6 becomes "1235" and a height of 0.4504 becomes "0.450". A value of 0
        ' leaves ratio at 0. A target of 0 or non-numeric text makes the ratio infinite, which
        ' counts as at or above target.
        If Val(LabelValue.Text) <> 0 Then
            ratio = Val((LabelValue.Text)) / Val((TextBoxTarget.Text))
        End If

        ' For example, 0.450 against a target of 0.500 gives 0.9, which is shown in salmon. Min
        ' measures are judged as the rebuild below judges them: only a value below the target is
        ' on target.
        LabelRatio.Text = Format(ratio, "0.0")
        Dim crossedover As Boolean
        ' Min measures compare the value with the target directly instead of using the ratio. For
        ' example, a min height of 0.2 against a target of 0.3 counts as crossed over, while a
        ' peak height of 0.2 against 0.3 gives a ratio of about 0.7 and does not.
        If If(measure.StartsWith("Min"), Val(LabelValue.Text) < Val(TextBoxTarget.Text), ratio >= 1) Then
            crossedover = True
            LabelRatio.ForeColor = Color.LightGreen
        Else
            crossedover = False
            LabelRatio.ForeColor = Color.LightSalmon
        End If

        ' The x axis runs from 1 to the rep count, but never ends below 3. A count of 2 gives an
        ' axis of 1 to 3, and a count of 7 gives 1 to 7.
        TChartFeedback.Axes.Bottom.Minimum = 1


        If Val(LabelCount.Text) >= 3 Then
            TChartFeedback.Axes.Bottom.Maximum = Val(LabelCount.Text)
        Else
            TChartFeedback.Axes.Bottom.Maximum = 3
        End If


        ' A bar is added only when the count has moved past bars, so repeated calls for the same
        ' repetition add no duplicate bars or sounds.
        If Not NewGraph Then

            If Val(LabelCount.Text) > bars Then
                If crossedover Then
                    ' Background play returns at once, so the sound does not hold up the chart
                    ' update.
                    If CheckBoxAudioFeedback.Checked Then My.Computer.Audio.Play(BMSDeclares.oversoundfile, AudioPlayMode.Background)
                    Bar1.Add(Val(LabelCount.Text), Val(LabelValue.Text), Color.Green)
                    bars = bars + 1
                Else
                    If CheckBoxAudioFeedback.Checked Then My.Computer.Audio.Play(BMSDeclares.undersoundfile, AudioPlayMode.Background)
                    Bar1.Add(Val(LabelCount.Text), Val(LabelValue.Text), Color.Red)
                    bars = bars + 1
                End If
            End If
            LineTarget.Add(Val(LabelCount.Text), Val(TextBoxTarget.Text), Color.Yellow)

        Else
            ' The rebuild path clears both series and redraws repetitions 1 to reps against the
            ' current target. In this path a peak value equal to the target is drawn red, and so
            ' is a min value equal to the target.
            Bar1.Clear()
            LineTarget.Clear()
            Select Case measure
                Case "Peak Height"
                    Dim n As Integer
                    For n = 1 To reps
                        If MaxHt(n) <= Val(TextBoxTarget.Text) Then
                            Bar1.Add(n, MaxHt(n), Color.Red)
                        Else
                            Bar1.Add(n, MaxHt(n), Color.Green)
                        End If
                        LineTarget.Add(n, Val(TextBoxTarget.Text), Color.Yellow)
                    Next
                Case "Min Height"
                    Dim n As Integer
                    For n = 1 To reps
                        If MinHt(n) >= Val(TextBoxTarget.Text) Then
                            Bar1.Add(n, MinHt(n), Color.Red)
                        Else
                            Bar1.Add(n, MinHt(n), Color.Green)
                        End If
                        LineTarget.Add(n, Val(TextBoxTarget.Text), Color.Yellow)
                    Next
                Case "Peak Velocity"
                    Dim n As Integer
                    For n = 1 To reps
                        If MaxV(n) <= Val(TextBoxTarget.Text) Then
                            Bar1.Add(n, MaxV(n), Color.Red)
                        Else
                            Bar1.Add(n, MaxV(n), Color.Green)
                        End If
                        LineTarget.Add(n, Val(TextBoxTarget.Text), Color.Yellow)
                    Next
                Case "Min Velocity"
                    Dim n As Integer
                    For n = 1 To reps
                        If MinV(n) >= Val(TextBoxTarget.Text) Then
                            Bar1.Add(n, MinV(n), Color.Red)
                        Else
                            Bar1.Add(n, MinV(n), Color.Green)
                        End If
                        LineTarget.Add(n, Val(TextBoxTarget.Text), Color.Yellow)
                    Next
                Case "Peak Force"
                    Dim n As Integer
                    For n = 1 To reps
                        If PkForce(n) <= Val(TextBoxTarget.Text) Then
                            Bar1.Add(n, PkForce(n), Color.Red)
                        Else
                            Bar1.Add(n, PkForce(n), Color.Green)
                        End If
                        LineTarget.Add(n, Val(TextBoxTarget.Text), Color.Yellow)
                    Next
                Case "Peak Power"
                    Dim n As Integer
                    For n = 1 To reps
                        If PkPower(n) <= Val(TextBoxTarget.Text) Then
                            Bar1.Add(n, PkPower(n), Color.Red)
                        Else
                            Bar1.Add(n, PkPower(n), Color.Green)
                        End If
                        LineTarget.Add(n, Val(TextBoxTarget.Text), Color.Yellow)
                    Next
            End Select
            ' Setting bars to reps marks every redrawn repetition as already charted. For example,
            ' after rebuilding 4 reps, the next call with a count of 5 appends only bar 5. If no
            ' measure was selected, the chart stays empty but both updates still run.
            NewGraph = False
            bars = reps
        End If
    End Sub

End Class
