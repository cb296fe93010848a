<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BrakeControl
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
        Me.LabelBrakeStatus = New System.Windows.Forms.Label()
        Me.LabelBrakePercentage = New System.Windows.Forms.Label()
        Me.NumericUpDownBrakePercentage = New System.Windows.Forms.NumericUpDown()
        Me.CheckBoxBrakeAboveZero = New System.Windows.Forms.CheckBox()
        Me.ButtonSetBrake = New System.Windows.Forms.Button()
        CType(Me.NumericUpDownBrakePercentage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelBrakeStatus
        '
        Me.LabelBrakeStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelBrakeStatus.ForeColor = System.Drawing.Color.Red
        Me.LabelBrakeStatus.Location = New System.Drawing.Point(12, 9)
        Me.LabelBrakeStatus.Name = "LabelBrakeStatus"
        Me.LabelBrakeStatus.Size = New System.Drawing.Size(160, 20)
        Me.LabelBrakeStatus.TabIndex = 0
        Me.LabelBrakeStatus.Text = "Brake OFF"
        '
        'LabelBrakePercentage
        '
        Me.LabelBrakePercentage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelBrakePercentage.Location = New System.Drawing.Point(12, 38)
        Me.LabelBrakePercentage.Name = "LabelBrakePercentage"
        Me.LabelBrakePercentage.Size = New System.Drawing.Size(90, 20)
        Me.LabelBrakePercentage.TabIndex = 1
        Me.LabelBrakePercentage.Text = "Brake level (%)"
        '
        'NumericUpDownBrakePercentage
        '
        Me.NumericUpDownBrakePercentage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDownBrakePercentage.Location = New System.Drawing.Point(108, 36)
        Me.NumericUpDownBrakePercentage.Name = "NumericUpDownBrakePercentage"
        Me.NumericUpDownBrakePercentage.Size = New System.Drawing.Size(64, 20)
        Me.NumericUpDownBrakePercentage.TabIndex = 2
        '
        'CheckBoxBrakeAboveZero
        '
        Me.CheckBoxBrakeAboveZero.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBoxBrakeAboveZero.Location = New System.Drawing.Point(12, 64)
        Me.CheckBoxBrakeAboveZero.Name = "CheckBoxBrakeAboveZero"
        Me.CheckBoxBrakeAboveZero.Size = New System.Drawing.Size(160, 20)
        Me.CheckBoxBrakeAboveZero.TabIndex = 3
        Me.CheckBoxBrakeAboveZero.Text = "Brake above zero"
        Me.CheckBoxBrakeAboveZero.UseVisualStyleBackColor = True
        '
        'ButtonSetBrake
        '
        Me.ButtonSetBrake.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSetBrake.Location = New System.Drawing.Point(12, 90)
        Me.ButtonSetBrake.Name = "ButtonSetBrake"
        Me.ButtonSetBrake.Size = New System.Drawing.Size(160, 26)
        Me.ButtonSetBrake.TabIndex = 4
        Me.ButtonSetBrake.Text = "Set Brake"
        Me.ButtonSetBrake.UseVisualStyleBackColor = True
        '
        'BrakeControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(184, 126)
        Me.Controls.Add(Me.ButtonSetBrake)
        Me.Controls.Add(Me.CheckBoxBrakeAboveZero)
        Me.Controls.Add(Me.NumericUpDownBrakePercentage)
        Me.Controls.Add(Me.LabelBrakePercentage)
        Me.Controls.Add(Me.LabelBrakeStatus)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BrakeControl"
        Me.Text = "Brake Control"
        CType(Me.NumericUpDownBrakePercentage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LabelBrakeStatus As Label
    Friend WithEvents LabelBrakePercentage As Label
    Friend WithEvents NumericUpDownBrakePercentage As NumericUpDown
    Friend WithEvents CheckBoxBrakeAboveZero As CheckBox
    Friend WithEvents ButtonSetBrake As Button
End Class
