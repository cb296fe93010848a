<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.TabPageDashboard = New System.Windows.Forms.TabPage()
        Me.TabPageResults = New System.Windows.Forms.TabPage()
        Me.TabPageSquad = New System.Windows.Forms.TabPage()
        Me.TabPageOptions = New System.Windows.Forms.TabPage()
        Me.TabPageHelp = New System.Windows.Forms.TabPage()
        Me.TChartBMS = New Steema.TeeChart.TChart()
        Me.LabelTime2 = New System.Windows.Forms.Label()
        Me.LabelTime = New System.Windows.Forms.Label()
        Me.LabelDistance2 = New System.Windows.Forms.Label()
        Me.LabelDistance = New System.Windows.Forms.Label()
        Me.LabelVelocity2 = New System.Windows.Forms.Label()
        Me.LabelVelocity = New System.Windows.Forms.Label()
        Me.LabelAccel2 = New System.Windows.Forms.Label()
        Me.LabelAcceleration = New System.Windows.Forms.Label()
        Me.LabelForce2 = New System.Windows.Forms.Label()
        Me.LabelForce = New System.Windows.Forms.Label()
        Me.LabelPower2 = New System.Windows.Forms.Label()
        Me.LabelPower = New System.Windows.Forms.Label()
        Me.CheckBoxPlotForce = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPlotLeftForce = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPlotRightForce = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPlotDisplacement = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPlotVelocity = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPlotAcceleration = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPlotPower = New System.Windows.Forms.CheckBox()
        Me.CheckBoxShowPhases = New System.Windows.Forms.CheckBox()
        Me.ButtonStartStop = New System.Windows.Forms.Button()
        Me.ButtonOpenData = New System.Windows.Forms.Button()
        Me.ButtonCloseData = New System.Windows.Forms.Button()
        Me.ButtonSaveData = New System.Windows.Forms.Button()
        Me.ButtonSaveResults = New System.Windows.Forms.Button()
        Me.ButtonZeroDisp = New System.Windows.Forms.Button()
        Me.ButtonZeroVForce = New System.Windows.Forms.Button()
        Me.ButtonExit = New System.Windows.Forms.Button()
        Me.RichTextBoxStatusReport = New System.Windows.Forms.RichTextBox()
        Me.LabelSquadFileName = New System.Windows.Forms.Label()
        Me.TextBoxSearchString = New System.Windows.Forms.TextBox()
        Me.ListBoxSquad = New System.Windows.Forms.ListBox()
        Me.ButtonOpenSquadFile = New System.Windows.Forms.Button()
        Me.ButtonEditSquadFile = New System.Windows.Forms.Button()
        Me.LabelForceCalibrationFactor = New System.Windows.Forms.Label()
        Me.TextBoxForceCalibrationFactor = New System.Windows.Forms.TextBox()
        Me.LabelVForceOffset = New System.Windows.Forms.Label()
        Me.TextBoxVForceOffset = New System.Windows.Forms.TextBox()
        Me.LabelDisplacementCalibrationFactor = New System.Windows.Forms.Label()
        Me.TextBoxDisplacementCalibrationFactor = New System.Windows.Forms.TextBox()
        Me.LabelDisplacementOffset = New System.Windows.Forms.Label()
        Me.TextBoxDisplacementOffset = New System.Windows.Forms.TextBox()
        Me.LabelTimeTarget = New System.Windows.Forms.Label()
        Me.TextTimeTarget = New System.Windows.Forms.TextBox()
        Me.CheckCalculateFromForce = New System.Windows.Forms.CheckBox()
        Me.CheckCalculateFromDisplacement = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAutoPhaseFind = New System.Windows.Forms.CheckBox()
        Me.CheckBoxShowFeedback = New System.Windows.Forms.CheckBox()
        Me.CheckBoxShowBrake = New System.Windows.Forms.CheckBox()
        Me.LabelMessage = New System.Windows.Forms.Label()
        Me.LabelInterface = New System.Windows.Forms.Label()
        Me.AreaEccentric = New Steema.TeeChart.Styles.Area()
        Me.AreaUnloading = New Steema.TeeChart.Styles.Area()
        Me.AreaYielding = New Steema.TeeChart.Styles.Area()
        Me.AreaBraking = New Steema.TeeChart.Styles.Area()
        Me.AreaConcentric = New Steema.TeeChart.Styles.Area()
        Me.AreaFlight = New Steema.TeeChart.Styles.Area()
        Me.FastLineForce = New Steema.TeeChart.Styles.FastLine()
        Me.FastLineLeftForce = New Steema.TeeChart.Styles.FastLine()
        Me.FastLineRightForce = New Steema.TeeChart.Styles.FastLine()
        Me.FastLineDisplacement = New Steema.TeeChart.Styles.FastLine()
        Me.FastLineVelocity = New Steema.TeeChart.Styles.FastLine()
        Me.FastLineAcceleration = New Steema.TeeChart.Styles.FastLine()
        Me.FastLinePower = New Steema.TeeChart.Styles.FastLine()
        Me.FastLineCompLeftForce = New Steema.TeeChart.Styles.FastLine()
        Me.FastLineCompRightForce = New Steema.TeeChart.Styles.FastLine()
        Me.USBConnectionTimer = New System.Windows.Forms.Timer(Me.components)
        Me.USB_Read_Delay = New System.Windows.Forms.Timer(Me.components)
        Me.USB_Read_Period = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialogSystem = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialogSquad = New System.Windows.Forms.OpenFileDialog()
        Me.TabControl.SuspendLayout()
        Me.TabPageDashboard.SuspendLayout()
        Me.TabPageResults.SuspendLayout()
        Me.TabPageSquad.SuspendLayout()
        Me.TabPageOptions.SuspendLayout()
        Me.TabPageHelp.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.TabPageDashboard)
        Me.TabControl.Controls.Add(Me.TabPageResults)
        Me.TabControl.Controls.Add(Me.TabPageSquad)
        Me.TabControl.Controls.Add(Me.TabPageOptions)
        Me.TabControl.Controls.Add(Me.TabPageHelp)
        Me.TabControl.Location = New System.Drawing.Point(0, 0)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.Size = New System.Drawing.Size(1184, 700)
        Me.TabControl.TabIndex = 0
        '
        'TabPageDashboard
        '
        Me.TabPageDashboard.Controls.Add(Me.TChartBMS)
        Me.TabPageDashboard.Controls.Add(Me.LabelTime2)
        Me.TabPageDashboard.Controls.Add(Me.LabelTime)
        Me.TabPageDashboard.Controls.Add(Me.LabelDistance2)
        Me.TabPageDashboard.Controls.Add(Me.LabelDistance)
        Me.TabPageDashboard.Controls.Add(Me.LabelVelocity2)
        Me.TabPageDashboard.Controls.Add(Me.LabelVelocity)
        Me.TabPageDashboard.Controls.Add(Me.LabelAccel2)
        Me.TabPageDashboard.Controls.Add(Me.LabelAcceleration)
        Me.TabPageDashboard.Controls.Add(Me.LabelForce2)
        Me.TabPageDashboard.Controls.Add(Me.LabelForce)
        Me.TabPageDashboard.Controls.Add(Me.LabelPower2)
        Me.TabPageDashboard.Controls.Add(Me.LabelPower)
        Me.TabPageDashboard.Controls.Add(Me.CheckBoxPlotForce)
        Me.TabPageDashboard.Controls.Add(Me.CheckBoxPlotLeftForce)
        Me.TabPageDashboard.Controls.Add(Me.CheckBoxPlotRightForce)
        Me.TabPageDashboard.Controls.Add(Me.CheckBoxPlotDisplacement)
        Me.TabPageDashboard.Controls.Add(Me.CheckBoxPlotVelocity)
        Me.TabPageDashboard.Controls.Add(Me.CheckBoxPlotAcceleration)
        Me.TabPageDashboard.Controls.Add(Me.CheckBoxPlotPower)
        Me.TabPageDashboard.Controls.Add(Me.CheckBoxShowPhases)
        Me.TabPageDashboard.Controls.Add(Me.ButtonStartStop)
        Me.TabPageDashboard.Controls.Add(Me.ButtonOpenData)
        Me.TabPageDashboard.Controls.Add(Me.ButtonCloseData)
        Me.TabPageDashboard.Controls.Add(Me.ButtonSaveData)
        Me.TabPageDashboard.Controls.Add(Me.ButtonSaveResults)
        Me.TabPageDashboard.Controls.Add(Me.ButtonZeroDisp)
        Me.TabPageDashboard.Controls.Add(Me.ButtonZeroVForce)
        Me.TabPageDashboard.Controls.Add(Me.ButtonExit)
        Me.TabPageDashboard.Location = New System.Drawing.Point(4, 22)
        Me.TabPageDashboard.Name = "TabPageDashboard"
        Me.TabPageDashboard.Size = New System.Drawing.Size(1176, 674)
        Me.TabPageDashboard.TabIndex = 1
        Me.TabPageDashboard.Text = "Dashboard"
        Me.TabPageDashboard.UseVisualStyleBackColor = True
        '
        'TabPageResults
        '
        Me.TabPageResults.Controls.Add(Me.RichTextBoxStatusReport)
        Me.TabPageResults.Location = New System.Drawing.Point(4, 22)
        Me.TabPageResults.Name = "TabPageResults"
        Me.TabPageResults.Size = New System.Drawing.Size(1176, 674)
        Me.TabPageResults.TabIndex = 2
        Me.TabPageResults.Text = "Results"
        Me.TabPageResults.UseVisualStyleBackColor = True
        '
        'TabPageSquad
        '
        Me.TabPageSquad.Controls.Add(Me.LabelSquadFileName)
        Me.TabPageSquad.Controls.Add(Me.TextBoxSearchString)
        Me.TabPageSquad.Controls.Add(Me.ListBoxSquad)
        Me.TabPageSquad.Controls.Add(Me.ButtonOpenSquadFile)
        Me.TabPageSquad.Controls.Add(Me.ButtonEditSquadFile)
        Me.TabPageSquad.Location = New System.Drawing.Point(4, 22)
        Me.TabPageSquad.Name = "TabPageSquad"
        Me.TabPageSquad.Size = New System.Drawing.Size(1176, 674)
        Me.TabPageSquad.TabIndex = 3
        Me.TabPageSquad.Text = "Squad"
        Me.TabPageSquad.UseVisualStyleBackColor = True
        '
        'TabPageOptions
        '
        Me.TabPageOptions.Controls.Add(Me.LabelForceCalibrationFactor)
        Me.TabPageOptions.Controls.Add(Me.TextBoxForceCalibrationFactor)
        Me.TabPageOptions.Controls.Add(Me.LabelVForceOffset)
        Me.TabPageOptions.Controls.Add(Me.TextBoxVForceOffset)
        Me.TabPageOptions.Controls.Add(Me.LabelDisplacementCalibrationFactor)
        Me.TabPageOptions.Controls.Add(Me.TextBoxDisplacementCalibrationFactor)
        Me.TabPageOptions.Controls.Add(Me.LabelDisplacementOffset)
        Me.TabPageOptions.Controls.Add(Me.TextBoxDisplacementOffset)
        Me.TabPageOptions.Controls.Add(Me.LabelTimeTarget)
        Me.TabPageOptions.Controls.Add(Me.TextTimeTarget)
        Me.TabPageOptions.Controls.Add(Me.CheckCalculateFromForce)
        Me.TabPageOptions.Controls.Add(Me.CheckCalculateFromDisplacement)
        Me.TabPageOptions.Controls.Add(Me.CheckBoxAutoPhaseFind)
        Me.TabPageOptions.Controls.Add(Me.CheckBoxShowFeedback)
        Me.TabPageOptions.Controls.Add(Me.CheckBoxShowBrake)
        Me.TabPageOptions.Location = New System.Drawing.Point(4, 22)
        Me.TabPageOptions.Name = "TabPageOptions"
        Me.TabPageOptions.Size = New System.Drawing.Size(1176, 674)
        Me.TabPageOptions.TabIndex = 4
        Me.TabPageOptions.Text = "Options"
        Me.TabPageOptions.UseVisualStyleBackColor = True
        '
        'TabPageHelp
        '
        Me.TabPageHelp.Location = New System.Drawing.Point(4, 22)
        Me.TabPageHelp.Name = "TabPageHelp"
        Me.TabPageHelp.Size = New System.Drawing.Size(1176, 674)
        Me.TabPageHelp.TabIndex = 5
        Me.TabPageHelp.Text = "Help"
        Me.TabPageHelp.UseVisualStyleBackColor = True
        '
        'TChartBMS
        '
        Me.TChartBMS.Series.Add(Me.AreaEccentric)
        Me.TChartBMS.Series.Add(Me.AreaUnloading)
        Me.TChartBMS.Series.Add(Me.AreaYielding)
        Me.TChartBMS.Series.Add(Me.AreaBraking)
        Me.TChartBMS.Series.Add(Me.AreaConcentric)
        Me.TChartBMS.Series.Add(Me.AreaFlight)
        Me.TChartBMS.Series.Add(Me.FastLineForce)
        Me.TChartBMS.Series.Add(Me.FastLineLeftForce)
        Me.TChartBMS.Series.Add(Me.FastLineRightForce)
        Me.TChartBMS.Series.Add(Me.FastLineDisplacement)
        Me.TChartBMS.Series.Add(Me.FastLineVelocity)
        Me.TChartBMS.Series.Add(Me.FastLineAcceleration)
        Me.TChartBMS.Series.Add(Me.FastLinePower)
        Me.TChartBMS.Series.Add(Me.FastLineCompLeftForce)
        Me.TChartBMS.Series.Add(Me.FastLineCompRightForce)
        Me.TChartBMS.Location = New System.Drawing.Point(6, 6)
        Me.TChartBMS.Name = "TChartBMS"
        Me.TChartBMS.Size = New System.Drawing.Size(900, 580)
        Me.TChartBMS.TabIndex = 6
        '
        'LabelTime2
        '
        Me.LabelTime2.AutoSize = False
        Me.LabelTime2.Location = New System.Drawing.Point(920, 10)
        Me.LabelTime2.Name = "LabelTime2"
        Me.LabelTime2.Size = New System.Drawing.Size(110, 24)
        Me.LabelTime2.TabIndex = 7
        Me.LabelTime2.Text = "time"
        '
        'LabelTime
        '
        Me.LabelTime.AutoSize = False
        Me.LabelTime.Location = New System.Drawing.Point(1035, 10)
        Me.LabelTime.Name = "LabelTime"
        Me.LabelTime.Size = New System.Drawing.Size(130, 24)
        Me.LabelTime.TabIndex = 8
        Me.LabelTime.Text = "0.000"
        Me.LabelTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabelTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelDistance2
        '
        Me.LabelDistance2.AutoSize = False
        Me.LabelDistance2.Location = New System.Drawing.Point(920, 40)
        Me.LabelDistance2.Name = "LabelDistance2"
        Me.LabelDistance2.Size = New System.Drawing.Size(110, 24)
        Me.LabelDistance2.TabIndex = 9
        Me.LabelDistance2.Text = "distance"
        '
        'LabelDistance
        '
        Me.LabelDistance.AutoSize = False
        Me.LabelDistance.Location = New System.Drawing.Point(1035, 40)
        Me.LabelDistance.Name = "LabelDistance"
        Me.LabelDistance.Size = New System.Drawing.Size(130, 24)
        Me.LabelDistance.TabIndex = 10
        Me.LabelDistance.Text = "0.00"
        Me.LabelDistance.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabelDistance.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelVelocity2
        '
        Me.LabelVelocity2.AutoSize = False
        Me.LabelVelocity2.Location = New System.Drawing.Point(920, 70)
        Me.LabelVelocity2.Name = "LabelVelocity2"
        Me.LabelVelocity2.Size = New System.Drawing.Size(110, 24)
        Me.LabelVelocity2.TabIndex = 11
        Me.LabelVelocity2.Text = "velocity"
        '
        'LabelVelocity
        '
        Me.LabelVelocity.AutoSize = False
        Me.LabelVelocity.Location = New System.Drawing.Point(1035, 70)
        Me.LabelVelocity.Name = "LabelVelocity"
        Me.LabelVelocity.Size = New System.Drawing.Size(130, 24)
        Me.LabelVelocity.TabIndex = 12
        Me.LabelVelocity.Text = "0.00"
        Me.LabelVelocity.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabelVelocity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelAccel2
        '
        Me.LabelAccel2.AutoSize = False
        Me.LabelAccel2.Location = New System.Drawing.Point(920, 100)
        Me.LabelAccel2.Name = "LabelAccel2"
        Me.LabelAccel2.Size = New System.Drawing.Size(110, 24)
        Me.LabelAccel2.TabIndex = 13
        Me.LabelAccel2.Text = "accel"
        '
        'LabelAcceleration
        '
        Me.LabelAcceleration.AutoSize = False
        Me.LabelAcceleration.Location = New System.Drawing.Point(1035, 100)
        Me.LabelAcceleration.Name = "LabelAcceleration"
        Me.LabelAcceleration.Size = New System.Drawing.Size(130, 24)
        Me.LabelAcceleration.TabIndex = 14
        Me.LabelAcceleration.Text = "0.00"
        Me.LabelAcceleration.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabelAcceleration.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelForce2
        '
        Me.LabelForce2.AutoSize = False
        Me.LabelForce2.Location = New System.Drawing.Point(920, 130)
        Me.LabelForce2.Name = "LabelForce2"
        Me.LabelForce2.Size = New System.Drawing.Size(110, 24)
        Me.LabelForce2.TabIndex = 15
        Me.LabelForce2.Text = "force"
        '
        'LabelForce
        '
        Me.LabelForce.AutoSize = False
        Me.LabelForce.Location = New System.Drawing.Point(1035, 130)
        Me.LabelForce.Name = "LabelForce"
        Me.LabelForce.Size = New System.Drawing.Size(130, 24)
        Me.LabelForce.TabIndex = 16
        Me.LabelForce.Text = "0"
        Me.LabelForce.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabelForce.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPower2
        '
        Me.LabelPower2.AutoSize = False
        Me.LabelPower2.Location = New System.Drawing.Point(920, 160)
        Me.LabelPower2.Name = "LabelPower2"
        Me.LabelPower2.Size = New System.Drawing.Size(110, 24)
        Me.LabelPower2.TabIndex = 17
        Me.LabelPower2.Text = "power"
        '
        'LabelPower
        '
        Me.LabelPower.AutoSize = False
        Me.LabelPower.Location = New System.Drawing.Point(1035, 160)
        Me.LabelPower.Name = "LabelPower"
        Me.LabelPower.Size = New System.Drawing.Size(130, 24)
        Me.LabelPower.TabIndex = 18
        Me.LabelPower.Text = "0"
        Me.LabelPower.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LabelPower.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CheckBoxPlotForce
        '
        Me.CheckBoxPlotForce.AutoSize = False
        Me.CheckBoxPlotForce.Location = New System.Drawing.Point(920, 200)
        Me.CheckBoxPlotForce.Name = "CheckBoxPlotForce"
        Me.CheckBoxPlotForce.Size = New System.Drawing.Size(240, 22)
        Me.CheckBoxPlotForce.TabIndex = 19
        Me.CheckBoxPlotForce.Text = "Force"
        Me.CheckBoxPlotForce.Checked = True
        '
        'CheckBoxPlotLeftForce
        '
        Me.CheckBoxPlotLeftForce.AutoSize = False
        Me.CheckBoxPlotLeftForce.Location = New System.Drawing.Point(920, 224)
        Me.CheckBoxPlotLeftForce.Name = "CheckBoxPlotLeftForce"
        Me.CheckBoxPlotLeftForce.Size = New System.Drawing.Size(240, 22)
        Me.CheckBoxPlotLeftForce.TabIndex = 20
        Me.CheckBoxPlotLeftForce.Text = "Left Force"
        '
        'CheckBoxPlotRightForce
        '
        Me.CheckBoxPlotRightForce.AutoSize = False
        Me.CheckBoxPlotRightForce.Location = New System.Drawing.Point(920, 248)
        Me.CheckBoxPlotRightForce.Name = "CheckBoxPlotRightForce"
        Me.CheckBoxPlotRightForce.Size = New System.Drawing.Size(240, 22)
        Me.CheckBoxPlotRightForce.TabIndex = 21
        Me.CheckBoxPlotRightForce.Text = "Right Force"
        '
        'CheckBoxPlotDisplacement
        '
        Me.CheckBoxPlotDisplacement.AutoSize = False
        Me.CheckBoxPlotDisplacement.Location = New System.Drawing.Point(920, 272)
        Me.CheckBoxPlotDisplacement.Name = "CheckBoxPlotDisplacement"
        Me.CheckBoxPlotDisplacement.Size = New System.Drawing.Size(240, 22)
        Me.CheckBoxPlotDisplacement.TabIndex = 22
        Me.CheckBoxPlotDisplacement.Text = "Displacement"
        Me.CheckBoxPlotDisplacement.Checked = True
        '
        'CheckBoxPlotVelocity
        '
        Me.CheckBoxPlotVelocity.AutoSize = False
        Me.CheckBoxPlotVelocity.Location = New System.Drawing.Point(920, 296)
        Me.CheckBoxPlotVelocity.Name = "CheckBoxPlotVelocity"
        Me.CheckBoxPlotVelocity.Size = New System.Drawing.Size(240, 22)
        Me.CheckBoxPlotVelocity.TabIndex = 23
        Me.CheckBoxPlotVelocity.Text = "Velocity"
        Me.CheckBoxPlotVelocity.Checked = True
        '
        'CheckBoxPlotAcceleration
        '
        Me.CheckBoxPlotAcceleration.AutoSize = False
        Me.CheckBoxPlotAcceleration.Location = New System.Drawing.Point(920, 320)
        Me.CheckBoxPlotAcceleration.Name = "CheckBoxPlotAcceleration"
        Me.CheckBoxPlotAcceleration.Size = New System.Drawing.Size(240, 22)
        Me.CheckBoxPlotAcceleration.TabIndex = 24
        Me.CheckBoxPlotAcceleration.Text = "Acceleration"
        '
        'CheckBoxPlotPower
        '
        Me.CheckBoxPlotPower.AutoSize = False
        Me.CheckBoxPlotPower.Location = New System.Drawing.Point(920, 344)
        Me.CheckBoxPlotPower.Name = "CheckBoxPlotPower"
        Me.CheckBoxPlotPower.Size = New System.Drawing.Size(240, 22)
        Me.CheckBoxPlotPower.TabIndex = 25
        Me.CheckBoxPlotPower.Text = "Power"
        '
        'CheckBoxShowPhases
        '
        Me.CheckBoxShowPhases.AutoSize = False
        Me.CheckBoxShowPhases.Location = New System.Drawing.Point(920, 368)
        Me.CheckBoxShowPhases.Name = "CheckBoxShowPhases"
        Me.CheckBoxShowPhases.Size = New System.Drawing.Size(240, 22)
        Me.CheckBoxShowPhases.TabIndex = 26
        Me.CheckBoxShowPhases.Text = "Show Phases"
        Me.CheckBoxShowPhases.Checked = True
        '
        'ButtonStartStop
        '
        Me.ButtonStartStop.Location = New System.Drawing.Point(6, 600)
        Me.ButtonStartStop.Name = "ButtonStartStop"
        Me.ButtonStartStop.Size = New System.Drawing.Size(105, 36)
        Me.ButtonStartStop.TabIndex = 27
        Me.ButtonStartStop.Text = "Start"
        Me.ButtonStartStop.UseVisualStyleBackColor = True
        '
        'ButtonOpenData
        '
        Me.ButtonOpenData.Location = New System.Drawing.Point(118, 600)
        Me.ButtonOpenData.Name = "ButtonOpenData"
        Me.ButtonOpenData.Size = New System.Drawing.Size(105, 36)
        Me.ButtonOpenData.TabIndex = 28
        Me.ButtonOpenData.Text = "Open"
        Me.ButtonOpenData.UseVisualStyleBackColor = True
        '
        'ButtonCloseData
        '
        Me.ButtonCloseData.Location = New System.Drawing.Point(230, 600)
        Me.ButtonCloseData.Name = "ButtonCloseData"
        Me.ButtonCloseData.Size = New System.Drawing.Size(105, 36)
        Me.ButtonCloseData.TabIndex = 29
        Me.ButtonCloseData.Text = "Close"
        Me.ButtonCloseData.UseVisualStyleBackColor = True
        '
        'ButtonSaveData
        '
        Me.ButtonSaveData.Location = New System.Drawing.Point(342, 600)
        Me.ButtonSaveData.Name = "ButtonSaveData"
        Me.ButtonSaveData.Size = New System.Drawing.Size(105, 36)
        Me.ButtonSaveData.TabIndex = 30
        Me.ButtonSaveData.Text = "Save"
        Me.ButtonSaveData.UseVisualStyleBackColor = True
        '
        'ButtonSaveResults
        '
        Me.ButtonSaveResults.Location = New System.Drawing.Point(454, 600)
        Me.ButtonSaveResults.Name = "ButtonSaveResults"
        Me.ButtonSaveResults.Size = New System.Drawing.Size(105, 36)
        Me.ButtonSaveResults.TabIndex = 31
        Me.ButtonSaveResults.Text = "Save Results"
        Me.ButtonSaveResults.UseVisualStyleBackColor = True
        '
        'ButtonZeroDisp
        '
        Me.ButtonZeroDisp.Location = New System.Drawing.Point(566, 600)
        Me.ButtonZeroDisp.Name = "ButtonZeroDisp"
        Me.ButtonZeroDisp.Size = New System.Drawing.Size(105, 36)
        Me.ButtonZeroDisp.TabIndex = 32
        Me.ButtonZeroDisp.Text = "zero disp"
        Me.ButtonZeroDisp.UseVisualStyleBackColor = True
        '
        'ButtonZeroVForce
        '
        Me.ButtonZeroVForce.Location = New System.Drawing.Point(678, 600)
        Me.ButtonZeroVForce.Name = "ButtonZeroVForce"
        Me.ButtonZeroVForce.Size = New System.Drawing.Size(105, 36)
        Me.ButtonZeroVForce.TabIndex = 33
        Me.ButtonZeroVForce.Text = "zero force"
        Me.ButtonZeroVForce.UseVisualStyleBackColor = True
        '
        'ButtonExit
        '
        Me.ButtonExit.Location = New System.Drawing.Point(790, 600)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(105, 36)
        Me.ButtonExit.TabIndex = 34
        Me.ButtonExit.Text = "Exit"
        Me.ButtonExit.UseVisualStyleBackColor = True
        '
        'RichTextBoxStatusReport
        '
        Me.RichTextBoxStatusReport.Location = New System.Drawing.Point(6, 6)
        Me.RichTextBoxStatusReport.Name = "RichTextBoxStatusReport"
        Me.RichTextBoxStatusReport.Size = New System.Drawing.Size(1160, 660)
        Me.RichTextBoxStatusReport.TabIndex = 35
        Me.RichTextBoxStatusReport.Text = ""
        Me.RichTextBoxStatusReport.ReadOnly = True
        '
        'LabelSquadFileName
        '
        Me.LabelSquadFileName.AutoSize = False
        Me.LabelSquadFileName.Location = New System.Drawing.Point(10, 10)
        Me.LabelSquadFileName.Name = "LabelSquadFileName"
        Me.LabelSquadFileName.Size = New System.Drawing.Size(500, 24)
        Me.LabelSquadFileName.TabIndex = 36
        Me.LabelSquadFileName.Text = ""
        '
        'TextBoxSearchString
        '
        Me.TextBoxSearchString.Location = New System.Drawing.Point(10, 40)
        Me.TextBoxSearchString.Name = "TextBoxSearchString"
        Me.TextBoxSearchString.Size = New System.Drawing.Size(300, 24)
        Me.TextBoxSearchString.TabIndex = 37
        Me.TextBoxSearchString.Text = "Enter search text"
        Me.TextBoxSearchString.ForeColor = System.Drawing.Color.LightGray
        '
        'ListBoxSquad
        '
        Me.ListBoxSquad.Location = New System.Drawing.Point(10, 70)
        Me.ListBoxSquad.Name = "ListBoxSquad"
        Me.ListBoxSquad.Size = New System.Drawing.Size(700, 560)
        Me.ListBoxSquad.TabIndex = 38
        '
        'ButtonOpenSquadFile
        '
        Me.ButtonOpenSquadFile.Location = New System.Drawing.Point(730, 70)
        Me.ButtonOpenSquadFile.Name = "ButtonOpenSquadFile"
        Me.ButtonOpenSquadFile.Size = New System.Drawing.Size(160, 32)
        Me.ButtonOpenSquadFile.TabIndex = 39
        Me.ButtonOpenSquadFile.Text = "Open Squad File"
        Me.ButtonOpenSquadFile.UseVisualStyleBackColor = True
        '
        'ButtonEditSquadFile
        '
        Me.ButtonEditSquadFile.Location = New System.Drawing.Point(730, 110)
        Me.ButtonEditSquadFile.Name = "ButtonEditSquadFile"
        Me.ButtonEditSquadFile.Size = New System.Drawing.Size(160, 32)
        Me.ButtonEditSquadFile.TabIndex = 40
        Me.ButtonEditSquadFile.Text = "Edit Squad File"
        Me.ButtonEditSquadFile.UseVisualStyleBackColor = True
        '
        'LabelForceCalibrationFactor
        '
        Me.LabelForceCalibrationFactor.AutoSize = False
        Me.LabelForceCalibrationFactor.Location = New System.Drawing.Point(10, 15)
        Me.LabelForceCalibrationFactor.Name = "LabelForceCalibrationFactor"
        Me.LabelForceCalibrationFactor.Size = New System.Drawing.Size(220, 22)
        Me.LabelForceCalibrationFactor.TabIndex = 41
        Me.LabelForceCalibrationFactor.Text = "Force calibration factor"
        '
        'TextBoxForceCalibrationFactor
        '
        Me.TextBoxForceCalibrationFactor.Location = New System.Drawing.Point(235, 12)
        Me.TextBoxForceCalibrationFactor.Name = "TextBoxForceCalibrationFactor"
        Me.TextBoxForceCalibrationFactor.Size = New System.Drawing.Size(120, 24)
        Me.TextBoxForceCalibrationFactor.TabIndex = 42
        Me.TextBoxForceCalibrationFactor.Text = ""
        '
        'LabelVForceOffset
        '
        Me.LabelVForceOffset.AutoSize = False
        Me.LabelVForceOffset.Location = New System.Drawing.Point(10, 47)
        Me.LabelVForceOffset.Name = "LabelVForceOffset"
        Me.LabelVForceOffset.Size = New System.Drawing.Size(220, 22)
        Me.LabelVForceOffset.TabIndex = 43
        Me.LabelVForceOffset.Text = "Force offset (N)"
        '
        'TextBoxVForceOffset
        '
        Me.TextBoxVForceOffset.Location = New System.Drawing.Point(235, 44)
        Me.TextBoxVForceOffset.Name = "TextBoxVForceOffset"
        Me.TextBoxVForceOffset.Size = New System.Drawing.Size(120, 24)
        Me.TextBoxVForceOffset.TabIndex = 44
        Me.TextBoxVForceOffset.Text = ""
        '
        'LabelDisplacementCalibrationFactor
        '
        Me.LabelDisplacementCalibrationFactor.AutoSize = False
        Me.LabelDisplacementCalibrationFactor.Location = New System.Drawing.Point(10, 79)
        Me.LabelDisplacementCalibrationFactor.Name = "LabelDisplacementCalibrationFactor"
        Me.LabelDisplacementCalibrationFactor.Size = New System.Drawing.Size(220, 22)
        Me.LabelDisplacementCalibrationFactor.TabIndex = 45
        Me.LabelDisplacementCalibrationFactor.Text = "Displacement calibration factor"
        '
        'TextBoxDisplacementCalibrationFactor
        '
        Me.TextBoxDisplacementCalibrationFactor.Location = New System.Drawing.Point(235, 76)
        Me.TextBoxDisplacementCalibrationFactor.Name = "TextBoxDisplacementCalibrationFactor"
        Me.TextBoxDisplacementCalibrationFactor.Size = New System.Drawing.Size(120, 24)
        Me.TextBoxDisplacementCalibrationFactor.TabIndex = 46
        Me.TextBoxDisplacementCalibrationFactor.Text = ""
        '
        'LabelDisplacementOffset
        '
        Me.LabelDisplacementOffset.AutoSize = False
        Me.LabelDisplacementOffset.Location = New System.Drawing.Point(10, 111)
        Me.LabelDisplacementOffset.Name = "LabelDisplacementOffset"
        Me.LabelDisplacementOffset.Size = New System.Drawing.Size(220, 22)
        Me.LabelDisplacementOffset.TabIndex = 47
        Me.LabelDisplacementOffset.Text = "Displacement offset (m)"
        '
        'TextBoxDisplacementOffset
        '
        Me.TextBoxDisplacementOffset.Location = New System.Drawing.Point(235, 108)
        Me.TextBoxDisplacementOffset.Name = "TextBoxDisplacementOffset"
        Me.TextBoxDisplacementOffset.Size = New System.Drawing.Size(120, 24)
        Me.TextBoxDisplacementOffset.TabIndex = 48
        Me.TextBoxDisplacementOffset.Text = ""
        '
        'LabelTimeTarget
        '
        Me.LabelTimeTarget.AutoSize = False
        Me.LabelTimeTarget.Location = New System.Drawing.Point(10, 143)
        Me.LabelTimeTarget.Name = "LabelTimeTarget"
        Me.LabelTimeTarget.Size = New System.Drawing.Size(220, 22)
        Me.LabelTimeTarget.TabIndex = 49
        Me.LabelTimeTarget.Text = "Trial time (s)"
        '
        'TextTimeTarget
        '
        Me.TextTimeTarget.Location = New System.Drawing.Point(235, 140)
        Me.TextTimeTarget.Name = "TextTimeTarget"
        Me.TextTimeTarget.Size = New System.Drawing.Size(120, 24)
        Me.TextTimeTarget.TabIndex = 50
        Me.TextTimeTarget.Text = ""
        '
        'CheckCalculateFromForce
        '
        Me.CheckCalculateFromForce.AutoSize = False
        Me.CheckCalculateFromForce.Location = New System.Drawing.Point(10, 182)
        Me.CheckCalculateFromForce.Name = "CheckCalculateFromForce"
        Me.CheckCalculateFromForce.Size = New System.Drawing.Size(300, 24)
        Me.CheckCalculateFromForce.TabIndex = 51
        Me.CheckCalculateFromForce.Text = "Calculate from force"
        Me.CheckCalculateFromForce.Checked = True
        '
        'CheckCalculateFromDisplacement
        '
        Me.CheckCalculateFromDisplacement.AutoSize = False
        Me.CheckCalculateFromDisplacement.Location = New System.Drawing.Point(10, 210)
        Me.CheckCalculateFromDisplacement.Name = "CheckCalculateFromDisplacement"
        Me.CheckCalculateFromDisplacement.Size = New System.Drawing.Size(300, 24)
        Me.CheckCalculateFromDisplacement.TabIndex = 52
        Me.CheckCalculateFromDisplacement.Text = "Calculate from displacement"
        '
        'CheckBoxAutoPhaseFind
        '
        Me.CheckBoxAutoPhaseFind.AutoSize = False
        Me.CheckBoxAutoPhaseFind.Location = New System.Drawing.Point(10, 238)
        Me.CheckBoxAutoPhaseFind.Name = "CheckBoxAutoPhaseFind"
        Me.CheckBoxAutoPhaseFind.Size = New System.Drawing.Size(300, 24)
        Me.CheckBoxAutoPhaseFind.TabIndex = 53
        Me.CheckBoxAutoPhaseFind.Text = "Find phases automatically"
        Me.CheckBoxAutoPhaseFind.Checked = True
        '
        'CheckBoxShowFeedback
        '
        Me.CheckBoxShowFeedback.AutoSize = False
        Me.CheckBoxShowFeedback.Location = New System.Drawing.Point(10, 266)
        Me.CheckBoxShowFeedback.Name = "CheckBoxShowFeedback"
        Me.CheckBoxShowFeedback.Size = New System.Drawing.Size(300, 24)
        Me.CheckBoxShowFeedback.TabIndex = 54
        Me.CheckBoxShowFeedback.Text = "Show coaching dashboard"
        '
        'CheckBoxShowBrake
        '
        Me.CheckBoxShowBrake.AutoSize = False
        Me.CheckBoxShowBrake.Location = New System.Drawing.Point(10, 294)
        Me.CheckBoxShowBrake.Name = "CheckBoxShowBrake"
        Me.CheckBoxShowBrake.Size = New System.Drawing.Size(300, 24)
        Me.CheckBoxShowBrake.TabIndex = 55
        Me.CheckBoxShowBrake.Text = "Show brake control"
        '
        'LabelMessage
        '
        Me.LabelMessage.AutoSize = False
        Me.LabelMessage.Location = New System.Drawing.Point(8, 706)
        Me.LabelMessage.Name = "LabelMessage"
        Me.LabelMessage.Size = New System.Drawing.Size(580, 26)
        Me.LabelMessage.TabIndex = 56
        Me.LabelMessage.Text = ""
        Me.LabelMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        '
        'LabelInterface
        '
        Me.LabelInterface.AutoSize = False
        Me.LabelInterface.Location = New System.Drawing.Point(600, 706)
        Me.LabelInterface.Name = "LabelInterface"
        Me.LabelInterface.Size = New System.Drawing.Size(580, 26)
        Me.LabelInterface.TabIndex = 57
        Me.LabelInterface.Text = ""
        '
        'AreaEccentric
        '
        Me.AreaEccentric.Color = System.Drawing.Color.LightCyan
        Me.AreaEccentric.Title = "eccentric"
        '
        'AreaUnloading
        '
        Me.AreaUnloading.Color = System.Drawing.Color.LightBlue
        Me.AreaUnloading.Title = "unloading"
        '
        'AreaYielding
        '
        Me.AreaYielding.Color = System.Drawing.Color.LightSteelBlue
        Me.AreaYielding.Title = "yielding"
        '
        'AreaBraking
        '
        Me.AreaBraking.Color = System.Drawing.Color.LightSkyBlue
        Me.AreaBraking.Title = "braking"
        '
        'AreaConcentric
        '
        Me.AreaConcentric.Color = System.Drawing.Color.LightGreen
        Me.AreaConcentric.Title = "concentric"
        '
        'AreaFlight
        '
        Me.AreaFlight.Color = System.Drawing.Color.LightYellow
        Me.AreaFlight.Title = "flight"
        '
        'FastLineForce
        '
        Me.FastLineForce.Color = System.Drawing.Color.Red
        Me.FastLineForce.Title = "force (N)"
        Me.FastLineForce.XValues.Order = Steema.TeeChart.Styles.ValueListOrder.None
        '
        'FastLineLeftForce
        '
        Me.FastLineLeftForce.Color = System.Drawing.Color.Orange
        Me.FastLineLeftForce.Title = "left force (N)"
        Me.FastLineLeftForce.XValues.Order = Steema.TeeChart.Styles.ValueListOrder.None
        '
        'FastLineRightForce
        '
        Me.FastLineRightForce.Color = System.Drawing.Color.Brown
        Me.FastLineRightForce.Title = "right force (N)"
        Me.FastLineRightForce.XValues.Order = Steema.TeeChart.Styles.ValueListOrder.None
        '
        'FastLineDisplacement
        '
        Me.FastLineDisplacement.Color = System.Drawing.Color.Blue
        Me.FastLineDisplacement.Title = "displacement (m)"
        Me.FastLineDisplacement.XValues.Order = Steema.TeeChart.Styles.ValueListOrder.None
        '
        'FastLineVelocity
        '
        Me.FastLineVelocity.Color = System.Drawing.Color.Green
        Me.FastLineVelocity.Title = "velocity (m/s)"
        Me.FastLineVelocity.XValues.Order = Steema.TeeChart.Styles.ValueListOrder.None
        '
        'FastLineAcceleration
        '
        Me.FastLineAcceleration.Color = System.Drawing.Color.Purple
        Me.FastLineAcceleration.Title = "acceleration (m/s2)"
        Me.FastLineAcceleration.XValues.Order = Steema.TeeChart.Styles.ValueListOrder.None
        '
        'FastLinePower
        '
        Me.FastLinePower.Color = System.Drawing.Color.DarkCyan
        Me.FastLinePower.Title = "power (W)"
        Me.FastLinePower.XValues.Order = Steema.TeeChart.Styles.ValueListOrder.None
        '
        'FastLineCompLeftForce
        '
        Me.FastLineCompLeftForce.Color = System.Drawing.Color.Gray
        Me.FastLineCompLeftForce.Title = "comparison left force (N)"
        Me.FastLineCompLeftForce.XValues.Order = Steema.TeeChart.Styles.ValueListOrder.None
        '
        'FastLineCompRightForce
        '
        Me.FastLineCompRightForce.Color = System.Drawing.Color.DarkGray
        Me.FastLineCompRightForce.Title = "comparison right force (N)"
        Me.FastLineCompRightForce.XValues.Order = Steema.TeeChart.Styles.ValueListOrder.None
        '
        'USBConnectionTimer
        '
        Me.USBConnectionTimer.Interval = 1000
        '
        'USB_Read_Delay
        '
        Me.USB_Read_Delay.Interval = 10
        '
        'USB_Read_Period
        '
        Me.USB_Read_Period.Interval = 50
        '
        'OpenFileDialogSystem
        '
        Me.OpenFileDialogSystem.FileName = ""
        '
        'OpenFileDialogSquad
        '
        Me.OpenFileDialogSquad.FileName = ""
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1184, 740)
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.LabelMessage)
        Me.Controls.Add(Me.LabelInterface)
        Me.Name = "MainForm"
        Me.Text = "Ballistic Measurement System"
        Me.TabPageDashboard.ResumeLayout(False)
        Me.TabPageResults.ResumeLayout(False)
        Me.TabPageSquad.ResumeLayout(False)
        Me.TabPageOptions.ResumeLayout(False)
        Me.TabPageHelp.ResumeLayout(False)
        Me.TabControl.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPageDashboard As TabPage
    Friend WithEvents TabPageResults As TabPage
    Friend WithEvents TabPageSquad As TabPage
    Friend WithEvents TabPageOptions As TabPage
    Friend WithEvents TabPageHelp As TabPage
    Friend WithEvents TChartBMS As Steema.TeeChart.TChart
    Friend WithEvents LabelTime2 As Label
    Friend WithEvents LabelTime As Label
    Friend WithEvents LabelDistance2 As Label
    Friend WithEvents LabelDistance As Label
    Friend WithEvents LabelVelocity2 As Label
    Friend WithEvents LabelVelocity As Label
    Friend WithEvents LabelAccel2 As Label
    Friend WithEvents LabelAcceleration As Label
    Friend WithEvents LabelForce2 As Label
    Friend WithEvents LabelForce As Label
    Friend WithEvents LabelPower2 As Label
    Friend WithEvents LabelPower As Label
    Friend WithEvents CheckBoxPlotForce As CheckBox
    Friend WithEvents CheckBoxPlotLeftForce As CheckBox
    Friend WithEvents CheckBoxPlotRightForce As CheckBox
    Friend WithEvents CheckBoxPlotDisplacement As CheckBox
    Friend WithEvents CheckBoxPlotVelocity As CheckBox
    Friend WithEvents CheckBoxPlotAcceleration As CheckBox
    Friend WithEvents CheckBoxPlotPower As CheckBox
    Friend WithEvents CheckBoxShowPhases As CheckBox
    Friend WithEvents ButtonStartStop As Button
    Friend WithEvents ButtonOpenData As Button
    Friend WithEvents ButtonCloseData As Button
    Friend WithEvents ButtonSaveData As Button
    Friend WithEvents ButtonSaveResults As Button
    Friend WithEvents ButtonZeroDisp As Button
    Friend WithEvents ButtonZeroVForce As Button
    Friend WithEvents ButtonExit As Button
    Friend WithEvents RichTextBoxStatusReport As RichTextBox
    Friend WithEvents LabelSquadFileName As Label
    Friend WithEvents TextBoxSearchString As TextBox
    Friend WithEvents ListBoxSquad As ListBox
    Friend WithEvents ButtonOpenSquadFile As Button
    Friend WithEvents ButtonEditSquadFile As Button
    Friend WithEvents LabelForceCalibrationFactor As Label
    Friend WithEvents TextBoxForceCalibrationFactor As TextBox
    Friend WithEvents LabelVForceOffset As Label
    Friend WithEvents TextBoxVForceOffset As TextBox
    Friend WithEvents LabelDisplacementCalibrationFactor As Label
    Friend WithEvents TextBoxDisplacementCalibrationFactor As TextBox
    Friend WithEvents LabelDisplacementOffset As Label
    Friend WithEvents TextBoxDisplacementOffset As TextBox
    Friend WithEvents LabelTimeTarget As Label
    Friend WithEvents TextTimeTarget As TextBox
    Friend WithEvents CheckCalculateFromForce As CheckBox
    Friend WithEvents CheckCalculateFromDisplacement As CheckBox
    Friend WithEvents CheckBoxAutoPhaseFind As CheckBox
    Friend WithEvents CheckBoxShowFeedback As CheckBox
    Friend WithEvents CheckBoxShowBrake As CheckBox
    Friend WithEvents LabelMessage As Label
    Friend WithEvents LabelInterface As Label
    Friend WithEvents AreaEccentric As Steema.TeeChart.Styles.Area
    Friend WithEvents AreaUnloading As Steema.TeeChart.Styles.Area
    Friend WithEvents AreaYielding As Steema.TeeChart.Styles.Area
    Friend WithEvents AreaBraking As Steema.TeeChart.Styles.Area
    Friend WithEvents AreaConcentric As Steema.TeeChart.Styles.Area
    Friend WithEvents AreaFlight As Steema.TeeChart.Styles.Area
    Friend WithEvents FastLineForce As Steema.TeeChart.Styles.FastLine
    Friend WithEvents FastLineLeftForce As Steema.TeeChart.Styles.FastLine
    Friend WithEvents FastLineRightForce As Steema.TeeChart.Styles.FastLine
    Friend WithEvents FastLineDisplacement As Steema.TeeChart.Styles.FastLine
    Friend WithEvents FastLineVelocity As Steema.TeeChart.Styles.FastLine
    Friend WithEvents FastLineAcceleration As Steema.TeeChart.Styles.FastLine
    Friend WithEvents FastLinePower As Steema.TeeChart.Styles.FastLine
    Friend WithEvents FastLineCompLeftForce As Steema.TeeChart.Styles.FastLine
    Friend WithEvents FastLineCompRightForce As Steema.TeeChart.Styles.FastLine
    Friend WithEvents USBConnectionTimer As Timer
    Friend WithEvents USB_Read_Delay As Timer
    Friend WithEvents USB_Read_Period As Timer
    Friend WithEvents OpenFileDialogSystem As OpenFileDialog
    Friend WithEvents OpenFileDialogSquad As OpenFileDialog
End Class
