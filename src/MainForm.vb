Imports MccDaq
Imports System.IO
Imports System.Globalization

Partial Public Class MainForm

    ''' <summary>
    ''' One XPVn_Support serves the timers, so its read-failure counters carry from tick to tick.
    ''' </summary>
    Dim XPV As New XPVn_Support
    ''' <summary>
    ''' Index of the first sample the period timer has not yet turned into force and displacement.
    ''' </summary>
    Dim convertedindex As Integer

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        InitialiseSettings()
        LoadSettings()
        FindBMSFolders()
        ChangeLanguage()
        CheckDateLegal()
        OpenSquadFile(SquadFileName)
        ' The licence is checked only when FindInterface reports an interface unit.
        If FindInterface() Then CheckValidLicense()

        ' Writing these texts raises each control's change event. TextTimeTarget's handler reads
        ' its value back through Val. The calibration boxes react only to Validated, so no
        ' calibration log is written here.
        TextBoxForceCalibrationFactor.Text = CStr(forcecalfactor)
        TextBoxVForceOffset.Text = CStr(forceoffset)
        TextBoxDisplacementCalibrationFactor.Text = CStr(dispcalfactor)
        TextBoxDisplacementOffset.Text = CStr(displacementoffset)
        TextTimeTarget.Text = CStr(targetsampletime)
        CheckBoxShowBrake.Checked = showbrakecontrol
        ' Setting the target text runs TextBoxTarget_TextChanged, which sets targetscore and calls
        ' UpdateDashboard. Setting the selected item raises the list's SelectedIndexChanged, which
        ' sets NewGraph and stores feedbackvariable from the selection.
        BMSCoach.TextBoxTarget.Text = CStr(targetscore)
        BMSCoach.ListBoxFeedback.SelectedItem = feedbackvariable
        BMSCoach.CheckBoxAudioFeedback.Checked = audiotrue
        ' The dashboard is shown or hidden through this box's CheckedChanged handler, which runs
        ' only when the value actually changes.
        CheckBoxShowFeedback.Checked = showfeedback

        ' While loading is True, PlotOption_CheckedChanged skips PlotSeries. Clearing it last lets
        ' later option changes redraw the graph.
        loading = False
    End Sub

    Private Sub ButtonExit_Click(sender As Object, e As EventArgs) Handles ButtonExit.Click
        ' Closing the form by other means raises only FormClosing, which saves no settings.
        SaveSettings()
        My.Settings.Save()
        Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' BMSclosing is set before the board is shut down, and MCCExit runs only when MCCStatus is
        ' True.
        BMSclosing = True
        If MCCStatus Then MCCExit()
    End Sub

    '######################### OPTIONS #########################

    Private Sub CalibrationTextBox_Validated(sender As Object, e As EventArgs) Handles TextBoxForceCalibrationFactor.Validated,
            TextBoxVForceOffset.Validated, TextBoxDisplacementCalibrationFactor.Validated, TextBoxDisplacementOffset.Validated
        ' Every Validated event rereads all four boxes, so leaving any one of them refreshes every
        ' calibration value. Val gives 0 for non-numeric text and reads only the leading number,
        ' so "1.5x" gives 1.5.
        forcecalfactor = Val(TextBoxForceCalibrationFactor.Text)
        forceoffset = Val(TextBoxVForceOffset.Text)
        dispcalfactor = Val(TextBoxDisplacementCalibrationFactor.Text)
        displacementoffset = Val(TextBoxDisplacementOffset.Text)
        ' The log is written on each validation, even when no value changed.
        WriteCalibrationLog()
    End Sub

    Private Sub TextTimeTarget_TextChanged(sender As Object, e As EventArgs) Handles TextTimeTarget.TextChanged
        ' This runs on every keystroke. An empty box gives 0, and the next start then computes a
        ' run length of 0 samples.
        targetsampletime = Val(TextTimeTarget.Text)
    End Sub

    Private Sub CheckBoxShowFeedback_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxShowFeedback.CheckedChanged
        ' BMSCoach's FormClosed handler unchecks this box, which runs this handler again and sets
        ' showfeedback back to False.
        showfeedback = CheckBoxShowFeedback.Checked
        If showfeedback Then BMSCoach.Show() Else BMSCoach.Hide()
    End Sub

    Private Sub CheckBoxShowBrake_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxShowBrake.CheckedChanged
        ' The shared flag showbrakecontrol holds the choice, and the brake window follows it.
        showbrakecontrol = CheckBoxShowBrake.Checked
        If showbrakecontrol Then BrakeControl.Show() Else BrakeControl.Hide()
    End Sub

    Private Sub PlotOption_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPlotForce.CheckedChanged,
            CheckBoxPlotLeftForce.CheckedChanged, CheckBoxPlotRightForce.CheckedChanged, CheckBoxPlotDisplacement.CheckedChanged,
            CheckBoxPlotVelocity.CheckedChanged, CheckBoxPlotAcceleration.CheckedChanged, CheckBoxPlotPower.CheckedChanged,
            CheckBoxShowPhases.CheckedChanged
        ' One handler serves all eight plot options. Once loading is over, any change redraws the
        ' whole chart from the current arrays.
        If Not loading Then PlotSeries()
    End Sub

    '######################### SQUAD #########################

    Private Sub ButtonOpenSquadFile_Click(sender As Object, e As EventArgs) Handles ButtonOpenSquadFile.Click
        ' Passes the literal "NA" rather than the saved squad path that the start-up call uses.
        OpenSquadFile("NA")
    End Sub

    ''' <summary>
    ''' Where no program opens the squad file (Mono on Linux cannot open a document), the user
    ''' edits it in a spreadsheet program of their own and the button still offers the refresh.
    ''' </summary>
    Private Sub ButtonEditSquadFile_Click(sender As Object, e As EventArgs) Handles ButtonEditSquadFile.Click
        ' Only a Win32Exception is caught here, and any other error from EditSquadFile propagates.
        ' On this one the status is reported and the button is relabelled.
        Try
            EditSquadFile()
        Catch ex As System.ComponentModel.Win32Exception
            ReportStatus("Unable to open " & SquadFileName & " in its program: " & ex.Message)
            ButtonEditSquadFile.Text = "Refresh Squad List"
        End Try
    End Sub

    Private Sub TextBoxSearchString_GotFocus(sender As Object, e As EventArgs) Handles TextBoxSearchString.GotFocus
        SquadSearchGotFocus()
    End Sub

    Private Sub TextBoxSearchString_LostFocus(sender As Object, e As EventArgs) Handles TextBoxSearchString.LostFocus
        SquadListLostFocus()
    End Sub

    Private Sub TextBoxSearchString_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchString.TextChanged
        ' Text equal to the prompt "Enter search text" starts no search. The dashboard's search
        ' box also writes into this box once a squad is loaded, so typing there searches the squad
        ' too.
        If TextBoxSearchString.Text <> "Enter search text" Then SquadSearchStringChanged()
    End Sub

    Private Sub ListBoxSquad_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxSquad.SelectedIndexChanged
        ' SquadListIndexChanged runs first, because the message label and the dashboard read
        ' SubjectID and the names after it.
        SquadListIndexChanged()
        LabelMessage.Text = SubjectID + " " + SubjectFirstName + " " + SubjectLastName
        ' A hidden dashboard is not refreshed here. UpdateSubjectDisplay next reaches it through
        ' FeedDashboard after a new trial.
        If BMSCoach.Visible Then BMSCoach.UpdateSubjectDisplay()
    End Sub

    '######################### TRIALS #########################

    Private Sub ButtonOpenData_Click(sender As Object, e As EventArgs) Handles ButtonOpenData.Click
        ' newtrial True and selecttrial False mark a user-chosen file, so FeedDashboard counts it
        ' as a new rep. The dashboard's bar double-click sets selecttrial True instead.
        newtrial = True
        selecttrial = False
        OpenDataFile(True)
    End Sub

    Private Sub ButtonCloseData_Click(sender As Object, e As EventArgs) Handles ButtonCloseData.Click
        ' Automatic scaling is restored before clearing, so the next plot sets its own time range.
        TChartBMS.Axes.Bottom.Automatic = True
        ClearTrial()
    End Sub

    Private Sub ClearTrial()
        ClearArrays()
        ResetGraphs()
        ResetReadings()
        ' SampleCount is zeroed last. OpenDataFile and StopStreaming read a count still at 0 as
        ' meaning no data.
        SampleCount = 0
    End Sub

    Private Sub ButtonSaveData_Click(sender As Object, e As EventArgs) Handles ButtonSaveData.Click
        ' Nothing is written when no trial is in memory.
        If SampleCount = 0 Then Exit Sub
        SaveTrial(NewTrialFileName())
    End Sub

    ''' <summary>
    ''' Appends the trial's results as one comma-separated line, writing the heading first when
    ''' the file is new.
    ''' </summary>
    Private Sub ButtonSaveResults_Click(sender As Object, e As EventArgs) Handles ButtonSaveResults.Click
        If SampleCount = 0 Then Exit Sub
        ' Path.Combine adds a separator if datafolder lacks one.
        Dim resultsfile As String = Path.Combine(datafolder, "BMS Results.txt")
        ' The invariant culture keeps the decimal point a ".", so commas in the line only separate
        ' fields.
        Dim inv As CultureInfo = CultureInfo.InvariantCulture
        ' The heading is written only when the file does not exist, so later saves append just a
        ' data line.
        If Not File.Exists(resultsfile) Then
            File.AppendAllText(resultsfile, "Date,Subject,ID,File,maxdis,mindis,peakvel,minvel,peakforce,peakpow,peakforceleft,peakforceright," &
                               "minforceleft,minforceright,avgeccRFD,avgconRFD,fltconratio,ConTm,WorkDone,MnPow" & vbCrLf)
        End If
        ' These values follow the heading's columns after File, in the same order. The rep-indexed
        ' arrays are read at reps + 1, the slot after the last stored rep: with reps at 3 they
        ' come from index 4.
        Dim values() As Single = {maxdis, mindis, peakvel, minvel, peakforce, peakpow, peakforceleft, peakforceright, minforceleft,
            minforceright, avgeccRFD, avgconRFD, fltconratio, ConTm(reps + 1), WorkDone(reps + 1), MnPow(reps + 1)}
        ' The first and last names become one field joined by a space. The file column names
        ' lastdatafile, the trial saved or opened most recently.
        File.AppendAllText(resultsfile, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "," & SubjectFirstName & " " & SubjectLastName & "," &
                           SubjectID & "," & FileNameOnly(lastdatafile) & "," & String.Join(",", values.Select(Function(v) v.ToString(inv))) & vbCrLf)
        ReportStatus("Results saved to " & resultsfile)
    End Sub

    ''' <summary>
    ''' ask True lets the user pick the trial; False opens the one named in filename.
    ''' </summary>
    Public Sub OpenDataFile(ByVal ask As Boolean)
        ' With ask True, a cancelled dialog leaves filename and the current trial as they are.
        ' With ask False the caller must already have set filename, as the dashboard's
        ' double-click does from SavedDataFiles.
        If ask Then
            If Not AskForTrial("Open a trial") Then Exit Sub
            filename = OpenFileDialogSystem.FileName
        End If
        ' The current trial is cleared before reading, so a file that fails to load leaves no
        ' samples rather than the old trial.
        ClearTrial()
        ReadTrial(filename, False)
        ' ReadTrial reports its own errors, so an unreadable or non-trial file shows up here only
        ' as a SampleCount still at 0.
        If SampleCount = 0 Then
            LabelMessage.Text = "No trial data in " & FileNameOnly(filename)
            Exit Sub
        End If
        ' lastdatafile is set only after a successful read, so it names the file whose results are
        ' then shown and saved.
        lastdatafile = filename
        TChartBMS.Axes.Bottom.Automatic = True
        ProcessAndPlot()
        ' FeedDashboard decides from showfeedback and selecttrial whether this opening counts as a
        ' new rep.
        FeedDashboard()
    End Sub

    ''' <summary>
    ''' Loads a second trial into the comp arrays. The loaders write the live mass, rate and
    ''' length, so those are kept aside and put back.
    ''' </summary>
    Public Sub OpenComparisonDataFile(ByVal ask As Boolean)
        ' With ask False or True alike, the file read is the dialog's FileName. With ask False
        ' this reopens whatever file the dialog last held.
        If ask AndAlso Not AskForTrial("Open a comparison trial") Then Exit Sub
        Dim keepmass As Single = SubjectBodyMass
        Dim keeprate As Integer = SampleRate
        ' SampleCount is kept as well, although LoadTrial's comparison branch writes
        ' compsamplecount instead.
        Dim keepcount As Integer = SampleCount
        ClearComparisonArrays()
        ReadTrial(OpenFileDialogSystem.FileName, True)
        ' These are read before the live values are restored, so they hold the comparison file's
        ' mass and rate. If the read failed, they hold the live values.
        compweight = SubjectBodyMass
        compsamplerate = SampleRate
        SubjectBodyMass = keepmass
        SampleRate = keeprate
        SampleCount = keepcount
        ' PlotSeries shifts the comparison by this many samples, so 50 at 1000 Hz moves it 0.05 s
        ' to the right. Each new comparison starts unshifted.
        comparisonoffset = 0
        ' The live trial is reprocessed so that the chart includes the comparison. With no live
        ' trial loaded, ProcessAndPlot exits and nothing is drawn.
        ProcessAndPlot()
    End Sub

    Private Function AskForTrial(ByVal title As String) As Boolean
        OpenFileDialogSystem.InitialDirectory = datafolder
        OpenFileDialogSystem.Title = title
        ' FileName is cleared so the dialog does not offer the previous choice. After OK, the
        ' chosen path stays in OpenFileDialogSystem.FileName for the caller.
        OpenFileDialogSystem.FileName = ""
        OpenFileDialogSystem.Filter = "Trials (*.txt;*.xls;*.xlsx)|*.txt;*.xls;*.xlsx|All files (*.*)|*.*"
        Return OpenFileDialogSystem.ShowDialog() = DialogResult.OK
    End Function

    ''' <summary>
    ''' A force-plate Excel export goes through ImportExcelData, anything else is read as a saved
    ''' trial.
    ''' </summary>
    Private Sub ReadTrial(ByVal trialfile As String, ByVal comparison As Boolean)
        ' Any exception from either loader is reported and swallowed, so callers check SampleCount
        ' instead of catching.
        Try
            ' LCase makes the extension test case-insensitive, so "Jump.XLSX" goes to
            ' ImportExcelData.
            If LCase(trialfile).EndsWith(".xls") Or LCase(trialfile).EndsWith(".xlsx") Then
                ImportExcelData(trialfile, comparison)
            Else
                LoadTrial(trialfile, comparison)
            End If
        Catch ex As Exception
            ReportStatus("Unable to open " & trialfile & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A saved trial is plain text: a heading line, subject, body mass, sample rate and count,
    ''' then one line a sample of force1..force4, force and displacement.
    ''' </summary>
    Public Sub SaveTrial(ByVal trialfile As String)
        ' The invariant culture writes decimals with a ".". LoadTrial parses with the same
        ' culture, so the file reads back under any machine locale.
        Dim inv As CultureInfo = CultureInfo.InvariantCulture
        Using sw As StreamWriter = File.CreateText(trialfile)
            sw.WriteLine("BMS Trial")
            ' ID and names sit in fields 1 to 3 of this line, which is where LoadTrial reads them
            ' back.
            sw.WriteLine("Subject," & SubjectID & "," & SubjectFirstName & "," & SubjectLastName)
            sw.WriteLine("BodyMass," & SubjectBodyMass.ToString(inv))
            sw.WriteLine("SampleRate," & SampleRate.ToString(inv))
            ' The count is written before the rows. LoadTrial uses the smaller of this count and
            ' the number of rows actually present.
            sw.WriteLine("SampleCount," & SampleCount.ToString(inv))
            sw.WriteLine("force1,force2,force3,force4,force,displacement")
            ' Only the calibrated raw samples are stored. The smoothed and derived arrays are
            ' rebuilt by ProcessAndPlot after loading.
            For i As Integer = 0 To SampleCount - 1
                sw.WriteLine(String.Join(",", {force1raw(i), force2raw(i), force3raw(i), force4raw(i), forceraw(i), displacementraw(i)}.Select(Function(v) v.ToString(inv))))
            Next
        End Using
        ' lastdatafile now names this file for the results line and the status messages.
        lastdatafile = trialfile
        ReportStatus("Trial saved to " & trialfile)
    End Sub

    ''' <summary>
    ''' A new trial is named after the subject and the time, in datafolder.
    ''' </summary>
    Private Function NewTrialFileName() As String
        ' The last and first names run together with no separator, and the time goes to the
        ' second. Two saves for one subject within the same second get the same name, and
        ' File.CreateText in SaveTrial replaces the existing file.
        Return Path.Combine(datafolder, SubjectLastName & SubjectFirstName & DateTime.Now.ToString("yyyyMMdd-HHmmss") & ".txt")
    End Function

    Public Sub LoadTrial(ByVal trialfile As String, ByVal comparison As Boolean)
        Dim inv As CultureInfo = CultureInfo.InvariantCulture
        Dim lines() As String = File.ReadAllLines(trialfile)
        ' A file with fewer than six lines or another first line is reported and skipped, with no
        ' array or count touched.
        If lines.Length < 6 OrElse lines(0) <> "BMS Trial" Then
            ReportStatus(trialfile & " is NOT a BMS trial file")
            Exit Sub
        End If
        Dim subject() As String = lines(1).Split(","c)
        ' SampleRate is set before the loop because each timepoint is i / SampleRate, a floating
        ' division. At 1000 Hz, sample 250 is at 0.25 s.
        SubjectBodyMass = Single.Parse(lines(2).Split(","c)(1), inv)
        SampleRate = Integer.Parse(lines(3).Split(","c)(1), inv)
        ' The stated count is capped by the rows present, so a header claiming 5000 samples over
        ' 3000 rows loads 3000.
        Dim n As Integer = Math.Min(Integer.Parse(lines(4).Split(","c)(1), inv), lines.Length - 6)
        For i As Integer = 0 To n - 1
            ' Each row is parsed with the invariant culture. A row that fails to parse throws out
            ' of the load before any count or subject is assigned.
            Dim v() As Single = lines(i + 6).Split(","c).Select(Function(s) Single.Parse(s, inv)).ToArray()
            If comparison Then
                compforce1raw(i) = v(0) : compforce2raw(i) = v(1) : compforce3raw(i) = v(2) : compforce4raw(i) = v(3)
                compforceraw(i) = v(4) : compdisplacementraw(i) = v(5) : comptimepoint(i) = i / SampleRate
            Else
                force1raw(i) = v(0) : force2raw(i) = v(1) : force3raw(i) = v(2) : force4raw(i) = v(3)
                forceraw(i) = v(4) : displacementraw(i) = v(5) : timepoint(i) = i / SampleRate
            End If
        Next
        ' The count and subject details are assigned only after every row has been read.
        If comparison Then
            compsamplecount = n
            CompSubjectID = subject(1) : CompSubjectFirstName = subject(2) : CompSubjectLastName = subject(3)
        Else
            SampleCount = n
            SubjectID = subject(1) : SubjectFirstName = subject(2) : SubjectLastName = subject(3)
        End If
    End Sub

    ''' <summary>
    ''' Derives everything from the raw arrays: force integration, displacement differentiation
    ''' or both, as the calculate options say, then the results, the graph and the readings.
    ''' </summary>
    Public Sub ProcessAndPlot()
        ' With no samples nothing is derived, and the readings keep their previous values.
        If SampleCount = 0 Then Exit Sub
        weight = SubjectBodyMass
        ' The steps run in a fixed order: raw arrays are copied, then smoothed, then one
        ' calculation path runs, then the training variables, which the graph and labels read.
        CopyRawDataToArrays()
        SmoothDataSets()
        ' Both options checked selects the combined path, and displacement alone selects its own.
        ' Any other case, including neither box checked, falls back to force.
        If CheckCalculateFromForce.Checked And CheckCalculateFromDisplacement.Checked Then
            CalcFromDistAndForce()
        ElseIf CheckCalculateFromDisplacement.Checked Then
            CalcFromDistOnly()
        Else
            CalcFromForce()
        End If
        CalculateTrainingVariables()
        PlotSeries()

        ' Flight time is landing minus takeoff, both in seconds, so 1.250 and 1.750 give 0.500.
        LabelTime.Text = Format((landing - takeoff), "0.000")
        LabelDistance.Text = Format(maxdis, "0.00")
        LabelVelocity.Text = Format(peakvel, "0.00")
        ' Only the first SampleCount values count, so the unused tail of the array is ignored.
        LabelAcceleration.Text = Format(acceleration.Take(SampleCount).Max(), "0.00")
        LabelForce.Text = Format(peakforce, "0")
        LabelPower.Text = Format(peakpow, "0")
        ' Contraction time is read from the slot after the last stored rep, as the results file
        ' does.
        ReportStatus("Trial " & FileNameOnly(lastdatafile) & ": peak force " & Format(peakforce, "0") & " N, flight time " &
                     Format(landing - takeoff, "0.000") & " s, contraction time " & Format(ConTm(reps + 1), "0.000") &
                     " s, jump height " & Format(maxdis, "0.000") & " m, peak velocity " & Format(peakvel, "0.00") & " m/s")
    End Sub

    ''' <summary>
    ''' After a new trial (not one reopened from a bar) the coaching dashboard, when shown, gets
    ''' the rep, its file, the bars, the summaries, the graphs and the subject.
    ''' </summary>
    Private Sub FeedDashboard()
        ' A reopened trial, marked by selecttrial, is not counted again. The flag is cleared on
        ' either exit so the next trial is treated as new.
        If Not showfeedback Or selecttrial Then
            selecttrial = False
            Exit Sub
        End If
        ' CalculateTrainingData increments reps first, so SavedDataFiles(reps) pairs the new rep's
        ' bar with its file. The bar double-click later reads that index back.
        BMSCoach.CalculateTrainingData()
        SavedDataFiles(reps) = lastdatafile
        ' UpdateSummaries shows trialcount in the grid's "#" cell, so it is incremented before
        ' that call.
        trialcount += 1
        ' The new rep is already stored, so UpdateDashboard adds exactly one bar for it, unless
        ' NewGraph asks for a full rebuild.
        BMSCoach.UpdateDashboard()
        BMSCoach.UpdateSummaries()
        BMSCoach.PlotForce()
        BMSCoach.UpdateSubjectDisplay()
    End Sub

    ''' <summary>
    ''' Redraws TChartBMS from the current arrays: the checked traces against time or velocity,
    ''' the comparison shifted by comparisonoffset samples, and the phases as areas.
    ''' </summary>
    Public Sub PlotSeries()
        ResetGraphs()
        ' Each entry ties an option box to its series and its data array, so one loop draws every
        ' checked trace.
        Dim plots() As Tuple(Of CheckBox, Steema.TeeChart.Styles.Series, Single()) = {
            Tuple.Create(CheckBoxPlotForce, CType(FastLineForce, Steema.TeeChart.Styles.Series), force),
            Tuple.Create(CheckBoxPlotLeftForce, CType(FastLineLeftForce, Steema.TeeChart.Styles.Series), forceleft),
            Tuple.Create(CheckBoxPlotRightForce, CType(FastLineRightForce, Steema.TeeChart.Styles.Series), forceright),
            Tuple.Create(CheckBoxPlotDisplacement, CType(FastLineDisplacement, Steema.TeeChart.Styles.Series), displacement),
            Tuple.Create(CheckBoxPlotVelocity, CType(FastLineVelocity, Steema.TeeChart.Styles.Series), velocity),
            Tuple.Create(CheckBoxPlotAcceleration, CType(FastLineAcceleration, Steema.TeeChart.Styles.Series), acceleration),
            Tuple.Create(CheckBoxPlotPower, CType(FastLinePower, Steema.TeeChart.Styles.Series), power)}
        ' All traces share these x values: velocity for a velocity-based graph, otherwise time.
        Dim xaxis() As Single = If(graphvelocitybased, velocity, timepoint)
        For Each p In plots
            If p.Item1.Checked Then
                ' Only the first SampleCount points are drawn.
                For i As Integer = 0 To SampleCount - 1
                    p.Item2.Add(xaxis(i), p.Item3(i))
                Next
            End If
        Next
        ' A comparison needs samples and a non-zero rate, which also keeps the division below from
        ' dividing by zero.
        If Comparison And compsamplecount > 0 And compsamplerate > 0 Then
            For j As Integer = 0 To compsamplecount - 1
                ' On a velocity-based graph the comparison offset is not applied.
                Dim x As Single = If(graphvelocitybased, compvelocity(j), (j + comparisonoffset) / compsamplerate)
                FastLineCompLeftForce.Add(x, compforceleft(j))
                FastLineCompRightForce.Add(x, compforceright(j))
            Next
        End If
        ' Phases are drawn only on a time-based graph, since AddPhase plots against timepoint.
        If CheckBoxShowPhases.Checked And graphtimebased Then
            ' Phase times in seconds become sample indexes by multiplying by the rate, with CInt
            ' rounding, so 0.4 s at 1000 Hz is index 400.
            Dim minforceindex As Integer = CInt(starteccentric * SampleRate)
            Dim minvelindex As Integer = minforceindex
            ' Scans the eccentric phase for the lowest force and the lowest velocity. On a tie the
            ' earlier index stays, because only a strictly lower value moves it.
            For i As Integer = CInt(starteccentric * SampleRate) To CInt(startconcentric * SampleRate)
                If force(i) < force(minforceindex) Then minforceindex = i
                If velocity(i) < velocity(minvelindex) Then minvelindex = i
            Next
            ' The three eccentric sub-phases meet at those two indexes: unloading ends at the
            ' force minimum, yielding at the velocity minimum, and braking at the concentric
            ' start. Single times become Integer on the call, which rounds.
            AddPhase(AreaEccentric, starteccentric * SampleRate, startconcentric * SampleRate)
            AddPhase(AreaUnloading, starteccentric * SampleRate, minforceindex)
            AddPhase(AreaYielding, minforceindex, minvelindex)
            AddPhase(AreaBraking, minvelindex, startconcentric * SampleRate)
            AddPhase(AreaConcentric, startconcentric * SampleRate, takeoff * SampleRate)
            AddPhase(AreaFlight, takeoff * SampleRate, landing * SampleRate)
        End If
        ' Velocity values need a fresh range, so that axis returns to automatic. A time axis keeps
        ' the range it already has.
        If graphvelocitybased Then TChartBMS.Axes.Bottom.Automatic = True
        TChartBMS.Axes.Left.Automatic = True
        TChartBMS.Refresh()
    End Sub

    Private Sub AddPhase(area As Steema.TeeChart.Styles.Area, first As Integer, last As Integer)
        ' Indexes are clamped to the first and last samples. A phase running past the data is cut
        ' short, and one with first after last adds nothing.
        For i As Integer = Math.Max(first, 0) To Math.Min(last, SampleCount - 1)
            area.Add(timepoint(i), force(i))
        Next
    End Sub

    Private Sub TChartBMS_MouseUp(sender As Object, e As MouseEventArgs) Handles TChartBMS.MouseUp
        ' Only a right-button release opens the actions window.
        If e.Button <> MouseButtons.Right Then Exit Sub
        ' Manual start position makes the Location below take effect, placing the window at the
        ' cursor's screen position.
        GraphActions.StartPosition = FormStartPosition.Manual
        GraphActions.Location = Cursor.Position
        GraphActions.Show()
    End Sub

    '######################### ACQUISITION #########################

    ''' <summary>
    ''' Start collects only with an interface whose licence was found; the licence check clears
    ''' the interface flag otherwise.
    ''' </summary>
    Private Sub ButtonStartStop_Click(sender As Object, e As EventArgs) Handles ButtonStartStop.Click
        If collectingdata Then
            ' The same button stops a run in progress, as a user stop.
            StopStreaming(True)
            Exit Sub
        End If
        If Not (XPV6PlusInterface Or XPV7Interface Or MCCInterface) Then
            LabelMessage.Text = "No licensed interface: nothing collected (Demonstration and analysis only)"
            Exit Sub
        End If
        ' Every read position is reset along with the trial, so conversion starts again from
        ' sample 0.
        ClearTrial()
        CurIndex = 0
        LastIndex = 0
        convertedindex = 0
        MCCLastIndex = 0
        ' The run length in samples is the target time times the rate, capped at samplemax, so 5 s
        ' at 1000 Hz gives 5000.
        samples = CInt(Math.Min(targetsampletime * SampleRate, samplemax))
        AlreadyStopped = False
        ' timeGetTime gives the system time in milliseconds, taken as the run's start.
        StartRun = timeGetTime()
        newtrial = True
        selecttrial = False
        ' collectingdata is set before the data flow starts, because the timer tick converts
        ' samples only while it is True.
        collectingdata = True
        If MCCInterface Then
            MCCRunADC()
            ' The board's read timer is enabled only when MCCStatus reports the board ready.
            USB_Read_Period.Enabled = MCCStatus
        Else
            LabelMessage.Text = XPV.StartDataFlow()
        End If
        SynchPulse()
        StartStopButtonLanguage("stop")
    End Sub

    ''' <summary>
    ''' Ends collection (user False = automatic stop), keeps the samples as the trial, saves it and
    ''' processes it like an opened one.
    ''' </summary>
    Public Sub StopStreaming(ByVal user As Boolean)
        If MCCInterface Then
            ' The read timer is disabled before the board stops, so no tick reads during shutdown.
            ' The XPV path converts the samples received before its stop.
            USB_Read_Period.Enabled = False
            MCCStopADC()
        Else
            XPV.StopDataFlow()
            ConvertNewSamples()
        End If
        AlreadyStopped = True
        collectingdata = False
        StartStopButtonLanguage("start")
        ' A run with no samples ends here, with nothing saved or processed.
        If SampleCount = 0 Then Exit Sub
        ' Every run with data is saved at once under a new time-stamped name, before processing,
        ' so lastdatafile names it for the results and the dashboard.
        SaveTrial(NewTrialFileName())
        ProcessAndPlot()
        FeedDashboard()
    End Sub

    ''' <summary>
    ''' Turns the Channel samples not yet converted into calibrated force and displacement:
    ''' channels 1 to 4 are the load cells, channel 5 the displacement.
    ''' </summary>
    Private Sub ConvertNewSamples()
        ' Converts from convertedindex up to CurIndex, capped at samplemax. With convertedindex
        ' 200 and CurIndex 350, samples 200 to 349 are stored.
        Dim last As Integer = Math.Min(CurIndex, samplemax)
        For i As Integer = convertedindex To last - 1
            StoreSample(i, Channel1(i), Channel2(i), Channel3(i), Channel4(i), Channel5(i))
        Next
        ' If CurIndex is ever lower, the loop does not run and Max stops the index from moving
        ' back, so no sample is converted twice.
        convertedindex = Math.Max(convertedindex, last)
        SampleCount = convertedindex
    End Sub

    Private Sub StoreSample(i As Integer, c1 As Single, c2 As Single, c3 As Single, c4 As Single, d As Single)
        force1raw(i) = c1 * forcecalfactor * loadcell1 - forceoffset1
        force2raw(i) = c2 * forcecalfactor * loadcell2 - forceoffset2
        force3raw(i) = c3 * forcecalfactor * loadcell3 - forceoffset3
        force4raw(i) = c4 * forcecalfactor * loadcell4 - forceoffset4
        ' The total applies its combined factors once and subtracts forceoffset, so it need not
        ' equal the sum of the corrected channels. With every input and load cell factor at 1,
        ' factor 100, channel offsets of 10 and forceoffset 20, each channel gives 90 but the
        ' total gives 380, not 360.
        forceraw(i) = (c1 * loadcell1 + c2 * loadcell2 + c3 * loadcell3 + c4 * loadcell4) * forcecalfactor - forceoffset
        displacementraw(i) = d * dispcalfactor - displacementoffset
        ' Time is the index over the rate, so sample 0 sits at 0 s.
        timepoint(i) = i / SampleRate
    End Sub

    Private Sub USB_Read_Period_Tick(sender As Object, e As EventArgs) Handles USB_Read_Period.Tick
        If MCCInterface Then
            ReadMCCSamples()
        Else
            Dim flowstopped As Integer = 0
            ' The XPV buffer is read and parsed even when not collecting. Once collection has
            ' stopped, the tick ends after parsing, skipping conversion, the readings and
            ' BrakeController.
            XPV.ReadToBuffer(True)
            XPV.ParseOnFly(Device, False, True, OptionList(7), flowstopped)
            If Not collectingdata Then Exit Sub
            ConvertNewSamples()
            ' flowstopped is filled by ParseOnFly, and either a value of 5 or NoDataThisTime
            ' starts recovery.
            If NoDataThisTime Or flowstopped = 5 Then XPV.RecoverFromDataLoss()
        End If
        If SampleCount > 0 Then
            ' The labels show the newest converted sample, so 1500 samples at 1000 Hz read 1.499
            ' s.
            LabelTime.Text = Format(timepoint(SampleCount - 1), "0.000")
            LabelForce.Text = Format(forceraw(SampleCount - 1), "0")
            LabelDistance.Text = Format(displacementraw(SampleCount - 1), "0.00")
        End If
        BrakeController()
    End Sub

    ''' <summary>
    ''' Copies the board's new scans (ChannelCount values each, circular buffer) into the trial.
    ''' The USB-231 has one force channel and displacement on its second channel.
    ''' </summary>
    Private Sub ReadMCCSamples()
        Dim status As Short, curcount As Integer, curindex As Integer
        ulstat = Daqboard.GetStatus(status, curcount, curindex, FunctionType.AiFunction)
        ' curcount counts values, so dividing by ChannelCount gives whole scans: 1003 values on 5
        ' channels is 200 scans.
        Dim scans As Integer = curcount \ ChannelCount
        ' Copies one scan a pass until it catches up or the run length is reached.
        Do While MCCLastIndex < scans And SampleCount < samples
            ' A scan's first value wraps around the circular buffer. Scan 250 on 5 channels with
            ' 1000 points starts at 1250 Mod 1000 = 250.
            Dim first As Integer = (MCCLastIndex * ChannelCount) Mod AINumPoints
            MccService.ScaledWinBufToArray(AIMhandle, ADData, first, ChannelCount)
            If ChannelCount = 2 Then
                ' With two channels, the first value goes to load cell 1 and cells 2 to 4 get 0.
                StoreSample(SampleCount, CSng(ADData(0)), 0, 0, 0, CSng(ADData(1)))
            Else
                StoreSample(SampleCount, CSng(ADData(0)), CSng(ADData(1)), CSng(ADData(2)), CSng(ADData(3)), CSng(ADData(4)))
            End If
            SampleCount += 1
            MCCLastIndex += 1
        Loop
        ' Reaching the run length stops with user False, which still saves and processes the
        ' trial.
        If SampleCount >= samples Then StopStreaming(False)
    End Sub

    Private Sub USB_Read_Delay_Tick(sender As Object, e As EventArgs) Handles USB_Read_Delay.Tick
        XPV.ServiceUSBReadDelay()
    End Sub

    ''' <summary>
    ''' The connection watchdog: starts the device chain when an interface unit appears and
    ''' treats its loss as a disconnection.
    ''' </summary>
    Private Sub USBConnectionTimer_Tick(sender As Object, e As EventArgs) Handles USBConnectionTimer.Tick
        Dim status As Integer = XPV.GetUSBConnectionStatus()
        ' The codes are compared as they stand. A status of -4 while Device is -5 starts the
        ' connection, and a status of -5 with any other Device is handled as a disconnection.
        If status = -4 And Device = -5 Then
            ' Device leaves -5 before StartingDevice, so later ticks do not start the chain again.
            Device = -4
            USBDisconnection = False
            LabelMessage.Text = "Interface unit found: connecting"
            XPV.StartingDevice(StartingBaudRate)
        ElseIf status = -5 And Device <> -5 Then
            USBDisconnection = True
            DeviceDisconnected()
        End If
        ' The interface label is refreshed on every tick, connected or not.
        LabelInterface.Text = XPV.ShowXPVnStatus(Device > 0, Device, False)
    End Sub

    Private Sub DeviceDisconnected()
        XPV.Disconnected()
        WasConnected = False
        XPV6PlusInterface = False
        XPV7Interface = False
        demo = True
        ' Returning Device to -5 puts the watchdog back to waiting for a unit to appear.
        Device = -5
        ReportStatus("Interface unit disconnected")
        LabelMessage.Text = "Analysis Mode"
    End Sub

    ''' <summary>
    ''' Reached at the end of every device command chain: turns the device's reply into the
    ''' device code, its start and stop commands and the interface flags, then checks the licence.
    ''' </summary>
    Public Sub ConnectionComplete()
        ' A disconnection flagged while the chain ran takes precedence over the device's reply.
        If USBDisconnection Then
            DeviceDisconnected()
            Exit Sub
        End If
        XPV.UpdateOptionList()
        ' Device is converted here first, and each later call uses the updated value.
        Device = XPV.OptionToDevice(Device)
        XPV.SelectSystem(Device)
        XPV.ReviewOptions()
        XPV.DeviceToStartStop(Device)
        ' Devices 2 to 4 set XPV6PlusInterface and 5 upward set XPV7Interface. Any other value
        ' sets neither, so demo is left alone and no licence check runs.
        XPV6PlusInterface = Device >= 2 And Device <= 4
        XPV7Interface = Device >= 5
        WasConnected = True
        LabelInterface.Text = XPV.ShowXPVnStatus(Device > 0, Device, False)
        ReportStatus(LabelInterface.Text)
        If XPV6PlusInterface Or XPV7Interface Then
            demo = False
            LabelMessage.Text = "Interface: " & XPV.DeviceToProduct(Device)
            DeviceType(Device)
            CheckValidLicense()
        End If
    End Sub

    ''' <summary>
    ''' Zeroing takes the mean of the latest half second of samples as the new offset.
    ''' </summary>
    Private Sub ButtonZeroDisp_Click(sender As Object, e As EventArgs) Handles ButtonZeroDisp.Click
        ' calmode is set before ZeroOffsets, which uses it to pick the offsets to change.
        calmode = zerodisp
        ZeroOffsets()
    End Sub

    Private Sub ButtonZeroVForce_Click(sender As Object, e As EventArgs) Handles ButtonZeroVForce.Click
        calmode = zerovforce
        ZeroOffsets()
    End Sub

    Private Sub ZeroOffsets()
        If SampleCount > 0 Then
            ' The window is the latest half second, at least one sample, clipped to the start. At
            ' 1000 Hz with 1200 samples it averages samples 700 to 1199.
            Dim first As Integer = Math.Max(0, SampleCount - Math.Max(1, SampleRate \ 2))
            Dim n As Integer = SampleCount - first
            Select Case calmode
                Case zerodisp
                    ' The stored samples already had the old offset subtracted, so the offset
                    ' grows by their mean. A mean of 3 on an offset of 10 gives 13.
                    displacementoffset += displacementraw.Skip(first).Take(n).Average()
                Case zerovforce
                    forceoffset1 += force1raw.Skip(first).Take(n).Average()
                    forceoffset2 += force2raw.Skip(first).Take(n).Average()
                    forceoffset3 += force3raw.Skip(first).Take(n).Average()
                    forceoffset4 += force4raw.Skip(first).Take(n).Average()
                    forceoffset += forceraw.Skip(first).Take(n).Average()
            End Select
        End If
        ' calmode returns to datacollect even with no samples, so the dashboard's updates, which
        ' stop in other modes, resume.
        calmode = datacollect
        ' Only the displacement and total force offsets have text boxes. The four channel offsets
        ' change without being shown, and setting Text here raises no Validated event.
        TextBoxDisplacementOffset.Text = CStr(displacementoffset)
        TextBoxVForceOffset.Text = CStr(forceoffset)
        WriteCalibrationLog()
    End Sub

End Class
