' Stand-in for the framework chart (System.Windows.Forms.DataVisualization.Charting), which Mono
' does not implement. It holds only the members that Form1 uses and paints each series of the
' bound DataTable as a line with markers, with the axes, their titles and the major grid.
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum AxisArrowStyle
        None
        Triangle
    End Enum

    Public Enum SeriesChartType
        Line
    End Enum

    Public Enum MarkerStyle
        None
        Square
    End Enum

    Public Class ChartNamedElement
        Public Property Name As String
    End Class

    Public Class ChartNamedElementCollection(Of T As {ChartNamedElement, New})
        Inherits System.Collections.ObjectModel.Collection(Of T)

        Public Overloads Function Add(name As String) As T
            Dim element As New T With {.Name = name}
            Add(element)
            Return element
        End Function

        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                For Each element As T In Me
                    If element.Name = name Then Return element
                Next
                Throw New ArgumentException("Chart element '" & name & "' not found.")
            End Get
        End Property
    End Class

    Public Class Grid
        Public Property Enabled As Boolean = True
    End Class

    Public Class Axis
        Public Property ArrowStyle As AxisArrowStyle
        Public Property Title As String = ""
        Public Property MajorGrid As New Grid
        Public Property MinorGrid As New Grid With {.Enabled = False}
    End Class

    Public Class ChartArea
        Inherits ChartNamedElement
        Public Property AxisX As New Axis
        Public Property AxisY As New Axis
    End Class

    Public Class Legend
        Inherits ChartNamedElement
    End Class

    Public Class Title
        Inherits ChartNamedElement
    End Class

    Public Class Series
        Inherits ChartNamedElement
        Public Property ChartArea As String
        Public Property Legend As String
        Public Property IsXValueIndexed As Boolean
        Public Property XValueMember As String
        Public Property YValueMembers As String
        Public Property ChartType As SeriesChartType
        Public Property MarkerStyle As MarkerStyle
        Public Property MarkerSize As Integer = 5
    End Class

    Friend Structure PointD
        Public X As Double
        Public Y As Double
    End Structure

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Public Property BorderlineColor As Color
        Public Property ChartAreas As New ChartNamedElementCollection(Of ChartArea)
        Public Property Legends As New ChartNamedElementCollection(Of Legend)
        Public Property Series As New ChartNamedElementCollection(Of Series)
        Public Property Titles As New ChartNamedElementCollection(Of Title)

        Private m_DataSource As Object

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
        End Sub

        Public Property DataSource As Object
            Get
                Return m_DataSource
            End Get
            Set(value As Object)
                m_DataSource = value
                Invalidate()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>
        ''' Rounds range / 5 to 1, 2 or 5 times a power of ten, the spacing of the major grid.
        ''' </summary>
        Private Shared Function GridStep(range As Double) As Double
            Dim roh As Double = range / 5
            Dim basis As Double = Math.Pow(10, Math.Floor(Math.Log10(roh)))
            For Each faktor As Double In {1.0, 2.0, 5.0}
                If faktor * basis >= roh Then Return faktor * basis
            Next
            Return 10 * basis
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim tabelle As DataTable = TryCast(m_DataSource, DataTable)
            ' Only ChartAreas(0) is drawn, and every series goes into it whatever its ChartArea
            ' and Legend name; legends and titles are never painted, unlike the library chart,
            ' which places each series in its named area and renders its legends and titles.
            If tabelle Is Nothing OrElse tabelle.Rows.Count = 0 OrElse ChartAreas.Count = 0 Then Return

            Dim g As Graphics = e.Graphics
            Dim area As ChartArea = ChartAreas(0)
            Dim plot As New Rectangle(60, 20, Width - 90, Height - 70)
            If plot.Width < 10 Or plot.Height < 10 Then Return

            ' The points of every series, read once; x is the point index where IsXValueIndexed is set.
            Dim werte As New List(Of List(Of PointD))
            Dim xMin As Double = Double.MaxValue, xMax As Double = Double.MinValue
            Dim yMin As Double = Double.MaxValue, yMax As Double = Double.MinValue
            For Each s As Series In Series
                Dim punkte As New List(Of PointD)
                For i As Integer = 0 To tabelle.Rows.Count - 1
                    ' YValueMembers is read here as one column name, whereas the library chart
                    ' takes a comma-separated list of columns.
                    Dim p As New PointD With {
                        .X = If(s.IsXValueIndexed, i, Convert.ToDouble(tabelle.Rows(i)(s.XValueMember))),
                        .Y = Convert.ToDouble(tabelle.Rows(i)(s.YValueMembers))}
                    If Double.IsNaN(p.Y) Or Double.IsInfinity(p.Y) Then Continue For
                    punkte.Add(p)
                    xMin = Math.Min(xMin, p.X) : xMax = Math.Max(xMax, p.X)
                    yMin = Math.Min(yMin, p.Y) : yMax = Math.Max(yMax, p.Y)
                Next
                werte.Add(punkte)
            Next
            If xMin > xMax Then Return
            If xMax = xMin Then xMax = xMin + 1
            If yMax = yMin Then yMin -= 1 : yMax += 1

            Dim dy As Double = GridStep(yMax - yMin)
            yMin = Math.Floor(yMin / dy) * dy
            yMax = Math.Ceiling(yMax / dy) * dy
            Dim dx As Double = GridStep(xMax - xMin)

            Dim px = Function(x As Double) CSng(plot.Left + (x - xMin) / (xMax - xMin) * plot.Width)
            Dim py = Function(y As Double) CSng(plot.Bottom - (y - yMin) / (yMax - yMin) * plot.Height)

            ' Major grid with the value labels.
            Dim schrift As Font = Font
            Dim v As Double = yMin
            Do While v <= yMax + dy / 2
                If area.AxisY.MajorGrid.Enabled Then g.DrawLine(Pens.LightGray, plot.Left, py(v), plot.Right, py(v))
                Dim text As String = Math.Round(v, 10).ToString
                g.DrawString(text, schrift, Brushes.Black, plot.Left - g.MeasureString(text, schrift).Width - 3, py(v) - schrift.Height / 2.0F)
                v += dy
            Loop
            v = Math.Ceiling(xMin / dx) * dx
            Do While v <= xMax + dx / 2
                If area.AxisX.MajorGrid.Enabled Then g.DrawLine(Pens.LightGray, px(v), plot.Top, px(v), plot.Bottom)
                Dim text As String = Math.Round(v, 10).ToString
                If Series.Count > 0 AndAlso Series(0).IsXValueIndexed AndAlso v < tabelle.Rows.Count Then
                    text = tabelle.Rows(CInt(v))(Series(0).XValueMember).ToString
                End If
                g.DrawString(text, schrift, Brushes.Black, px(v) - g.MeasureString(text, schrift).Width / 2, plot.Bottom + 3)
                v += dx
            Loop

            ' Axes along the left and bottom edge of the plot, with their arrows and titles.
            g.DrawLine(Pens.Black, plot.Left, plot.Bottom, plot.Right + 10, plot.Bottom)
            g.DrawLine(Pens.Black, plot.Left, plot.Bottom, plot.Left, plot.Top - 10)
            If area.AxisX.ArrowStyle = AxisArrowStyle.Triangle Then
                g.FillPolygon(Brushes.Black, {New PointF(plot.Right + 10, plot.Bottom - 4), New PointF(plot.Right + 18, plot.Bottom), New PointF(plot.Right + 10, plot.Bottom + 4)})
            End If
            If area.AxisY.ArrowStyle = AxisArrowStyle.Triangle Then
                g.FillPolygon(Brushes.Black, {New PointF(plot.Left - 4, plot.Top - 10), New PointF(plot.Left, plot.Top - 18), New PointF(plot.Left + 4, plot.Top - 10)})
            End If
            g.DrawString(area.AxisX.Title, schrift, Brushes.Black, plot.Left + plot.Width / 2.0F, plot.Bottom + schrift.Height + 8)
            g.DrawString(area.AxisY.Title, schrift, Brushes.Black, 2, 2)

            ' Each series as a line through its points, with a square marker on each.
            For n As Integer = 0 To Series.Count - 1
                Dim s As Series = Series(n)
                ' ChartType is ignored and every series gets the same steel-blue pen, where the
                ' library chart honours the chart type and gives each series its own palette
                ' colour.
                Dim punkte As List(Of PointF) = werte(n).Select(Function(p) New PointF(px(p.X), py(p.Y))).ToList
                If punkte.Count > 1 Then g.DrawLines(Pens.SteelBlue, punkte.ToArray)
                If s.MarkerStyle = MarkerStyle.Square Then
                    For Each p As PointF In punkte
                        g.FillRectangle(Brushes.SteelBlue, p.X - s.MarkerSize / 2.0F, p.Y - s.MarkerSize / 2.0F, s.MarkerSize, s.MarkerSize)
                    Next
                End If
            Next
        End Sub

    End Class

End Namespace
