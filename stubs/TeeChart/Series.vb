' Stand-in for Steema TeeChart's series classes (Steema.TeeChart.Styles): the points a chart draws.
Imports System.Collections.Generic
Imports System.Drawing

Namespace Steema.TeeChart.Styles

    Public Enum ValueListOrder
        None
        Ascending
        Descending
    End Enum

    Public Class ValueList
        Friend ReadOnly Values As New List(Of Double)

        Friend Sub New(order As ValueListOrder)
            Me.Order = order
        End Sub

        ''' <summary>How Add places new points of the series (by X values only).</summary>
        Public Property Order As ValueListOrder

        Public ReadOnly Property Count As Integer
            Get
                Return Values.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Double
            Get
                Return Values(index)
            End Get
        End Property
    End Class

    Public MustInherit Class Series
        Friend Chart As TChart
        Friend ReadOnly Colors As New List(Of Color)
        Private _visible As Boolean = True
        Private _color As Color = Color.Empty

        ''' <summary>X values are kept in ascending order unless Order is set to None, as in TeeChart.</summary>
        Public ReadOnly Property XValues As New ValueList(ValueListOrder.Ascending)
        Public ReadOnly Property YValues As New ValueList(ValueListOrder.None)
        Public Property Title As String = ""

        ''' <summary>
        ''' Returns nothing here; TeeChart's Add returns the index of the new point.
        ''' </summary>
        Public Sub Add(x As Double, y As Double)
            Add(x, y, Color.Empty)
        End Sub

        ''' <summary>A point drawn in its own colour (Color.Empty: the series colour).</summary>
        Public Sub Add(x As Double, y As Double, color As Color)
            Dim xs = XValues.Values, i = xs.Count
            Select Case XValues.Order
                Case ValueListOrder.Ascending
                    While i > 0 AndAlso xs(i - 1) > x : i -= 1 : End While
                Case ValueListOrder.Descending
                    While i > 0 AndAlso xs(i - 1) < x : i -= 1 : End While
            End Select
            xs.Insert(i, x)
            YValues.Values.Insert(i, y)
            Colors.Insert(i, color)
            Repaint()
        End Sub

        Public Sub Clear()
            XValues.Values.Clear()
            YValues.Values.Clear()
            Colors.Clear()
            Repaint()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return XValues.Count
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Repaint()
            End Set
        End Property

        Public Property Color As Color
            Get
                Return _color
            End Get
            Set(value As Color)
                _color = value
                Repaint()
            End Set
        End Property

        Friend Function PointColor(i As Integer) As Color
            Return If(Colors(i).IsEmpty, _color, Colors(i))
        End Function

        Private Sub Repaint()
            If Chart IsNot Nothing Then Chart.Invalidate()
        End Sub
    End Class

    Public Class Line
        Inherits Series
    End Class

    Public Class FastLine
        Inherits Series
    End Class

    Public Class Bar
        Inherits Series
    End Class

    Public Class Area
        Inherits Series
    End Class

End Namespace
