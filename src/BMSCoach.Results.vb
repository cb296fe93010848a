' Fills the coaching dashboard of a partial form class from trial data held in shared fields and
' arrays. PlotForce draws the total, left and right force traces against time, plus a left/right
' difference trace. CalculateTrainingData files one repetition's peaks into per-rep arrays, and
' UpdateSummaries clears the measures grid and refills it from the current trial's values. Reset
' returns charts, counters and per-rep arrays to their starting state; reps, which
' CalculateTrainingData increments before writing, indexes those arrays from 1. Resize handling
' keeps panels and charts fitted to the form edges, and double-clicking the feedback chart passes
' the file at that bar to MainForm.OpenDataFile.
Partial Public Class BMSCoach

    Public Sub PlotForce()
        ' Plots at least 10 samples, so with fewer recorded the axes still span index 9; the shared
        ' sample count is left as it is.
        Dim count As Integer = PublicStorage.SampleCount
        If count < 10 Then count = 10
        Dim s As Long
        Dim maxforce As Single

        maxforce = 0
        ''''''''''''''''''''''    FORCEVSTIME GRAPH    ''''''''''''''''''''''

        FastLineCoachForce.YValues.Order = Steema.TeeChart.Styles.ValueListOrder.None
        FastLineCoachForce.XValues.Order = Steema.TeeChart.Styles.ValueListOrder.None

        Try
            Me.FastLineCoachForce.Clear()    'Ready chart to receive new data
            Me.LineLeftForce.Clear()    'Ready chart to receive new data
            Me.LineRightForce.Clear()    'Ready chart to receive new data

            Me.FastLineCoachForce.Visible = True

            Me.LineLeftForce.Clear()    'Ready chart to receive new data
            Me.LineLeftForce.Visible = True

            Me.LineRightForce.Clear()    'Ready chart to receive new data
            Me.LineRightForce.Visible = True

            ' Starts at index 1 and runs to the last sample, as the symmetry loop below does. With
            ' 10 samples, samples 1 to 9 are drawn and the time axis ends at timepoint(9).
            For s = 1 To count - 1
                ' The left axis maximum comes from the total force alone, found in the same pass
                ' that adds the points.
                If maxforce < force(s) Then maxforce = force(s)
                Me.FastLineCoachForce.Add(timepoint(s), force(s))
                Me.LineLeftForce.Add(timepoint(s), forceleft(s))
                Me.LineRightForce.Add(timepoint(s), forceright(s))
            Next s
            TChartForceGraph.Axes.Left.Maximum = maxforce
            TChartForceGraph.Axes.Left.Minimum = 0
            ' With count raised to 10, timepoint(9) sets the axis end even when fewer samples were
            ' recorded, so it uses whatever value the array holds there.
            TChartForceGraph.Axes.Bottom.Maximum = timepoint(count - 1)
            TChartForceGraph.Axes.Bottom.Minimum = 0

            ' CHART 2: SYMMETRY

            Me.TChartForceGraph.Refresh()
            ' Line Symmetry
            Me.LineSymmetry.Clear()    'Ready chart to receive new data
            Me.LineSymmetry.YValues.Order = Steema.TeeChart.Styles.ValueListOrder.None
            Me.LineSymmetry.XValues.Order = Steema.TeeChart.Styles.ValueListOrder.None
            Dim maxsym As Single = 0
            Dim symvalue As Single
            Me.LineSymmetry.Visible = True
            For s = 1 To count - 1

                ' Positive values mean the right side exceeds the left, e.g. right 420 N and left
                ' 380 N give +40, plotted to the right of zero.
                symvalue = forceright(s) - forceleft(s)
                ' UPDATE MAXIMUM SYMMETRY VALUE FOR X AXIS, either side
                If maxsym < Math.Abs(symvalue) Then maxsym = Math.Abs(symvalue)

                '  UPDATE SYMMETRY GRAPH
                If force(s) > forcethreshold Then

                    ' X and Y are swapped relative to the force chart, with the difference on the
                    ' horizontal axis and time on the vertical, which is why the axis limits below
                    ' are assigned crosswise. Samples at or below forcethreshold plot at zero but
                    ' still count toward maxsym.
                    Me.LineSymmetry.Add(symvalue, timepoint(s))
                Else
                    Me.LineSymmetry.Add(0, timepoint(s))
                End If
            Next s

            ' UPDATE LEFT AND RIGHT AXIS
            TChartSymmetry.Axes.Left.Maximum = timepoint(count - 1)
            TChartSymmetry.Axes.Left.Minimum = 0

            ' The horizontal axis is centred on zero, e.g. maxsym 40 gives -40 to +40, so equal
            ' left and right forces plot on the centre line.
            TChartSymmetry.Axes.Bottom.Maximum = maxsym
            TChartSymmetry.Axes.Bottom.Minimum = -maxsym


            Me.TChartSymmetry.Refresh()
        Catch ex As Exception
            ' Any exception, such as an index beyond the arrays, is shown with its full text, and
            ' the charts keep whatever was drawn before it.
            MsgBox("Error trying to plot the graph." + vbCrLf + ex.ToString)
        End Try
    End Sub
    Private Sub ButtonReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReset.Click
        Call Reset()
    End Sub
    ''' <summary>
    ''' Returns the dashboard to its empty state: flags and counters reset, labels zeroed, every
    ''' chart series cleared and the feedback chart's bottom axis set back to 1 to 3.
    ''' </summary>
    Private Sub Reset()
        Dim repscounter As Integer
        bars = 0
        NewGraph = True
        trialcommenced = False
        LabelCount.Text = "0"
        LabelValue.Text = "0.0"
        LabelRatio.Text = "0.0"

        Me.Bar1.Clear()    'Ready chart to receive new data
        Me.FastLineCoachForce.Clear()    'Ready chart to receive new data
        Me.LineSymmetry.Clear()   'Ready chart to receive new data 
        Me.LineLeftForce.Clear()    'Ready chart to receive new data
        Me.LineRightForce.Clear()    'Ready chart to receive new data
        TChartFeedback.Axes.Bottom.Minimum = 1
        TChartFeedback.Axes.Bottom.Maximum = 3
        ' reps goes back to zero so the next CalculateTrainingData writes index 1.
        reps = 0

        ' Indices 0 to 99 are cleared; ConTm and WorkDone, which UpdateSummaries reads, are not
        ' among the arrays reset here.
        For repscounter = 0 To 99
            MaxHt(repscounter) = 0      'jump height
            MinHt(repscounter) = 0      'depth
            MaxV(repscounter) = 0      'velocity
            MinV(repscounter) = 0      'eccentric velocity
            MnPow(repscounter) = 0      'power
            PkPower(repscounter) = 0    'Peak Power
            PkForce(repscounter) = 0    ' Peak Force
            trialcount = 0
        Next
        DataGridMeasures.Rows.Clear()
    End Sub
    'Changes the feedback graph variable 
    Private Sub ListBoxFeedback_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LabelTitleValue.Text = ListBoxFeedback.SelectedItem.ToString         ' label title
        TChartFeedback.Axes.Left.Title.Text = LabelTitleValue.Text
        LabelValue.Text = "0.0"
    End Sub
    '######################### ADJUST DASHBOARD PANEL SIZES & LOCATIONS #########################
    Private Sub FormDashboard_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Call DashboardFormResize()
    End Sub
    ''' <summary>
    ''' The panels are moved first because the chart widths are computed from PanelSubject's new X;
    ''' each panel sits 20 pixels from the right edge, and the heights stop 60 pixels above the
    ''' bottom.
    ''' </summary>
    Private Sub DashboardFormResize()

        PanelSubject.Left = Me.Width - PanelSubject.Width - 20
        PanelVariables.Left = Me.Width - PanelVariables.Width - 20
        PanelVariables.Height = Me.Height - PanelVariables.Location.Y - 60

        TChartFeedback.Width = PanelSubject.Location.X - TChartFeedback.Location.X - 20

        TChartForceGraph.Height = Me.Height - TChartForceGraph.Location.Y - 60
        TChartForceGraph.Width = PanelSubject.Location.X - TChartForceGraph.Location.X - 20
        TChartSymmetry.Height = Me.Height - TChartSymmetry.Location.Y - 60

        DataGridMeasures.Height = Me.PanelVariables.Height - 10

        ' Centres the label over the chart, e.g. chart left 10, width 600 and a label 100 wide
        ' give 10 + 300 - 50 = 260.
        LabelStatus.Left = CInt(TChartFeedback.Left + TChartFeedback.Width / 2 - LabelStatus.Width / 2)
        LabelForceTimeGraph.Left = CInt(TChartForceGraph.Left + TChartForceGraph.Width / 2 - LabelForceTimeGraph.Width / 2)

        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' NewGraph is set before UpdateDashboard so the graph is redrawn; feedbackvariable is assigned
    ''' only after that call, so any use of it inside UpdateDashboard sees the previous selection.
    ''' </summary>
    Private Sub ListBoxFeedback_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles ListBoxFeedback.SelectedIndexChanged
        NewGraph = True
        Call UpdateDashboard()
        feedbackvariable = ListBoxFeedback.SelectedItem.ToString
    End Sub
    ''' <summary>
    ''' Copies the latest trial's peak values from shared fields into the next per-rep slot; reps is
    ''' incremented first, so the first rep after Reset lands at index 1 and lastrep matches it.
    ''' </summary>
    Public Sub CalculateTrainingData()
        reps = reps + 1     'Increment of rep

        lastrep = reps

        'Retrieving values from trial and storing them in variables
        MaxHt(reps) = maxdis
        MinHt(reps) = mindis
        MaxV(reps) = peakvel
        MinV(reps) = minvel
        PkForce(reps) = peakforce
        PkPower(reps) = peakpow

    End Sub
    ''' <summary>
    ''' Scans reps 1 to reps for sums and maxima, then clears the grid and writes a header row
    ''' followed by the current trial's values; those rows come from maxdis, peakforce and the other
    ''' single-trial fields, not from the sums or maxima.
    ''' </summary>
    Public Sub UpdateSummaries()
        Dim p As Integer
        ' Maxima start at -999999 so the first rep replaces them; the <= comparisons let a tie
        ' overwrite the stored value.
        Dim MaxPeakHeight As Object = -999999
        Dim MaxMinHeight As Object = -999999
        Dim MaxContTime As Object = -999999
        Dim MaxPeakVel As Object = -999999
        Dim MaxPkPower As Object = -999999
        Dim MaxPkForce As Object = -999999
        Dim PeakHeights As Object = 0.0
        Dim MinHeights As Object = 0.0
        Dim ContTimes As Object = 0.0
        Dim PeakVels As Object = 0.0
        Dim PkPows As Object = 0.0
        Dim PkForcesLeft As Object = 0.0
        Dim PkForcesRight As Object = 0.0

        For p = 1 To reps
            PeakHeights = PeakHeights + MaxHt(p)
            MinHeights = MinHeights + MinHt(p)
            ContTimes = ContTimes + ConTm(p)
            PeakVels = PeakVels + MaxV(p)
            PkPows = PkPows + MnPow(p)
            PkForcesLeft = PkForcesLeft + WorkDone(p)
            PkForcesRight = PkForcesRight + WorkDone(p)

            If MaxPeakHeight <= MaxHt(p) Then MaxPeakHeight = MaxHt(p)
            If MaxMinHeight <= MinHt(p) Then MaxMinHeight = MinHt(p)
            If MaxContTime <= ConTm(p) Then MaxContTime = ConTm(p)
            If MaxPeakVel <= MaxV(p) Then MaxPeakVel = MaxV(p)
            If MaxPkPower <= MnPow(p) Then MaxPkPower = MnPow(p)
            If MaxPkForce <= WorkDone(p) Then MaxPkForce = WorkDone(p)
        Next p

        ' Calculate averages
        PeakHeights = PeakHeights / reps
        MinHeights = MinHeights / reps
        ContTimes = ContTimes / reps
        PeakVels = PeakVels / reps
        PkPows = PkPows / reps
        PkForcesLeft = PkForcesLeft / reps

        DataGridMeasures.Rows.Clear()

        '=========	UPDATING SUMMARY DATA GRID     ======================================================================

        ' Update aggregate data grid with subject and trial # details 
        AddTrialToGrid(SubjectFirstName + " " + SubjectLastName, SubjectID, "#" + Format(trialcount, "0"))

        ' Update aggregate data grid with jump performance values
        AddValueToGrid("Jump Height", "m", maxdis)
        AddValueToGrid("CMJ Depth", "m", mindis)
        AddValueToGrid("Peak Velocity", "m/s", peakvel)
        AddValueToGrid("Peak Ecc Velocity", "m/s", minvel)
        AddValueToGrid("Peak Force", "N", peakforce)
        ' Relative values divide by SubjectBodyMass, and the BW row further divides by standard
        ' gravity, e.g. 1600 N at 80 kg gives 20 N/kg and about 2.04 BW.
        AddValueToGrid("Relative Peak Force", "N/kg", peakforce / SubjectBodyMass)
        AddValueToGrid("Relative Peak Force", "BW", peakforce / SubjectBodyMass / 9.80665)

        AddValueToGrid("Peak Power", "W", peakpow)
        AddValueToGrid("Relative Peak Power", "W/kg", peakpow / SubjectBodyMass)
        AddValueToGrid("Eccentric RFD", "N/s", avgeccRFD)
        AddValueToGrid("Concentric RFD", "N/s", avgconRFD)
        AddValueToGrid("Flight:Contraction", ":", fltconratio)

        ' Ratios are left over right, e.g. 900 N left and 1000 N right give 0.900, shown with
        ' three decimals because it is below 10.
        AddValueToGrid("Symmetry Peak Force", "N/N:", peakforceleft / peakforceright)
        AddValueToGrid("Symmetry Min Force", "N/N:", minforceleft / minforceright)
    End Sub

    Private Sub AddTrialToGrid(Name As String, ID As String, Trial As String)
        Dim row() As String = {Name, ID, Trial}
        DataGridMeasures.Rows.Add(row)
        DataGridMeasures.CurrentRow.DefaultCellStyle.ForeColor = Color.Yellow
    End Sub
    ''' <summary>
    ''' Chooses a format by magnitude to show about four digits: 3.14159 shows 3.142, 45.678 shows
    ''' 45.68, 123.45 shows 123.5 and 1234.4 shows 1234. Negative values take the first case, so
    ''' -2.5 shows -2.500.
    ''' </summary>
    Private Sub AddValueToGrid(title As String, units As String, value As Single)
        Dim formatspec As String = " "
        If value < 10 Then formatspec = "0.000"
        If value >= 10 And value < 100 Then formatspec = "00.00"
        If value >= 100 And value < 1000 Then formatspec = "000.0"
        If value >= 1000 Then formatspec = "000"
        Dim row() As String = {title, Format(value, formatspec), units}
        DataGridMeasures.Rows.Add(row)
    End Sub

    Private Sub TextBoxSearch_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearch.TextChanged
        ' Search text is passed to the main form only once a squad is loaded; before that, typing
        ' here changes nothing else.
        If SquadLoaded = True Then
            MainForm.TextBoxSearchString.Text = TextBoxSearch.Text
        End If
    End Sub

    ''' <summary>
    ''' Builds a 72 by 37 black tile at (xloc, yloc) inside PanelVariables, holding three borderless
    ''' text boxes: the title at top left, the value in bold below it with two decimals, and the
    ''' units in small grey text to the right. Each call adds new controls; nothing here removes
    ''' earlier tiles.
    ''' </summary>
    Public Sub VariableDisplay(ByVal title As String, ByVal units As String, ByVal value As Single, ByVal xloc As Integer, ByVal yloc As Integer)

        Dim VariableDisp As New Panel
        Dim VarDispTitle As New TextBox
        Dim VarDispUnits As New TextBox
        Dim VarDispValue As New TextBox

        PanelVariables.Controls.Add(VariableDisp)
        With VariableDisp
            .ForeColor = Color.Black
            .BackColor = Color.Black
            .BorderStyle = BorderStyle.None
            .Width = 72
            .Height = 37
            .Location = New Point(xloc, yloc)
            .Controls.Add(VarDispTitle)
            .Controls.Add(VarDispUnits)
            .Controls.Add(VarDispValue)
        End With


        ' Display the variable title, units and value on this form

        With VarDispTitle
            .BackColor = Color.Black
            .Text = title
            .Font = New Font("Arial", 8)
            .ForeColor = Color.White
            .Location = New Point(3, 3)
            .BorderStyle = BorderStyle.None
        End With

        With VarDispUnits
            .BackColor = Color.Black
            .Text = units
            .Font = New Font("Arial", 6)
            .ForeColor = Color.LightGray
            .Location = New Point(49, 20)
            .BorderStyle = BorderStyle.None
        End With

        With VarDispValue
            .BackColor = Color.Black
            .Text = Format(value, "0.00")
            .Font = New Font("Arial", 10, FontStyle.Bold)
            .ForeColor = Color.White
            .Location = New Point(6, 18)
            .BorderStyle = BorderStyle.None

        End With
    End Sub
    Private Sub TextBoxTarget_TextChanged(sender As Object, e As EventArgs) Handles TextBoxTarget.TextChanged
        ' Val reads the leading numeric part of the text and gives 0 for empty or non-numeric
        ' input, e.g. "12.5kg" gives 12.5; the dashboard is redrawn on every change.
        targetscore = Val(TextBoxTarget.Text)
        Call UpdateDashboard()
    End Sub
    Private Sub TChartFeedback_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles TChartFeedback.MouseDoubleClick

        ' CalcPosPoint turns the clicked pixel X into a bottom-axis value, which CInt rounds to a
        ' bar index, e.g. 2.6 selects 3; that index picks the file from SavedDataFiles.
        Dim CurrentPoint As Integer = CInt(TChartFeedback.Axes.Bottom.CalcPosPoint(e.X))
        filename = SavedDataFiles(CurrentPoint)

        ' Set properties and open the new data file 
        newtrial = False
        selecttrial = True
        MainForm.OpenDataFile(False)

    End Sub

    Public Sub UpdateSubjectDisplay()
        ' Update the name displayed on the graph section of the coaching GUI
        LabelFirstName.Text = SubjectFirstName
        LabelLastName.Text = SubjectLastName
        LabelID.Text = "ID: " + SubjectID
        ' The previous picture is released first, so its file is not kept locked.
        If PictureBoxSubject.Image IsNot Nothing Then PictureBoxSubject.Image.Dispose() : PictureBoxSubject.Image = Nothing
        ' With no image file set, a blank headshot from MediaFolder is shown; the name is appended
        ' directly, so MediaFolder must end with a path separator.
        If SubjectImageFile IsNot Nothing Then
            PictureBoxSubject.Image = Image.FromFile(SubjectImageFile)
        Else
            PictureBoxSubject.Image = Image.FromFile(MediaFolder + "Headshot-Blank.jpg")
        End If
    End Sub
End Class
