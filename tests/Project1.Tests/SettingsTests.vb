''' <summary>Tests of the settings kept in the INI file (configfile).</summary>
Public Class SettingsTests

    <Fact>
    Public Sub Ini_ValueComesBack_MissingKeyGivesAndWritesDefault()
        ' Ui.Run gives each test a new temp folder and sets configfile to BMS.ini inside it, so
        ' these reads start from an INI file that does not exist yet.
        Ui.Run(Sub()
                   ' Reading back with the default "English" checks that the stored value wins
                   ' over the default.
                   Assert.True(AddToINI("Options", "language", "Thai", configfile))
                   Assert.Equal("Thai", GetFromINI("Options", "language", "English", configfile))

                   Assert.Equal("15", GetFromINI("Data Analysis", "dispfiltercutoff", "15", configfile))
                   ' A default of "99" still returns "15", so the first read must have stored its
                   ' default of "15" in the file.
                   Assert.Equal("15", GetFromINI("Data Analysis", "dispfiltercutoff", "99", configfile))   ' written on first read
                   Assert.Equal("", GetFromINI("Files and Folders", "lastdatafile", "", configfile))
                   Assert.DoesNotContain("lastdatafile", File.ReadAllText(configfile))                    ' an empty default is not written

                   AddToINI("Sampling and Calibration", "forcecalfactor", "0,0125", configfile)            ' a comma-decimal culture's CStr
                   ' Val stops at a comma, so Val("0,0125") would give 0. The test expects the
                   ' read to hand back text that Val parses as 0.0125.
                   Assert.Equal(0.0125, Val(GetFromINI("Sampling and Calibration", "forcecalfactor", "0.01", configfile)))
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveThenLoadSettings_KeepsCalibrationAndOptions()
        Ui.Run(Sub()
                   Try
                       LoadSettings()                                       ' as at start: every setting has a value
                       forcecalfactor = 0.0123 : dispcalfactor = 0.0456
                       ' Audio feedback is set only on the checkbox, and audiotrue is cleared
                       ' before the reload. Asserting audiotrue afterwards shows that the saved
                       ' value comes from the checkbox.
                       App.Forms.BMSCoach.CheckBoxAudioFeedback.Checked = True
                       showfeedback = True : targetscore = 2.5 : feedbackvariable = "Peak Force"
                       SaveSettings()

                       forcecalfactor = 0 : dispcalfactor = 0 : audiotrue = False
                       showfeedback = False : targetscore = 0 : feedbackvariable = ""
                       LoadSettings()
                       ' The F literals compare Single values, so the saved text must round-trip
                       ' exactly to the same Single.
                       Assert.Equal(0.0123F, forcecalfactor)
                       Assert.Equal(0.0456F, dispcalfactor)
                       Assert.True(audiotrue)
                       Assert.True(showfeedback)
                       Assert.Equal(2.5F, targetscore)
                       Assert.Equal("Peak Force", feedbackvariable)

                       loading = True                                   ' nothing is written while loading
                       forcecalfactor = 9
                       SaveSettings()
                       LoadSettings()
                       ' The 9 was never written, so the reload brings back the 0.0123 saved
                       ' earlier.
                       Assert.Equal(0.0123F, forcecalfactor)
                   Finally
                       ' The forms are shared by every test on the one UI thread, so the checkbox
                       ' is reset even if an assertion fails.
                       App.Forms.BMSCoach.CheckBoxAudioFeedback.Checked = False
                   End Try
               End Sub)
    End Sub
End Class
