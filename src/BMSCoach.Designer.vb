Partial Public Class BMSCoach

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PanelFeedbackSettings = New System.Windows.Forms.Panel()
        Me.ListBoxFeedback = New System.Windows.Forms.ListBox()
        Me.LabelTitleTarget = New System.Windows.Forms.Label()
        Me.TextBoxTarget = New System.Windows.Forms.TextBox()
        Me.CheckBoxAudioFeedback = New System.Windows.Forms.CheckBox()
        Me.LabelRepCount = New System.Windows.Forms.Label()
        Me.LabelCount = New System.Windows.Forms.Label()
        Me.LabelTitleValue = New System.Windows.Forms.Label()
        Me.LabelValue = New System.Windows.Forms.Label()
        Me.LabelTitlePercTarget = New System.Windows.Forms.Label()
        Me.LabelRatio = New System.Windows.Forms.Label()
        Me.ButtonReset = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TextBoxSearch = New System.Windows.Forms.TextBox()
        Me.PanelSubject = New System.Windows.Forms.Panel()
        Me.PictureBoxSubject = New System.Windows.Forms.PictureBox()
        Me.LabelFirstName = New System.Windows.Forms.Label()
        Me.LabelLastName = New System.Windows.Forms.Label()
        Me.LabelID = New System.Windows.Forms.Label()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.PictureBoxLogo = New System.Windows.Forms.PictureBox()
        Me.LabelBMSLogo = New System.Windows.Forms.Label()
        Me.PanelVariables = New System.Windows.Forms.Panel()
        Me.DataGridMeasures = New System.Windows.Forms.DataGridView()
        Me.VarName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Value = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.units = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LabelSymmetryGraph = New System.Windows.Forms.Label()
        Me.LabelForceTimeGraph = New System.Windows.Forms.Label()
        Me.TChartFeedback = New Steema.TeeChart.TChart()
        Me.Bar1 = New Steema.TeeChart.Styles.Bar()
        Me.LineTarget = New Steema.TeeChart.Styles.Line()
        Me.TChartForceGraph = New Steema.TeeChart.TChart()
        Me.FastLineCoachForce = New Steema.TeeChart.Styles.Line()
        Me.LineLeftForce = New Steema.TeeChart.Styles.Line()
        Me.LineRightForce = New Steema.TeeChart.Styles.Line()
        Me.TChartSymmetry = New Steema.TeeChart.TChart()
        Me.LineSymmetry = New Steema.TeeChart.Styles.Line()
        Me.Line2 = New Steema.TeeChart.Styles.Line()
        Me.Line3 = New Steema.TeeChart.Styles.Line()
        Me.PanelFeedbackSettings.SuspendLayout()
        Me.PanelSubject.SuspendLayout()
        CType(Me.PictureBoxSubject, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelVariables.SuspendLayout()
        CType(Me.DataGridMeasures, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelFeedbackSettings
        '
        Me.PanelFeedbackSettings.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.PanelFeedbackSettings.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelFeedbackSettings.Controls.Add(Me.CheckBoxAudioFeedback)
        Me.PanelFeedbackSettings.Controls.Add(Me.TextBoxTarget)
        Me.PanelFeedbackSettings.Controls.Add(Me.LabelTitleTarget)
        Me.PanelFeedbackSettings.Controls.Add(Me.ListBoxFeedback)
        Me.PanelFeedbackSettings.Location = New System.Drawing.Point(10, 52)
        Me.PanelFeedbackSettings.Name = "PanelFeedbackSettings"
        Me.PanelFeedbackSettings.Size = New System.Drawing.Size(270, 186)
        Me.PanelFeedbackSettings.TabIndex = 0
        '
        'ListBoxFeedback
        '
        Me.ListBoxFeedback.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.ListBoxFeedback.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListBoxFeedback.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBoxFeedback.ForeColor = System.Drawing.Color.White
        Me.ListBoxFeedback.FormattingEnabled = True
        Me.ListBoxFeedback.IntegralHeight = False
        Me.ListBoxFeedback.ItemHeight = 16
        Me.ListBoxFeedback.Items.AddRange(New Object() {"Peak Height", "Min Height", "Peak Velocity", "Min Velocity", "Peak Force", "Peak Power"})
        Me.ListBoxFeedback.Location = New System.Drawing.Point(8, 8)
        Me.ListBoxFeedback.Name = "ListBoxFeedback"
        Me.ListBoxFeedback.Size = New System.Drawing.Size(252, 112)
        Me.ListBoxFeedback.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.ListBoxFeedback, "Select the measure shown as feedback for each rep.")
        '
        'LabelTitleTarget
        '
        Me.LabelTitleTarget.AutoSize = True
        Me.LabelTitleTarget.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTitleTarget.ForeColor = System.Drawing.Color.White
        Me.LabelTitleTarget.Location = New System.Drawing.Point(8, 131)
        Me.LabelTitleTarget.Name = "LabelTitleTarget"
        Me.LabelTitleTarget.Size = New System.Drawing.Size(46, 16)
        Me.LabelTitleTarget.TabIndex = 1
        Me.LabelTitleTarget.Text = "Target"
        '
        'TextBoxTarget
        '
        Me.TextBoxTarget.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.TextBoxTarget.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxTarget.ForeColor = System.Drawing.Color.White
        Me.TextBoxTarget.Location = New System.Drawing.Point(110, 128)
        Me.TextBoxTarget.Name = "TextBoxTarget"
        Me.TextBoxTarget.Size = New System.Drawing.Size(150, 22)
        Me.TextBoxTarget.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.TextBoxTarget, "Target value for the selected measure.")
        '
        'CheckBoxAudioFeedback
        '
        Me.CheckBoxAudioFeedback.AutoSize = True
        Me.CheckBoxAudioFeedback.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxAudioFeedback.ForeColor = System.Drawing.Color.White
        Me.CheckBoxAudioFeedback.Location = New System.Drawing.Point(8, 158)
        Me.CheckBoxAudioFeedback.Name = "CheckBoxAudioFeedback"
        Me.CheckBoxAudioFeedback.Size = New System.Drawing.Size(116, 20)
        Me.CheckBoxAudioFeedback.TabIndex = 3
        Me.CheckBoxAudioFeedback.Text = "Audio feedback"
        Me.ToolTip1.SetToolTip(Me.CheckBoxAudioFeedback, "Play a sound after each rep: one above target, another below.")
        Me.CheckBoxAudioFeedback.UseVisualStyleBackColor = False
        '
        'LabelRepCount
        '
        Me.LabelRepCount.AutoSize = True
        Me.LabelRepCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelRepCount.ForeColor = System.Drawing.Color.LightGray
        Me.LabelRepCount.Location = New System.Drawing.Point(10, 258)
        Me.LabelRepCount.Name = "LabelRepCount"
        Me.LabelRepCount.Size = New System.Drawing.Size(38, 16)
        Me.LabelRepCount.TabIndex = 1
        Me.LabelRepCount.Text = "Reps"
        '
        'LabelCount
        '
        Me.LabelCount.AutoSize = True
        Me.LabelCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCount.ForeColor = System.Drawing.Color.White
        Me.LabelCount.Location = New System.Drawing.Point(140, 248)
        Me.LabelCount.Name = "LabelCount"
        Me.LabelCount.Size = New System.Drawing.Size(29, 31)
        Me.LabelCount.TabIndex = 2
        Me.LabelCount.Text = "0"
        '
        'LabelTitleValue
        '
        Me.LabelTitleValue.AutoSize = True
        Me.LabelTitleValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTitleValue.ForeColor = System.Drawing.Color.LightGray
        Me.LabelTitleValue.Location = New System.Drawing.Point(10, 298)
        Me.LabelTitleValue.Name = "LabelTitleValue"
        Me.LabelTitleValue.Size = New System.Drawing.Size(42, 16)
        Me.LabelTitleValue.TabIndex = 3
        Me.LabelTitleValue.Text = "Value"
        '
        'LabelValue
        '
        Me.LabelValue.AutoSize = True
        Me.LabelValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelValue.ForeColor = System.Drawing.Color.White
        Me.LabelValue.Location = New System.Drawing.Point(140, 288)
        Me.LabelValue.Name = "LabelValue"
        Me.LabelValue.Size = New System.Drawing.Size(50, 31)
        Me.LabelValue.TabIndex = 4
        Me.LabelValue.Text = "0.0"
        '
        'LabelTitlePercTarget
        '
        Me.LabelTitlePercTarget.AutoSize = True
        Me.LabelTitlePercTarget.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTitlePercTarget.ForeColor = System.Drawing.Color.LightGray
        Me.LabelTitlePercTarget.Location = New System.Drawing.Point(10, 338)
        Me.LabelTitlePercTarget.Name = "LabelTitlePercTarget"
        Me.LabelTitlePercTarget.Size = New System.Drawing.Size(97, 16)
        Me.LabelTitlePercTarget.TabIndex = 5
        Me.LabelTitlePercTarget.Text = "Ratio to target"
        '
        'LabelRatio
        '
        Me.LabelRatio.AutoSize = True
        Me.LabelRatio.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelRatio.ForeColor = System.Drawing.Color.LightGreen
        Me.LabelRatio.Location = New System.Drawing.Point(140, 328)
        Me.LabelRatio.Name = "LabelRatio"
        Me.LabelRatio.Size = New System.Drawing.Size(50, 31)
        Me.LabelRatio.TabIndex = 6
        Me.LabelRatio.Text = "0.0"
        '
        'ButtonReset
        '
        Me.ButtonReset.BackColor = System.Drawing.Color.DimGray
        Me.ButtonReset.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonReset.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonReset.ForeColor = System.Drawing.Color.White
        Me.ButtonReset.Location = New System.Drawing.Point(10, 372)
        Me.ButtonReset.Name = "ButtonReset"
        Me.ButtonReset.Size = New System.Drawing.Size(270, 28)
        Me.ButtonReset.TabIndex = 7
        Me.ButtonReset.Text = "Reset"
        Me.ToolTip1.SetToolTip(Me.ButtonReset, "Clear the reps, graphs and results.")
        Me.ButtonReset.UseVisualStyleBackColor = False
        '
        'TextBoxSearch
        '
        Me.TextBoxSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.TextBoxSearch.ForeColor = System.Drawing.Color.White
        Me.TextBoxSearch.Location = New System.Drawing.Point(8, 142)
        Me.TextBoxSearch.Name = "TextBoxSearch"
        Me.TextBoxSearch.Size = New System.Drawing.Size(242, 20)
        Me.TextBoxSearch.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.TextBoxSearch, "Search the squad for an athlete.")
        '
        'PanelSubject
        '
        Me.PanelSubject.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.PanelSubject.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelSubject.Controls.Add(Me.TextBoxSearch)
        Me.PanelSubject.Controls.Add(Me.LabelID)
        Me.PanelSubject.Controls.Add(Me.LabelLastName)
        Me.PanelSubject.Controls.Add(Me.LabelFirstName)
        Me.PanelSubject.Controls.Add(Me.PictureBoxSubject)
        Me.PanelSubject.Location = New System.Drawing.Point(920, 10)
        Me.PanelSubject.Name = "PanelSubject"
        Me.PanelSubject.Size = New System.Drawing.Size(260, 174)
        Me.PanelSubject.TabIndex = 8
        '
        'PictureBoxSubject
        '
        Me.PictureBoxSubject.BackColor = System.Drawing.Color.DimGray
        Me.PictureBoxSubject.Location = New System.Drawing.Point(8, 8)
        Me.PictureBoxSubject.Name = "PictureBoxSubject"
        Me.PictureBoxSubject.Size = New System.Drawing.Size(100, 120)
        Me.PictureBoxSubject.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxSubject.TabIndex = 0
        Me.PictureBoxSubject.TabStop = False
        '
        'LabelFirstName
        '
        Me.LabelFirstName.AutoSize = True
        Me.LabelFirstName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFirstName.ForeColor = System.Drawing.Color.White
        Me.LabelFirstName.Location = New System.Drawing.Point(116, 10)
        Me.LabelFirstName.Name = "LabelFirstName"
        Me.LabelFirstName.Size = New System.Drawing.Size(91, 20)
        Me.LabelFirstName.TabIndex = 1
        Me.LabelFirstName.Text = "First Name"
        '
        'LabelLastName
        '
        Me.LabelLastName.AutoSize = True
        Me.LabelLastName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLastName.ForeColor = System.Drawing.Color.White
        Me.LabelLastName.Location = New System.Drawing.Point(116, 36)
        Me.LabelLastName.Name = "LabelLastName"
        Me.LabelLastName.Size = New System.Drawing.Size(90, 20)
        Me.LabelLastName.TabIndex = 2
        Me.LabelLastName.Text = "Last Name"
        '
        'LabelID
        '
        Me.LabelID.AutoSize = True
        Me.LabelID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelID.ForeColor = System.Drawing.Color.LightGray
        Me.LabelID.Location = New System.Drawing.Point(116, 66)
        Me.LabelID.Name = "LabelID"
        Me.LabelID.Size = New System.Drawing.Size(27, 16)
        Me.LabelID.TabIndex = 3
        Me.LabelID.Text = "ID: "
        '
        'LabelStatus
        '
        Me.LabelStatus.AutoSize = True
        Me.LabelStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelStatus.ForeColor = System.Drawing.Color.Yellow
        Me.LabelStatus.Location = New System.Drawing.Point(550, 12)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(120, 24)
        Me.LabelStatus.TabIndex = 9
        Me.LabelStatus.Text = "Rep Feedback"
        '
        'PictureBoxLogo
        '
        Me.PictureBoxLogo.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.PictureBoxLogo.Location = New System.Drawing.Point(10, 8)
        Me.PictureBoxLogo.Name = "PictureBoxLogo"
        Me.PictureBoxLogo.Size = New System.Drawing.Size(36, 36)
        Me.PictureBoxLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxLogo.TabIndex = 10
        Me.PictureBoxLogo.TabStop = False
        '
        'LabelBMSLogo
        '
        Me.LabelBMSLogo.AutoSize = True
        Me.LabelBMSLogo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelBMSLogo.ForeColor = System.Drawing.Color.White
        Me.LabelBMSLogo.Location = New System.Drawing.Point(52, 14)
        Me.LabelBMSLogo.Name = "LabelBMSLogo"
        Me.LabelBMSLogo.Size = New System.Drawing.Size(192, 24)
        Me.LabelBMSLogo.TabIndex = 11
        Me.LabelBMSLogo.Text = "Coaching Dashboard"
        '
        'PanelVariables
        '
        Me.PanelVariables.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.PanelVariables.Controls.Add(Me.DataGridMeasures)
        Me.PanelVariables.Location = New System.Drawing.Point(920, 194)
        Me.PanelVariables.Name = "PanelVariables"
        Me.PanelVariables.Size = New System.Drawing.Size(260, 546)
        Me.PanelVariables.TabIndex = 12
        '
        'DataGridMeasures
        '
        Me.DataGridMeasures.AllowUserToAddRows = False
        Me.DataGridMeasures.AllowUserToDeleteRows = False
        Me.DataGridMeasures.AllowUserToResizeRows = False
        Me.DataGridMeasures.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridMeasures.BackgroundColor = System.Drawing.Color.Black
        Me.DataGridMeasures.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        Me.DataGridMeasures.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridMeasures.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridMeasures.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.VarName, Me.Value, Me.units})
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.DimGray
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.White
        Me.DataGridMeasures.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridMeasures.EnableHeadersVisualStyles = False
        Me.DataGridMeasures.GridColor = System.Drawing.Color.DimGray
        Me.DataGridMeasures.Location = New System.Drawing.Point(5, 5)
        Me.DataGridMeasures.Name = "DataGridMeasures"
        Me.DataGridMeasures.ReadOnly = True
        Me.DataGridMeasures.RowHeadersVisible = False
        Me.DataGridMeasures.Size = New System.Drawing.Size(250, 536)
        Me.DataGridMeasures.TabIndex = 0
        '
        'VarName
        '
        Me.VarName.HeaderText = "Measure"
        Me.VarName.Name = "VarName"
        Me.VarName.ReadOnly = True
        Me.VarName.Width = 138
        '
        'Value
        '
        Me.Value.HeaderText = "Value"
        Me.Value.Name = "Value"
        Me.Value.ReadOnly = True
        Me.Value.Width = 62
        '
        'units
        '
        Me.units.HeaderText = "Units"
        Me.units.Name = "units"
        Me.units.ReadOnly = True
        Me.units.Width = 48
        '
        'LabelSymmetryGraph
        '
        Me.LabelSymmetryGraph.AutoSize = True
        Me.LabelSymmetryGraph.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSymmetryGraph.ForeColor = System.Drawing.Color.White
        Me.LabelSymmetryGraph.Location = New System.Drawing.Point(10, 410)
        Me.LabelSymmetryGraph.Name = "LabelSymmetryGraph"
        Me.LabelSymmetryGraph.Size = New System.Drawing.Size(162, 16)
        Me.LabelSymmetryGraph.TabIndex = 13
        Me.LabelSymmetryGraph.Text = "Symmetry (right - left)"
        '
        'LabelForceTimeGraph
        '
        Me.LabelForceTimeGraph.AutoSize = True
        Me.LabelForceTimeGraph.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelForceTimeGraph.ForeColor = System.Drawing.Color.White
        Me.LabelForceTimeGraph.Location = New System.Drawing.Point(550, 410)
        Me.LabelForceTimeGraph.Name = "LabelForceTimeGraph"
        Me.LabelForceTimeGraph.Size = New System.Drawing.Size(90, 16)
        Me.LabelForceTimeGraph.TabIndex = 14
        Me.LabelForceTimeGraph.Text = "Force - Time"
        '
        'TChartFeedback
        '
        Me.TChartFeedback.Axes.Bottom.Title.Font.Color = System.Drawing.Color.White
        Me.TChartFeedback.Axes.Bottom.Title.Font.Size = 10
        Me.TChartFeedback.Axes.Bottom.Title.Text = "rep"
        Me.TChartFeedback.Axes.Left.Title.Font.Color = System.Drawing.Color.White
        Me.TChartFeedback.Axes.Left.Title.Font.Size = 10
        Me.TChartFeedback.BackColor = System.Drawing.Color.Black
        Me.TChartFeedback.ForeColor = System.Drawing.Color.White
        Me.TChartFeedback.Location = New System.Drawing.Point(290, 40)
        Me.TChartFeedback.Name = "TChartFeedback"
        Me.TChartFeedback.Series.Add(Me.Bar1)
        Me.TChartFeedback.Series.Add(Me.LineTarget)
        Me.TChartFeedback.Size = New System.Drawing.Size(610, 360)
        Me.TChartFeedback.TabIndex = 15
        '
        'Bar1
        '
        Me.Bar1.Color = System.Drawing.Color.Green
        Me.Bar1.Title = "Reps"
        '
        'LineTarget
        '
        Me.LineTarget.Color = System.Drawing.Color.Yellow
        Me.LineTarget.Title = "Target"
        '
        'TChartForceGraph
        '
        Me.TChartForceGraph.BackColor = System.Drawing.Color.Black
        Me.TChartForceGraph.ForeColor = System.Drawing.Color.White
        Me.TChartForceGraph.Location = New System.Drawing.Point(290, 432)
        Me.TChartForceGraph.Name = "TChartForceGraph"
        Me.TChartForceGraph.Series.Add(Me.FastLineCoachForce)
        Me.TChartForceGraph.Series.Add(Me.LineLeftForce)
        Me.TChartForceGraph.Series.Add(Me.LineRightForce)
        Me.TChartForceGraph.Size = New System.Drawing.Size(610, 308)
        Me.TChartForceGraph.TabIndex = 16
        '
        'FastLineCoachForce
        '
        Me.FastLineCoachForce.Color = System.Drawing.Color.White
        Me.FastLineCoachForce.Title = "Total Force"
        '
        'LineLeftForce
        '
        Me.LineLeftForce.Color = System.Drawing.Color.DeepSkyBlue
        Me.LineLeftForce.Title = "Left Force"
        '
        'LineRightForce
        '
        Me.LineRightForce.Color = System.Drawing.Color.Orange
        Me.LineRightForce.Title = "Right Force"
        '
        'TChartSymmetry
        '
        Me.TChartSymmetry.BackColor = System.Drawing.Color.Black
        Me.TChartSymmetry.ForeColor = System.Drawing.Color.White
        Me.TChartSymmetry.Location = New System.Drawing.Point(10, 432)
        Me.TChartSymmetry.Name = "TChartSymmetry"
        Me.TChartSymmetry.Series.Add(Me.LineSymmetry)
        Me.TChartSymmetry.Size = New System.Drawing.Size(270, 308)
        Me.TChartSymmetry.TabIndex = 17
        '
        'LineSymmetry
        '
        Me.LineSymmetry.Color = System.Drawing.Color.Lime
        Me.LineSymmetry.Title = "Symmetry"
        '
        'Line2
        '
        Me.Line2.Title = "Line2"
        '
        'Line3
        '
        Me.Line3.Title = "Line3"
        '
        'BMSCoach
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(1184, 761)
        Me.Controls.Add(Me.TChartSymmetry)
        Me.Controls.Add(Me.TChartForceGraph)
        Me.Controls.Add(Me.TChartFeedback)
        Me.Controls.Add(Me.LabelForceTimeGraph)
        Me.Controls.Add(Me.LabelSymmetryGraph)
        Me.Controls.Add(Me.PanelVariables)
        Me.Controls.Add(Me.LabelBMSLogo)
        Me.Controls.Add(Me.PictureBoxLogo)
        Me.Controls.Add(Me.LabelStatus)
        Me.Controls.Add(Me.PanelSubject)
        Me.Controls.Add(Me.ButtonReset)
        Me.Controls.Add(Me.LabelRatio)
        Me.Controls.Add(Me.LabelTitlePercTarget)
        Me.Controls.Add(Me.LabelValue)
        Me.Controls.Add(Me.LabelTitleValue)
        Me.Controls.Add(Me.LabelCount)
        Me.Controls.Add(Me.LabelRepCount)
        Me.Controls.Add(Me.PanelFeedbackSettings)
        Me.ForeColor = System.Drawing.Color.White
        Me.MinimumSize = New System.Drawing.Size(900, 600)
        Me.Name = "BMSCoach"
        Me.Text = "Coaching Dashboard"
        Me.PanelFeedbackSettings.ResumeLayout(False)
        Me.PanelFeedbackSettings.PerformLayout()
        Me.PanelSubject.ResumeLayout(False)
        Me.PanelSubject.PerformLayout()
        CType(Me.PictureBoxSubject, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelVariables.ResumeLayout(False)
        CType(Me.DataGridMeasures, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
