<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GraphActions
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
        Me.ButtonCopyGraphData = New System.Windows.Forms.Button()
        Me.ButtonCopyGraph = New System.Windows.Forms.Button()
        Me.ButtonPrintGraph = New System.Windows.Forms.Button()
        Me.TimerGraphActions = New System.Windows.Forms.Timer(Me.components)
        Me.ButtonCompare = New System.Windows.Forms.Button()
        Me.ButtonLeft10 = New System.Windows.Forms.Button()
        Me.ButtonRight10 = New System.Windows.Forms.Button()
        Me.ButtonLeft1 = New System.Windows.Forms.Button()
        Me.ButtonRight1 = New System.Windows.Forms.Button()
        Me.RadioButtonGraphTimeBase = New System.Windows.Forms.RadioButton()
        Me.RadioButtonGraphVelocityBase = New System.Windows.Forms.RadioButton()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.ButtonCropData = New System.Windows.Forms.Button()
        Me.ToolTipGraphActions = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'ButtonCopyGraphData
        '
        Me.ButtonCopyGraphData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCopyGraphData.Location = New System.Drawing.Point(12, 34)
        Me.ButtonCopyGraphData.Name = "ButtonCopyGraphData"
        Me.ButtonCopyGraphData.Size = New System.Drawing.Size(118, 26)
        Me.ButtonCopyGraphData.TabIndex = 0
        Me.ButtonCopyGraphData.Text = "Copy Data Displayed"
        Me.ToolTipGraphActions.SetToolTip(Me.ButtonCopyGraphData, "Copies all the data displayed to the clipboard.")
        Me.ButtonCopyGraphData.UseVisualStyleBackColor = True
        '
        'ButtonCopyGraph
        '
        Me.ButtonCopyGraph.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCopyGraph.Location = New System.Drawing.Point(12, 64)
        Me.ButtonCopyGraph.Name = "ButtonCopyGraph"
        Me.ButtonCopyGraph.Size = New System.Drawing.Size(118, 26)
        Me.ButtonCopyGraph.TabIndex = 1
        Me.ButtonCopyGraph.Text = "Copy Graph"
        Me.ToolTipGraphActions.SetToolTip(Me.ButtonCopyGraph, "Copies the current graph as an image to the clipboard.")
        Me.ButtonCopyGraph.UseVisualStyleBackColor = True
        '
        'ButtonPrintGraph
        '
        Me.ButtonPrintGraph.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonPrintGraph.Location = New System.Drawing.Point(12, 94)
        Me.ButtonPrintGraph.Name = "ButtonPrintGraph"
        Me.ButtonPrintGraph.Size = New System.Drawing.Size(118, 26)
        Me.ButtonPrintGraph.TabIndex = 2
        Me.ButtonPrintGraph.Text = "Print Graph"
        Me.ToolTipGraphActions.SetToolTip(Me.ButtonPrintGraph, "Prints the current graph.")
        Me.ButtonPrintGraph.UseVisualStyleBackColor = True
        '
        'TimerGraphActions
        '
        Me.TimerGraphActions.Interval = 1000
        '
        'ButtonCompare
        '
        Me.ButtonCompare.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCompare.Location = New System.Drawing.Point(12, 124)
        Me.ButtonCompare.Name = "ButtonCompare"
        Me.ButtonCompare.Size = New System.Drawing.Size(118, 26)
        Me.ButtonCompare.TabIndex = 3
        Me.ButtonCompare.Text = "Open Comparison"
        Me.ToolTipGraphActions.SetToolTip(Me.ButtonCompare, "Open a data file for comparison.")
        Me.ButtonCompare.UseVisualStyleBackColor = True
        '
        'ButtonLeft10
        '
        Me.ButtonLeft10.Location = New System.Drawing.Point(9, 154)
        Me.ButtonLeft10.Name = "ButtonLeft10"
        Me.ButtonLeft10.Size = New System.Drawing.Size(30, 22)
        Me.ButtonLeft10.TabIndex = 4
        Me.ButtonLeft10.Text = "<<"
        Me.ToolTipGraphActions.SetToolTip(Me.ButtonLeft10, "Shift comparison data back 10 sample.")
        Me.ButtonLeft10.UseVisualStyleBackColor = True
        '
        'ButtonRight10
        '
        Me.ButtonRight10.Location = New System.Drawing.Point(105, 154)
        Me.ButtonRight10.Name = "ButtonRight10"
        Me.ButtonRight10.Size = New System.Drawing.Size(30, 22)
        Me.ButtonRight10.TabIndex = 5
        Me.ButtonRight10.Text = ">>"
        Me.ToolTipGraphActions.SetToolTip(Me.ButtonRight10, "Shift comparison data forward 10 sample.")
        Me.ButtonRight10.UseVisualStyleBackColor = True
        '
        'ButtonLeft1
        '
        Me.ButtonLeft1.Location = New System.Drawing.Point(41, 154)
        Me.ButtonLeft1.Name = "ButtonLeft1"
        Me.ButtonLeft1.Size = New System.Drawing.Size(30, 22)
        Me.ButtonLeft1.TabIndex = 6
        Me.ButtonLeft1.Text = "<"
        Me.ToolTipGraphActions.SetToolTip(Me.ButtonLeft1, "Shift comparison data back 1 sample.")
        Me.ButtonLeft1.UseVisualStyleBackColor = True
        '
        'ButtonRight1
        '
        Me.ButtonRight1.Location = New System.Drawing.Point(73, 154)
        Me.ButtonRight1.Name = "ButtonRight1"
        Me.ButtonRight1.Size = New System.Drawing.Size(30, 22)
        Me.ButtonRight1.TabIndex = 7
        Me.ButtonRight1.Text = ">"
        Me.ToolTipGraphActions.SetToolTip(Me.ButtonRight1, "Shift comparison data forward 1 sample.")
        Me.ButtonRight1.UseVisualStyleBackColor = True
        '
        'RadioButtonGraphTimeBase
        '
        Me.RadioButtonGraphTimeBase.AutoSize = True
        Me.RadioButtonGraphTimeBase.Location = New System.Drawing.Point(6, 185)
        Me.RadioButtonGraphTimeBase.Name = "RadioButtonGraphTimeBase"
        Me.RadioButtonGraphTimeBase.Size = New System.Drawing.Size(67, 17)
        Me.RadioButtonGraphTimeBase.TabIndex = 8
        Me.RadioButtonGraphTimeBase.TabStop = True
        Me.RadioButtonGraphTimeBase.Text = "timebase"
        Me.ToolTipGraphActions.SetToolTip(Me.RadioButtonGraphTimeBase, "Make the bottom axis time.")
        Me.RadioButtonGraphTimeBase.UseVisualStyleBackColor = True
        '
        'RadioButtonGraphVelocityBase
        '
        Me.RadioButtonGraphVelocityBase.AutoSize = True
        Me.RadioButtonGraphVelocityBase.Location = New System.Drawing.Point(73, 185)
        Me.RadioButtonGraphVelocityBase.Name = "RadioButtonGraphVelocityBase"
        Me.RadioButtonGraphVelocityBase.Size = New System.Drawing.Size(74, 17)
        Me.RadioButtonGraphVelocityBase.TabIndex = 9
        Me.RadioButtonGraphVelocityBase.TabStop = True
        Me.RadioButtonGraphVelocityBase.Text = "velocbase"
        Me.ToolTipGraphActions.SetToolTip(Me.RadioButtonGraphVelocityBase, "Make the bottom axis velocity.")
        Me.RadioButtonGraphVelocityBase.UseVisualStyleBackColor = True
        '
        'ButtonCropData
        '
        Me.ButtonCropData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCropData.Location = New System.Drawing.Point(12, 4)
        Me.ButtonCropData.Name = "ButtonCropData"
        Me.ButtonCropData.Size = New System.Drawing.Size(118, 26)
        Me.ButtonCropData.TabIndex = 10
        Me.ButtonCropData.Text = "Crop Data"
        Me.ToolTipGraphActions.SetToolTip(Me.ButtonCropData, "Crop the data to what is displayed. ")
        Me.ButtonCropData.UseVisualStyleBackColor = True
        '
        'GraphActions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(150, 209)
        Me.Controls.Add(Me.ButtonCropData)
        Me.Controls.Add(Me.RadioButtonGraphVelocityBase)
        Me.Controls.Add(Me.RadioButtonGraphTimeBase)
        Me.Controls.Add(Me.ButtonRight1)
        Me.Controls.Add(Me.ButtonLeft1)
        Me.Controls.Add(Me.ButtonRight10)
        Me.Controls.Add(Me.ButtonLeft10)
        Me.Controls.Add(Me.ButtonCompare)
        Me.Controls.Add(Me.ButtonPrintGraph)
        Me.Controls.Add(Me.ButtonCopyGraph)
        Me.Controls.Add(Me.ButtonCopyGraphData)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GraphActions"
        Me.Text = "Graph Actions"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ButtonCopyGraphData As Button
    Friend WithEvents ButtonCopyGraph As Button
    Friend WithEvents ButtonPrintGraph As Button
    Friend WithEvents TimerGraphActions As Timer
    Friend WithEvents ButtonCompare As Button
    Friend WithEvents ButtonLeft10 As Button
    Friend WithEvents ButtonRight10 As Button
    Friend WithEvents ButtonLeft1 As Button
    Friend WithEvents ButtonRight1 As Button
    Friend WithEvents RadioButtonGraphTimeBase As RadioButton
    Friend WithEvents RadioButtonGraphVelocityBase As RadioButton
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ToolTipGraphActions As ToolTip
    Friend WithEvents ButtonCropData As Button
End Class
