''' <summary>Tests of the trial analysis from a force-plate export or a saved trial.</summary>
Public Class TrialTests

    ''' <summary>
    ''' Writes a synthetic countermovement jump and points the global filename at it before
    ''' OpenDataFile reads it. The returned Cmj carries the expected times and peak.
    ''' </summary>
    Friend Shared Function OpenExport(mass As Double, rate As Integer) As Cmj
        Dim jump = Cmj.Export(Ui.Temp & "cmj.xlsx", mass, rate)
        filename = Ui.Temp & "cmj.xlsx"
        App.Forms.MainForm.OpenDataFile(False)
        Return jump
    End Function

    ''' <summary>
    ''' The tolerances are ±1 % on peak force, ±3 ms on take-off and flight time, and ±5 ms on
    ''' contraction time. For 70 kg, W = 686.5 N, so take-off is 1.7 + 0.03 × (1 − 50/686.5) ≈
    ''' 1.7278 s.
    ''' </summary>
    Private Shared Sub AssertResults(jump As Cmj)
        Assert.InRange(peakforce, 0.99 * jump.Peak, 1.01 * jump.Peak)
        Assert.InRange(takeoff, jump.Takeoff - 0.003, jump.Takeoff + 0.003)
        Assert.InRange(landing - takeoff, jump.Landing - jump.Takeoff - 0.003, jump.Landing - jump.Takeoff + 0.003)
        ' ConTm(reps + 1) must match the time from movement start to take-off. For 70 kg, movement
        ' starts at 1.0 + 0.4 × asin(50/300)/π ≈ 1.0213 s, so the expected value is about 0.7065
        ' s.
        Assert.InRange(ConTm(reps + 1), jump.Takeoff - jump.MoveStart - 0.005, jump.Takeoff - jump.MoveStart + 0.005)
        ' A 0.4 s flight means 0.2 s rising, a take-off speed of 1.96 m/s, and a height of v²/2g ≈
        ' 0.196 m, checked within ±20 %.
        Assert.InRange(maxdis, 0.8 * 0.196, 1.2 * 0.196)                        ' g t² / 8 for a 0.4 s flight
    End Sub

    <Fact>
    Public Sub OpenExport_ThenItsSavedTrial_GiveTheJumpAsBuilt()
        Ui.Run(Sub()
                   Dim jump = OpenExport(70, 1000)
                   ' At 1000 Hz the segments give 1000 + 400 + 300 + 30 + 400 + 30 + 300 + 500 =
                   ' 2960 samples.
                   Assert.Equal(jump.Force.Count, SampleCount)
                   Assert.Equal(70.0F, SubjectBodyMass)
                   AssertResults(jump)
                   ' The force label shows the peak force rounded to whole newtons.
                   Assert.Equal(Format(peakforce, "0"), App.Forms.MainForm.LabelForce.Text)

                   App.Forms.MainForm.SaveTrial(Ui.Temp & "trial.txt")
                   ' The results are zeroed so that the reload must recompute them.
                   ' SubjectBodyMass must come back from the saved trial itself.
                   peakforce = 0 : takeoff = 0 : landing = 0 : maxdis = 0 : SubjectBodyMass = 0
                   filename = Ui.Temp & "trial.txt"
                   App.Forms.MainForm.OpenDataFile(False)
                   Assert.Equal(jump.Force.Count, SampleCount)
                   Assert.Equal(70.0F, SubjectBodyMass)
                   AssertResults(jump)
               End Sub)
    End Sub

    <Fact>
    Public Sub OpenDataFile_NotAnExport_LeavesNoTrial()
        Ui.Run(Sub()
                   ' other.xlsx lacks the export marker in A1, and other.txt is not a trial.
                   ' text.xlsx has the marker but text in its first data row.
                   Xlsx.Write(Ui.Temp & "other.xlsx", {New Object() {"Squad list"}, New Object() {"mass", 70}, New Object() {"rate", 1000}})
                   File.WriteAllText(Ui.Temp & "other.txt", "not a trial")
                   Xlsx.Write(Ui.Temp & "text.xlsx", {New Object() {"ForceDecks raw data export"}, New Object() {"mass", 70}, New Object() {"rate", 1000},
                              New Object() {"-"}, New Object() {"-"}, New Object() {"-"}, New Object() {"-"}, New Object() {"-"}, New Object() {0, "abc", 300}})
                   For Each name In {"other.xlsx", "other.txt", "text.xlsx"}
                       ' SampleCount is set to 5 before each open, so a result of 0 shows that the
                       ' failed open cleared it rather than leaving it unchanged.
                       SampleCount = 5
                       filename = Ui.Temp & name
                       App.Forms.MainForm.OpenDataFile(False)
                       Assert.Equal(0, SampleCount)
                       Assert.Equal("No trial data in " & FileNameOnly(filename), App.Forms.MainForm.LabelMessage.Text)
                       Assert.Equal(Cursors.Default, App.Forms.MainForm.Cursor)
                   Next
                   ' Only the first two files are checked for their specific status-log lines.
                   Assert.Contains(Ui.Temp & "other.xlsx is NOT a ForceDecks raw data export file", Ui.StatusLog())
                   Assert.Contains(Ui.Temp & "other.txt is NOT a BMS trial file", Ui.StatusLog())
               End Sub)
    End Sub

    <Fact>
    Public Sub OpenComparison_FillsCompArrays_KeepsTheLiveTrial()
        Ui.Run(Sub()
                   Dim jump = OpenExport(70, 1000)
                   ' The comparison is 85 kg at 500 Hz, giving half the samples of a 1000 Hz jump:
                   ' 1480.
                   Dim comp = Cmj.Export(Ui.Temp & "comp.xlsx", 85, 500)
                   Comparison = True
                   ' The comparison file is taken from the dialog's FileName, not from the global
                   ' filename.
                   App.Forms.MainForm.OpenFileDialogSystem.FileName = Ui.Temp & "comp.xlsx"
                   App.Forms.MainForm.OpenComparisonDataFile(False)
                   Assert.Equal(comp.Force.Count, compsamplecount)
                   Assert.Equal(85.0F, compweight)
                   Assert.Equal(500, compsamplerate)
                   ' The live trial's mass, rate and sample count must be untouched by loading the
                   ' comparison.
                   Assert.Equal(70.0F, SubjectBodyMass)
                   Assert.Equal(1000, SampleRate)
                   Assert.Equal(jump.Force.Count, SampleCount)
                   Assert.Equal(compsamplecount, App.Forms.MainForm.FastLineCompLeftForce.Count)
                   ' Take-off speed is g × 0.2 s ≈ 1.96 m/s whatever the mass or rate, so both
                   ' peaks agree within 2 %.
                   Assert.InRange(compvelocity.Max(), 0.98 * peakvel, 1.02 * peakvel)     ' the same jump, at its own rate
                   Comparison = False
               End Sub)
    End Sub

    <Fact>
    Public Sub ProcessAndPlot_TakesVelocityAndForceFromTheCheckedSources()
        Ui.Run(Sub()
                   Dim main = App.Forms.MainForm
                   Dim jump = OpenExport(70, 1000)
                   ' This is the velocity integrated from force, kept to compare the later runs
                   ' against.
                   Dim vForce = peakvel
                   For i = 0 To SampleCount - 1
                       displacementraw(i) = displacement(i) / 2             ' a displacement trace of half the movement
                   Next
                   Try
                       main.CheckCalculateFromForce.Checked = False
                       main.CheckCalculateFromDisplacement.Checked = True
                       main.ProcessAndPlot()
                       ' A displacement trace of half the movement should give roughly half the
                       ' velocity.
                       Assert.InRange(peakvel, 0.35 * vForce, 0.55 * vForce)
                       Dim w = 70 * Cmj.G
                       Assert.InRange(peakforce, w + 0.3 * (jump.Peak - w), w + 0.6 * (jump.Peak - w))    ' mass × (a + g)

                       ' With both boxes checked, velocity still comes from displacement, but the
                       ' measured force is kept.
                       main.CheckCalculateFromForce.Checked = True
                       main.ProcessAndPlot()
                       Assert.InRange(peakvel, 0.35 * vForce, 0.55 * vForce)
                       Assert.InRange(peakforce, 0.99 * jump.Peak, 1.01 * jump.Peak)        ' measured force kept
                   Finally
                       main.CheckCalculateFromDisplacement.Checked = False
                   End Try
                   main.ProcessAndPlot()
                   ' With displacement unchecked, velocity is again integrated from the unchanged
                   ' force, so it must equal the first value exactly.
                   Assert.Equal(vForce, peakvel)
               End Sub)
    End Sub
End Class
