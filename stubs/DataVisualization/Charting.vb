' Stand-in for the chart control of System.Windows.Forms.DataVisualization (Mono's copy throws
' NotImplementedException when a chart is made). It holds only the members that the program calls,
' and draws columns, stacked columns, lines and bubbles with a legend and axis titles.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows.Forms

Namespace System.Windows.Forms.DataVisualization.Charting

    ''' <summary>
    ''' Draws a chart in a single OnPaint pass. Adding or clearing points or series invalidates the
    ''' owning Chart. Painting then derives the axis limits from the data: stacked columns are
    ''' summed at each X, and column charts get half a unit of padding on each side. Any axis
    ''' Minimum or Maximum that is not NaN overrides those limits, and the values are mapped onto a
    ''' plot rectangle with fixed margins. Each series takes its colour from a six-colour cycle by
    ''' its index, and the plot and the legend use the same colour.
    ''' </summary>
    Public Enum SeriesChartType
        Point
        Line
        Column
        StackedColumn
        Bubble
    End Enum

    Public Enum Docking
        Top
        Right
        Bottom
        Left
    End Enum

    Public Enum ChartValueType
        Auto
        [Double]
        Int64
        DateTime
    End Enum

    ''' <summary>One point: an X value, its Y values (a bubble's size is the second) and a label.</summary>
    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double()
        Public Property AxisLabel As String = ""
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)
        Friend Owner As Series

        ''' <summary>Adds a point at the next X position (1, 2, 3…).</summary>
        Public Overloads Function Add(ParamArray y() As Double) As DataPoint
            Dim pt As New DataPoint With {.XValue = Count + 1, .YValues = y}
            MyBase.Add(pt)
            Return pt
        End Function

        ''' <summary>Adds a point at X (a number or a date); returns its index.</summary>
        Public Function AddXY(ByVal x As Object, ParamArray y() As Object) As Integer
            Dim fX As Double = If(TypeOf x Is Date, CDate(x).ToOADate(), Convert.ToDouble(x))
            MyBase.Add(New DataPoint With {.XValue = fX, .YValues = y.Select(Function(v) Convert.ToDouble(v)).ToArray()})
            Return Count - 1
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As DataPoint)
            MyBase.InsertItem(index, item)
            Owner?.Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Owner?.Changed()
        End Sub
    End Class

    Public Class Series
        Public Property Name As String = ""
        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        Public Property ChartType As SeriesChartType = SeriesChartType.Column
        Public Property XValueType As ChartValueType = ChartValueType.Auto
        Public ReadOnly Property Points As New DataPointCollection
        Friend Chart As Chart

        Public Sub New()
            Points.Owner = Me
        End Sub

        Public Sub New(ByVal sName As String)
            Me.New()
            Name = sName
        End Sub

        Friend Sub Changed()
            Chart?.Invalidate()
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits Collection(Of Series)
        Friend Chart As Chart

        Public Overloads Function Add(ByVal sName As String) As Series
            Dim s As New Series(sName)
            Add(s)
            Return s
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As Series)
            item.Chart = Chart
            MyBase.InsertItem(index, item)
            Chart?.Invalidate()
        End Sub
    End Class

    Public Class Grid
        Public Property Enabled As Boolean = True
    End Class

    Public Class Axis
        Public Property Title As String = ""
        Public Property Minimum As Double = Double.NaN
        Public Property Maximum As Double = Double.NaN
        Public ReadOnly Property MajorGrid As New Grid
    End Class

    Public Class ChartArea
        Public Property Name As String = ""
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
    End Class

    Public Class Legend
        Public Property Name As String = ""
        Public Property Enabled As Boolean = True
        Public Property Docking As Docking = Docking.Right
    End Class

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Public ReadOnly Property Series As New SeriesCollection
        Public ReadOnly Property ChartAreas As New Collection(Of ChartArea)
        Public ReadOnly Property Legends As New Collection(Of Legend)

        Private Shared ReadOnly clrSeries() As Color = {Color.SteelBlue, Color.OrangeRed, Color.SeaGreen, Color.Goldenrod, Color.MediumPurple, Color.SaddleBrown}

        Public Sub New()
            Series.Chart = Me
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub

        ''' <summary>Returns the axes to their automatic (data-driven) limits.</summary>
        Public Sub ResetAutoValues()
            For Each area As ChartArea In ChartAreas
                For Each ax As Axis In {area.AxisX, area.AxisY}
                    ax.Minimum = Double.NaN
                    ax.Maximum = Double.NaN
                Next
            Next
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If ChartAreas.Count = 0 Then Return
            Dim g As Graphics = e.Graphics
            ' Only ChartAreas(0) is drawn, and every series with points goes into it whatever its
            ' ChartArea or Legend name says; the library's Chart lays out each chart area and puts
            ' each series in the area it names.
            Dim area As ChartArea = ChartAreas(0)
            Dim lstSeries As List(Of Series) = Series.Where(Function(s) s.Points.Count > 0).ToList()
            Dim rPlot As New Rectangle(60, 20, Math.Max(10, Width - 80), Math.Max(10, Height - 70))
            Dim leg As Legend = Legends.FirstOrDefault()
            If leg IsNot Nothing AndAlso leg.Enabled Then
                If leg.Docking = Docking.Top Then
                    rPlot.Y += 20 : rPlot.Height -= 20
                Else
                    ' Docking Left and Bottom take the same 120-pixel strip to the right of the
                    ' plot as Right in this stub; in the library a legend docked Left or Bottom is
                    ' placed on that side of the chart.
                    rPlot.Width = Math.Max(10, rPlot.Width - 120)
                End If
            End If

            ' Limits: stacked columns add up their Y values at each X.
            Dim bStacked As Boolean = lstSeries.Any(Function(s) s.ChartType = SeriesChartType.StackedColumn)
            Dim lstX As List(Of Double) = lstSeries.SelectMany(Function(s) s.Points.Select(Function(p) p.XValue)).Distinct().OrderBy(Function(x) x).ToList()
            Dim fYMax As Double = 0, fYMin As Double = 0
            For Each x As Double In lstX
                Dim fStack As Double = 0
                For Each s As Series In lstSeries
                    For Each p As DataPoint In s.Points.Where(Function(q) q.XValue = x)
                        If p.YValues.Length = 0 Then Continue For
                        If bStacked Then fStack += p.YValues(0) Else fYMax = Math.Max(fYMax, p.YValues(0))
                        fYMin = Math.Min(fYMin, p.YValues(0))
                    Next
                Next
                fYMax = Math.Max(fYMax, fStack)
            Next
            If Not Double.IsNaN(area.AxisY.Maximum) Then fYMax = area.AxisY.Maximum
            If Not Double.IsNaN(area.AxisY.Minimum) Then fYMin = area.AxisY.Minimum
            If fYMax <= fYMin Then fYMax = fYMin + 1
            Dim bColumns As Boolean = lstSeries.Any(Function(s) s.ChartType = SeriesChartType.Column OrElse s.ChartType = SeriesChartType.StackedColumn)
            Dim fXMin As Double = If(lstX.Count > 0, lstX.First(), 0), fXMax As Double = If(lstX.Count > 0, lstX.Last(), 1)
            If bColumns Then fXMin -= 0.5 : fXMax += 0.5
            If Not Double.IsNaN(area.AxisX.Minimum) Then fXMin = area.AxisX.Minimum
            If Not Double.IsNaN(area.AxisX.Maximum) Then fXMax = area.AxisX.Maximum
            If fXMax <= fXMin Then fXMax = fXMin + 1

            Dim fnX As Func(Of Double, Single) = Function(x) CSng(rPlot.Left + (x - fXMin) / (fXMax - fXMin) * rPlot.Width)
            Dim fnY As Func(Of Double, Single) = Function(y) CSng(rPlot.Bottom - (y - fYMin) / (fYMax - fYMin) * rPlot.Height)

            Using penAxis As New Pen(Color.Black), penGrid As New Pen(Color.Gainsboro)
                For i As Integer = 0 To 4
                    Dim fY As Double = fYMin + (fYMax - fYMin) * i / 4
                    If area.AxisY.MajorGrid.Enabled Then g.DrawLine(penGrid, rPlot.Left, fnY(fY), rPlot.Right, fnY(fY))
                    g.DrawString(fY.ToString("0.##"), Font, Brushes.Black, 2, fnY(fY) - 6)
                Next
                g.DrawLine(penAxis, rPlot.Left, rPlot.Top, rPlot.Left, rPlot.Bottom)
                g.DrawLine(penAxis, rPlot.Left, rPlot.Bottom, rPlot.Right, rPlot.Bottom)
            End Using

            Dim fColWidth As Single = CSng(rPlot.Width / Math.Max(1, fXMax - fXMin) * 0.8 / If(bStacked, 1, Math.Max(1, lstSeries.Count)))
            Dim dStackTop As New Dictionary(Of Double, Double)
            For iSer As Integer = 0 To lstSeries.Count - 1
                Dim s As Series = lstSeries(iSer)
                Using br As New SolidBrush(clrSeries(Series.IndexOf(s) Mod clrSeries.Length)), pen As New Pen(br.Color, 2)
                    Dim ptPrevious As PointF? = Nothing
                    For Each p As DataPoint In s.Points
                        If p.YValues.Length = 0 Then Continue For
                        Dim fY As Double = p.YValues(0)
                        Select Case s.ChartType
                            Case SeriesChartType.Column, SeriesChartType.StackedColumn
                                Dim fBase As Double = 0
                                If s.ChartType = SeriesChartType.StackedColumn Then dStackTop.TryGetValue(p.XValue, fBase) : dStackTop(p.XValue) = fBase + fY
                                Dim fLeft As Single = fnX(p.XValue) - If(bStacked, fColWidth / 2, fColWidth * lstSeries.Count / 2 - fColWidth * iSer)
                                Dim fTop As Single = fnY(fBase + fY)
                                g.FillRectangle(br, fLeft, fTop, fColWidth, Math.Max(0, fnY(fBase) - fTop))
                            Case SeriesChartType.Bubble
                                Dim fSize As Single = CSng(8 + 30 * If(p.YValues.Length > 1, Math.Min(1, Math.Abs(p.YValues(1))), 0.2))
                                g.FillEllipse(br, fnX(p.XValue) - fSize / 2, fnY(fY) - fSize / 2, fSize, fSize)
                            Case Else
                                Dim pt As New PointF(fnX(p.XValue), fnY(fY))
                                If s.ChartType = SeriesChartType.Line AndAlso ptPrevious.HasValue Then g.DrawLine(pen, ptPrevious.Value, pt)
                                If s.ChartType = SeriesChartType.Point Then g.FillEllipse(br, pt.X - 3, pt.Y - 3, 6, 6)
                                ptPrevious = pt
                        End Select
                        If p.AxisLabel <> "" Then g.DrawString(p.AxisLabel, Font, Brushes.Black, fnX(p.XValue) - 15, rPlot.Bottom + 2)
                    Next
                End Using
            Next
            If lstX.Count > 0 AndAlso Not lstSeries.Any(Function(s) s.Points.Any(Function(p) p.AxisLabel <> "")) Then
                Dim bDates As Boolean = lstSeries.Any(Function(s) s.XValueType = ChartValueType.DateTime)
                For Each x As Double In {fXMin, (fXMin + fXMax) / 2, fXMax}
                    g.DrawString(If(bDates, Date.FromOADate(x).ToShortDateString(), x.ToString("0.##")), Font, Brushes.Black, fnX(x) - 20, rPlot.Bottom + 2)
                Next
            End If
            g.DrawString(area.AxisX.Title, Font, Brushes.Black, rPlot.Left + rPlot.Width \ 2 - 40, rPlot.Bottom + 20)
            g.DrawString(area.AxisY.Title, Font, Brushes.Black, rPlot.Left, 2)

            If leg IsNot Nothing AndAlso leg.Enabled Then
                Dim fLegX As Single = If(leg.Docking = Docking.Top, rPlot.Left, rPlot.Right + 10)
                Dim fLegY As Single = If(leg.Docking = Docking.Top, rPlot.Top - 20, rPlot.Top)
                For Each s As Series In Series
                    Using br As New SolidBrush(clrSeries(Series.IndexOf(s) Mod clrSeries.Length))
                        g.FillRectangle(br, fLegX, fLegY + 3, 10, 10)
                    End Using
                    g.DrawString(s.Name, Font, Brushes.Black, fLegX + 14, fLegY)
                    If leg.Docking = Docking.Top Then fLegX += 20 + g.MeasureString(s.Name, Font).Width Else fLegY += 16
                Next
            End If
        End Sub
    End Class
End Namespace
