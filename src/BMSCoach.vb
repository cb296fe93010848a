' Holds the controls of a Windows Forms coaching window: panels, labels, text boxes, a feedback
' list box, a measures grid with name, value and units columns, and three TeeChart charts whose
' line and bar series are kept as fields. The constructor builds the controls, and Dispose frees
' the component container before the base form disposes itself.
Imports System.Data.OleDb
Imports System.Media
Imports Steema.TeeChart.Drawing
Imports Steema.TeeChart.Styles
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class BMSCoach
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses receive events from whichever control is
    ''' assigned to each field.
    ''' </summary>
    Friend WithEvents PanelFeedbackSettings As Panel
    Friend WithEvents LabelTitlePercTarget As Label
    Friend WithEvents LabelRatio As Label
    Friend WithEvents LabelTitleValue As Label
    Friend WithEvents LabelTitleTarget As Label
    Friend WithEvents LabelRepCount As Label
    Friend WithEvents LabelCount As Label
    Friend WithEvents LabelValue As Label
    Friend WithEvents TextBoxTarget As TextBox
    Friend WithEvents ListBoxFeedback As ListBox
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents CheckBoxAudioFeedback As CheckBox
    Friend WithEvents PanelSubject As Panel
    Friend WithEvents LabelFirstName As Label
    Friend WithEvents TChartForceGraph As Steema.TeeChart.TChart
    Friend WithEvents PictureBoxSubject As PictureBox
    Friend WithEvents LabelID As Label
    Friend WithEvents LabelLastName As Label
    Friend WithEvents TextBoxSearch As TextBox
    Friend WithEvents LabelStatus As Label
    Friend WithEvents Line2 As Steema.TeeChart.Styles.Line
    Friend WithEvents Line3 As Steema.TeeChart.Styles.Line
    Friend WithEvents TChartSymmetry As Steema.TeeChart.TChart
    Friend WithEvents FastLineCoachForce As Steema.TeeChart.Styles.Line
    Friend WithEvents LineSymmetry As Steema.TeeChart.Styles.Line
    Friend WithEvents LineLeftForce As Steema.TeeChart.Styles.Line
    Friend WithEvents LineRightForce As Steema.TeeChart.Styles.Line
    Friend WithEvents PanelVariables As Panel
    Friend WithEvents PictureBoxLogo As PictureBox
    Friend WithEvents ButtonReset As Button
    Friend WithEvents DataGridMeasures As DataGridView
    Friend WithEvents VarName As DataGridViewTextBoxColumn
    Friend WithEvents Value As DataGridViewTextBoxColumn
    Friend WithEvents units As DataGridViewTextBoxColumn
    Friend WithEvents LabelSymmetryGraph As Label
    Friend WithEvents LabelForceTimeGraph As Label
    Friend WithEvents LabelBMSLogo As Label
    Friend WithEvents TChartFeedback As Steema.TeeChart.TChart
    Friend WithEvents Bar1 As Steema.TeeChart.Styles.Bar
    Friend WithEvents LineTarget As Steema.TeeChart.Styles.Line

    ''' <summary>
    ''' Per-instance state that starts at False and 0, since an Integer without an initializer
    ''' defaults to 0.
    ''' </summary>
    Dim NewGraph As Boolean = False
    Dim bars As Integer = 0
    Dim lastrep As Integer

    ''' <summary>
    ''' InitializeComponent must run first, because the WithEvents fields stay Nothing until it
    ''' assigns them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the container throws.
        Try
            ' The container is disposed only on an explicit Dispose call, not from a finalizer,
            ' and only when it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
