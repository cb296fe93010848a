''' <summary>Tests of the analysis (integrate, smooth, differentiate).</summary>
Public Class AnalysisTests

    <Fact>
    Public Sub CalcFromForce_StandingStillAtBodyWeight_DoesNotMove_ASteadyPushMovesHalfATSquared()
        Ui.Run(Sub()
                   ' Sets the globals CalcFromForce reads. With weight at 70 kg, a force of 70 ×
                   ' 9.807 N equals body weight, so net force is zero and acceleration, velocity
                   ' and displacement should all stay at zero.
                   SampleCount = 2000 : weight = 70
                   For i = 0 To SampleCount - 1
                       force(i) = 70 * 9.807
                   Next
                   CalcFromForce()
                   For i = 0 To SampleCount - 1
                       Assert.InRange(velocity(i), -0.000001F, 0.000001F)
                       Assert.InRange(displacement(i), -0.000001F, 0.000001F)
                       Assert.InRange(acceleration(i), -0.001F, 0.001F)
                   Next

                   For i = 0 To SampleCount - 1
                       force(i) = 70 * (9.807 + 1)                                  ' 1 m/s² from rest
                   Next
                   CalcFromForce()
                   ' The net force is 70 N on 70 kg, which is 1 m/s². Index 1000 is one second in
                   ' at 1000 samples a second, so v = a·t = 1 m/s and s = ½·a·t² = 0.5 m.
                   Assert.InRange(velocity(1000), 0.9999F, 1.0001F)
                   Assert.InRange(displacement(1000), 0.4998F, 0.5002F)
               End Sub)
    End Sub

    <Fact>
    Public Sub Smooth_ConstantSignal_StaysUnchanged()
        Ui.Run(Sub()
                   Dim data(1000) As Single
                   For i = 0 To 999
                       data(i) = 686.5F
                   Next
                   ' A constant should come through unchanged at every sample, the padded ends
                   ' included, so all 1000 samples are checked.
                   Smooth(1000, data, 1000, 50)
                   For i = 0 To 999
                       Assert.InRange(data(i), 686.49F, 686.51F)
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub Differentiate_DisplacementRamp_GivesItsSlope()
        Ui.Run(Sub()
                   SampleCount = 1000
                   For i = 0 To SampleCount - 1
                       displacementraw(i) = 0.5F * i / 1000   ' 0.5 m/s
                   Next
                   Differentiate()
                   ' The middle 800 samples are clear of the ends, so they get the tight range.
                   ' The next line allows the ends to bend.
                   Assert.All(velocity.Skip(100).Take(800), Sub(v) Assert.InRange(v, 0.499F, 0.501F))
                   Assert.All(velocity.Take(SampleCount), Sub(v) Assert.InRange(v, 0.475F, 0.525F))   ' Smooth's end padding bends the ends
               End Sub)
    End Sub

    <Fact>
    Public Sub Smooth_KeepsWhatIsBelowTheCutoff_RemovesWhatIsAbove()
        Ui.Run(Sub()
                   For Each c In {Tuple.Create(5.0, 0.95F, 1.05F), Tuple.Create(50.0, 0.0F, 0.2F)}    ' Hz, amplitude kept
                       Dim data(2000) As Single
                       For i = 0 To 1999
                           ' Samples are 1 ms apart, matching the 1000 passed to Smooth, so Item1
                           ' is the sine's frequency in Hz. The 15 lies between the 5 Hz that is
                           ' kept and the 50 Hz that is removed.
                           data(i) = CSng(Math.Sin(2 * Math.PI * c.Item1 * i / 1000))
                       Next
                       Smooth(2000, data, 1000, 15)
                       ' The peak is taken over samples 500 to 1499 so that end effects stay out
                       ' of the measured amplitude.
                       Assert.InRange(data.Skip(500).Take(1000).Max(), c.Item2, c.Item3)
                   Next
               End Sub)
    End Sub
End Class
