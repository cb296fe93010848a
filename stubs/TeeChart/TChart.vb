' Stand-in for the Steema TeeChart WinForms chart control (Steema.TeeChart.TChart and the parts of it the program
' uses): a Control that draws its visible series against a left and a bottom axis, copies itself to the clipboard
' as an image and prints through a print preview.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Steema.TeeChart.Styles

Namespace Steema.TeeChart.Drawing
    Public Enum BufferStyle
        None
        DoubleBuffer
    End Enum
End Namespace

Namespace Steema.TeeChart

    Public Class TChart
        Inherits Control

        Public ReadOnly Property Axes As Axes
        Public ReadOnly Property Series As SeriesCollection
        Public ReadOnly Property Graphics3D As Graphics3D
        Public ReadOnly Property Export As Export
        Public ReadOnly Property Printer As Printer

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.StandardClick Or ControlStyles.StandardDoubleClick, True)
            Axes = New Axes(Me)
            Series = New SeriesCollection(Me)
            Graphics3D = New Graphics3D(Me)
            Export = New Export(Me)
            Printer = New Printer(Me)
            BackColor = Color.White
        End Sub

        Friend Sub SetDoubleBuffered(value As Boolean)
            DoubleBuffered = value
        End Sub

        ''' <summary>The area inside the axes when the chart is drawn into bounds.</summary>
        Friend Shared Function PlotRect(bounds As Rectangle) As Rectangle
            Return New Rectangle(bounds.X + 64, bounds.Y + 12, Math.Max(1, bounds.Width - 64 - 20), Math.Max(1, bounds.Height - 12 - 48))
        End Function

        ' Zoom as the chart does it: a left-button drag to the right shows that stretch of the bottom axis,
        ' a drag to the left goes back to the whole data.
        Private dragStart As Integer = -1

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If e.Button = MouseButtons.Left Then dragStart = e.X
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If e.Button = MouseButtons.Left AndAlso dragStart >= 0 Then
                If e.X > dragStart + 5 Then
                    Dim low = Axes.Bottom.CalcPosPoint(dragStart), high = Axes.Bottom.CalcPosPoint(e.X)
                    Axes.Bottom.Minimum = low : Axes.Bottom.Maximum = high
                ElseIf e.X < dragStart - 5 Then
                    Axes.Bottom.Automatic = True
                End If
                dragStart = -1
            End If
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Render(e.Graphics, ClientRectangle)
        End Sub

        ''' <summary>The chart drawn into a new bitmap of w × h pixels.</summary>
        Friend Function RenderBitmap(w As Integer, h As Integer) As Bitmap
            Dim bmp As New Bitmap(w, h)
            Using g = Graphics.FromImage(bmp)
                Render(g, New Rectangle(0, 0, w, h))
            End Using
            Return bmp
        End Function

        ''' <summary>Draws the whole chart into bounds of g (screen, export image or printed page).</summary>
        Friend Sub Render(g As Graphics, bounds As Rectangle)
            Dim plot = PlotRect(bounds)
            Dim xAxis = Axes.Bottom, yAxis = Axes.Left
            Dim xr = xAxis.Range(), yr = yAxis.Range(), x0 = xr(0), x1 = xr(1), y0 = yr(0), y1 = yr(1)
            ' value -> pixel; far-off values are held near the plot, NaN stays NaN and is not drawn
            Dim px = Function(v As Double) CSng(Math.Max(-100000.0, Math.Min(100000.0, plot.Left + (v - x0) / (x1 - x0) * plot.Width)))
            Dim py = Function(v As Double) CSng(Math.Max(-100000.0, Math.Min(100000.0, plot.Bottom - (v - y0) / (y1 - y0) * plot.Height)))
            Using back As New SolidBrush(BackColor)
                g.FillRectangle(back, bounds)
            End Using
            ' grid, ticks and their labels
            Using gridPen As New Pen(Color.Gainsboro), textBrush As New SolidBrush(ForeColor)
                For Each v In Ticks(x0, x1, plot.Width)
                    g.DrawLine(gridPen, px(v), plot.Top, px(v), plot.Bottom)
                    Dim s = v.ToString("G6"), w = g.MeasureString(s, Font).Width
                    g.DrawString(s, Font, textBrush, px(v) - w / 2, plot.Bottom + 4)
                Next
                For Each v In Ticks(y0, y1, plot.Height)
                    g.DrawLine(gridPen, plot.Left, py(v), plot.Right, py(v))
                    Dim s = v.ToString("G6"), sz = g.MeasureString(s, Font)
                    g.DrawString(s, Font, textBrush, plot.Left - 4 - sz.Width, py(v) - sz.Height / 2)
                Next
            End Using
            ' series, clipped to the plot area
            Dim saved = g.Clip
            g.SetClip(plot)
            For i = 0 To Series.Count - 1
                Dim s = Series(i)
                If Not s.Visible OrElse s.Count = 0 Then Continue For
                Dim xs = s.XValues, ys = s.YValues
                If TypeOf s Is Bar Then
                    Dim half = Math.Max(2.0F, 0.35F * BarSpacing(s) * plot.Width / CSng(x1 - x0))
                    Dim base = py(Math.Max(y0, Math.Min(y1, 0)))
                    For j = 0 To s.Count - 1
                        Dim top = py(ys(j))
                        If Single.IsNaN(top + px(xs(j))) Then Continue For
                        Dim r = RectangleF.FromLTRB(px(xs(j)) - half, Math.Min(top, base), px(xs(j)) + half, Math.Max(top, base))
                        Using b As New SolidBrush(s.PointColor(j))
                            g.FillRectangle(b, r)
                        End Using
                        g.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height)
                    Next
                ElseIf TypeOf s Is Area Then
                    For j = 1 To s.Count - 1
                        If Single.IsNaN(px(xs(j - 1)) + py(ys(j - 1)) + px(xs(j)) + py(ys(j))) Then Continue For
                        Dim pts = {New PointF(px(xs(j - 1)), plot.Bottom), New PointF(px(xs(j - 1)), py(ys(j - 1))),
                                   New PointF(px(xs(j)), py(ys(j))), New PointF(px(xs(j)), plot.Bottom)}
                        Using b As New SolidBrush(s.PointColor(j))
                            g.FillPolygon(b, pts)
                        End Using
                    Next
                Else ' Line, FastLine: each segment in the colour of its end point
                    For j = 1 To s.Count - 1
                        If Single.IsNaN(px(xs(j - 1)) + py(ys(j - 1)) + px(xs(j)) + py(ys(j))) Then Continue For
                        Using p As New Pen(s.PointColor(j), 1.5F)
                            g.DrawLine(p, px(xs(j - 1)), py(ys(j - 1)), px(xs(j)), py(ys(j)))
                        End Using
                    Next
                End If
            Next
            g.Clip = saved
            g.DrawRectangle(Pens.Black, plot)
            ' axis titles: bottom centred below the labels, left turned to read upwards
            DrawTitle(g, xAxis.Title, New PointF(plot.Left + plot.Width / 2.0F, bounds.Bottom - 4), False)
            DrawTitle(g, yAxis.Title, New PointF(bounds.X + 4, plot.Top + plot.Height / 2.0F), True)
        End Sub

        Private Sub DrawTitle(g As Graphics, t As AxisTitle, at As PointF, vertical As Boolean)
            If String.IsNullOrEmpty(t.Text) Then Return
            Using f As New Font(Font.FontFamily, t.Font.Size), b As New SolidBrush(t.Font.Color)
                Dim sz = g.MeasureString(t.Text, f)
                Dim state = g.Save()
                g.TranslateTransform(at.X, at.Y)
                If vertical Then g.RotateTransform(-90)
                g.DrawString(t.Text, f, b, -sz.Width / 2, If(vertical, 0, -sz.Height))
                g.Restore(state)
            End Using
        End Sub

        ''' <summary>Round tick values (1, 2 or 5 × 10^n apart) about every 60 pixels.</summary>
        Private Shared Function Ticks(min As Double, max As Double, pixels As Integer) As List(Of Double)
            Dim result As New List(Of Double)
            Dim raw = (max - min) / Math.Max(1, pixels \ 60)
            If Not raw > 0 OrElse Double.IsInfinity(raw) Then Return result
            Dim mag = Math.Pow(10, Math.Floor(Math.Log10(raw)))
            Dim [step] = If(raw / mag < 1.5, 1, If(raw / mag < 3.5, 2, If(raw / mag < 7.5, 5, 10))) * mag
            For k = Math.Ceiling(min / [step]) To Math.Floor(max / [step])
                result.Add(If(Math.Abs(k * [step]) < [step] / 1000000.0, 0, k * [step]))
            Next
            Return result
        End Function

        ''' <summary>Smallest distance between the X values of a bar series (1 for a single bar).</summary>
        Friend Shared Function BarSpacing(s As Series) As Double
            Dim d = Double.MaxValue
            For j = 1 To s.Count - 1
                Dim gap = Math.Abs(s.XValues(j) - s.XValues(j - 1))
                If gap > 0 Then d = Math.Min(d, gap)
            Next
            Return If(d = Double.MaxValue, 1, d)
        End Function
    End Class

    Public Class SeriesCollection
        Private ReadOnly chart As TChart
        Private ReadOnly list As New List(Of Series)

        Friend Sub New(chart As TChart)
            Me.chart = chart
        End Sub

        Private Shared ReadOnly Palette As Color() = {Color.Red, Color.Green, Color.Blue, Color.Orange, Color.Fuchsia,
            Color.Teal, Color.Navy, Color.Maroon, Color.Gray, Color.Olive}

        Public Sub Add(s As Series)
            If s.Color.IsEmpty Then s.Color = Palette(list.Count Mod Palette.Length)
            s.Chart = chart
            list.Add(s)
            chart.Invalidate()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(i As Integer) As Series
            Get
                Return list(i)
            End Get
        End Property
    End Class

    Public Class Axes
        Public ReadOnly Property Left As Axis
        Public ReadOnly Property Bottom As Axis

        Friend Sub New(chart As TChart)
            Left = New Axis(chart, False)
            Bottom = New Axis(chart, True)
        End Sub
    End Class

    Public Class Axis
        Private ReadOnly chart As TChart
        Private ReadOnly horizontal As Boolean
        Private min, max As Double
        Private autoMin As Boolean = True, autoMax As Boolean = True

        Public ReadOnly Property Title As New AxisTitle()

        Friend Sub New(chart As TChart, horizontal As Boolean)
            Me.chart = chart
            Me.horizontal = horizontal
        End Sub

        ''' <summary>The set value, or while automatic the low end of the visible data.</summary>
        Public Property Minimum As Double
            Get
                Return If(autoMin, Range()(0), min)
            End Get
            Set(value As Double)
                min = value : autoMin = False
                chart.Invalidate()
            End Set
        End Property

        Public Property Maximum As Double
            Get
                Return If(autoMax, Range()(1), max)
            End Get
            Set(value As Double)
                max = value : autoMax = False
                chart.Invalidate()
            End Set
        End Property

        Public Property Automatic As Boolean
            Get
                Return autoMin AndAlso autoMax
            End Get
            Set(value As Boolean)
                If Not value Then min = Minimum : max = Maximum
                autoMin = value : autoMax = value
                chart.Invalidate()
            End Set
        End Property

        ''' <summary>Pixel on the chart (X for the bottom axis, Y for the left) → axis value.</summary>
        Public Function CalcPosPoint(pixel As Integer) As Double
            Dim plot = TChart.PlotRect(chart.ClientRectangle), r = Range()
            If horizontal Then Return r(0) + (pixel - plot.Left) / plot.Width * (r(1) - r(0))
            Return r(0) + (plot.Bottom - pixel) / plot.Height * (r(1) - r(0))
        End Function

        ' {low, high} as drawn: the set ends, else those of the visible data (bars and areas include 0 on the
        ' value axis, bars get half a gap at each end); an empty or reversed range is widened so it can be drawn.
        Friend Function Range() As Double()
            Dim lo = Double.MaxValue, hi = Double.MinValue
            For i = 0 To chart.Series.Count - 1
                Dim s = chart.Series(i)
                If Not s.Visible OrElse s.Count = 0 Then Continue For
                Dim values = If(horizontal, s.XValues, s.YValues)
                Dim pad = If(horizontal AndAlso TypeOf s Is Bar, TChart.BarSpacing(s) / 2, 0)
                For j = 0 To s.Count - 1
                    If Double.IsNaN(values(j)) OrElse Double.IsInfinity(values(j)) Then Continue For
                    lo = Math.Min(lo, values(j) - pad) : hi = Math.Max(hi, values(j) + pad)
                Next
                If Not horizontal AndAlso (TypeOf s Is Bar OrElse TypeOf s Is Area) Then lo = Math.Min(lo, 0) : hi = Math.Max(hi, 0)
            Next
            If lo > hi Then lo = 0 : hi = 1
            If Not autoMin Then lo = min
            If Not autoMax Then hi = max
            If hi <= lo Then hi = lo + 1
            Return {lo, hi}
        End Function
    End Class

    Public Class AxisTitle
        Public Property Text As String = ""
        Public ReadOnly Property Shape As New TitleShape()
        Public ReadOnly Property Font As New TitleFont()
    End Class

    ''' <summary>The frame behind an axis title; transparent by default, as in TeeChart, so its colour is kept only.</summary>
    Public Class TitleShape
        Public Property Color As Color = Color.White
    End Class

    Public Class TitleFont
        Public Property Size As Integer = 8
        Public Property Color As Color = Color.Black
    End Class

    Public Class Graphics3D
        Private ReadOnly chart As TChart
        Private style As Drawing.BufferStyle = Drawing.BufferStyle.DoubleBuffer

        Friend Sub New(chart As TChart)
            Me.chart = chart
        End Sub

        Public Property BufferStyle As Drawing.BufferStyle
            Get
                Return style
            End Get
            Set(value As Drawing.BufferStyle)
                style = value
                chart.SetDoubleBuffered(value <> Drawing.BufferStyle.None)
            End Set
        End Property
    End Class

    Public Class Export
        Public ReadOnly Property Image As ImageExport

        Friend Sub New(chart As TChart)
            Image = New ImageExport(chart)
        End Sub
    End Class

    Public Class ImageExport
        Public ReadOnly Property PNG As PNGFormat

        Friend Sub New(chart As TChart)
            PNG = New PNGFormat(chart)
        End Sub
    End Class

    Public Class PNGFormat
        Private ReadOnly chart As TChart

        Friend Sub New(chart As TChart)
            Me.chart = chart
        End Sub

        ''' <summary>Image size in pixels; 0 means the chart's size on screen.</summary>
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property GrayScale As Boolean

        ''' <summary>Renders the chart at Width × Height into a bitmap and puts it on the clipboard.</summary>
        Public Sub CopyToClipboard()
            Dim w = If(Width > 0, Width, Math.Max(1, chart.Width)), h = If(Height > 0, Height, Math.Max(1, chart.Height))
            ' Not disposed: Mono's clipboard keeps the image itself and reads it when it is pasted.
            Dim bmp = chart.RenderBitmap(w, h)
            If GrayScale Then
                Using g = Graphics.FromImage(bmp), attr As New ImageAttributes(), copy As New Bitmap(bmp)
                    Dim l = {0.299F, 0.587F, 0.114F}
                    attr.SetColorMatrix(New ColorMatrix({New Single() {l(0), l(0), l(0), 0, 0}, New Single() {l(1), l(1), l(1), 0, 0},
                        New Single() {l(2), l(2), l(2), 0, 0}, New Single() {0, 0, 0, 1, 0}, New Single() {0, 0, 0, 0, 1}}))
                    g.DrawImage(copy, New Rectangle(0, 0, w, h), 0, 0, w, h, GraphicsUnit.Pixel, attr)
                End Using
            End If
            Clipboard.SetImage(bmp)
        End Sub
    End Class

    Public Class Printer
        Private ReadOnly chart As TChart

        Friend Sub New(chart As TChart)
            Me.chart = chart
        End Sub

        ''' <summary>Print preview of one page holding the chart within the margins.</summary>
        Public Sub Preview()
            Using doc As New PrintDocument(), dlg As New PrintPreviewDialog()
                ' Drawn through a bitmap: Mono places text on a printer page at another scale than lines.
                AddHandler doc.PrintPage,
                    Sub(sender, e)
                        Using bmp = chart.RenderBitmap(e.MarginBounds.Width, e.MarginBounds.Height)
                            e.Graphics.DrawImage(bmp, e.MarginBounds)
                        End Using
                    End Sub
                dlg.Document = doc
                ' Mono's preview leaves its print button (the toolbar's first) unimplemented, and its own
                ' PrintController sends nothing to the printer.
                For Each bar In dlg.Controls.OfType(Of ToolBar)()
                    AddHandler bar.ButtonClick,
                        Sub(sender, e)
                            If e.Button IsNot bar.Buttons(0) Then Return
                            doc.PrintController = New StandardPrintController()
                            doc.Print()
                        End Sub
                Next
                dlg.ShowDialog()
            End Using
        End Sub
    End Class

End Namespace
