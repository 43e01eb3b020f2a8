' Charting: a plain stand-in for the Chart control of System.Windows.Forms.DataVisualization, whose
' Mono build throws NotImplementedException from every member. It is not that library: it holds
' only the members the program calls (chart areas with titled axes and limits, legends, series of
' points, columns, lines and bubbles) and draws them plainly with System.Drawing.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Point
        FastPoint
        Bubble
        Line
        Spline
        FastLine
        Column
        StackedColumn
        Bar
        Area
        Pie
    End Enum

    Public Enum ChartValueType
        Auto
        [Double]
        [Single]
        Int32
        Int64
        UInt32
        UInt64
        [String]
        DateTime
        [Date]
        Time
    End Enum

    Public Enum Docking
        Top
        Right
        Bottom
        Left
    End Enum

    ''' <summary>A list whose items are found by position or by name; a change redraws the chart.</summary>
    Public Class NamedCollection(Of T As ChartElement)
        Inherits Collection(Of T)
        Friend Chart As Chart

        Default Public Overloads ReadOnly Property Item(ByVal sName As String) As T
            Get
                Return Me.First(Function(e) e.Name = sName)
            End Get
        End Property

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            item.Chart = Chart
            MyBase.InsertItem(index, item)
            If Chart IsNot Nothing Then Chart.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            If Chart IsNot Nothing Then Chart.Invalidate()
        End Sub
    End Class

    Public MustInherit Class ChartElement
        Public Property Name As String = ""
        Friend Chart As Chart
    End Class

    Public Class Grid
        Public Property Enabled As Boolean = True
    End Class

    Public Class Axis
        Public Property Title As String = ""
        ''' <summary>NaN leaves the limit to the data.</summary>
        Public Property Minimum As Double = Double.NaN
        Public Property Maximum As Double = Double.NaN
        Public ReadOnly Property MajorGrid As New Grid
    End Class

    Public Class ChartArea
        Inherits ChartElement
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
    End Class

    Public Class Legend
        Inherits ChartElement
        Public Property Enabled As Boolean = True
        Public Property Docking As Docking = Docking.Right
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double()
        Public Property AxisLabel As String = ""
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)
        Private ReadOnly oSeries As Series

        Friend Sub New(ByVal series As Series)
            oSeries = series
        End Sub

        ''' <summary>A point at the next position, with this Y value.</summary>
        Public Overloads Function Add(ByVal y As Double) As DataPoint
            Dim p As New DataPoint With {.XValue = Count + 1, .YValues = {y}}
            Add(p)
            Return p
        End Function

        ''' <summary>A point at X (a number or a date) with one Y value, or, for bubbles, Y and size.</summary>
        Public Function AddXY(ByVal x As Object, ByVal ParamArray y() As Object) As Integer
            Dim fX As Double
            If TypeOf x Is Date Then fX = CDate(x).ToOADate() Else fX = CDbl(x)
            Add(New DataPoint With {.XValue = fX, .YValues = y.Select(Function(v) CDbl(v)).ToArray()})
            Return Count - 1
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As DataPoint)
            MyBase.InsertItem(index, item)
            If oSeries.Chart IsNot Nothing Then oSeries.Chart.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            If oSeries.Chart IsNot Nothing Then oSeries.Chart.Invalidate()
        End Sub
    End Class

    Public Class Series
        Inherits ChartElement
        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        Public Property ChartType As SeriesChartType = SeriesChartType.Column
        Public Property XValueType As ChartValueType = ChartValueType.Auto
        Public ReadOnly Property Points As DataPointCollection

        Public Sub New()
            Points = New DataPointCollection(Me)
        End Sub

        Public Sub New(ByVal sName As String)
            Me.New()
            Name = sName
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits NamedCollection(Of Series)

        Public Overloads Function Add(ByVal sName As String) As Series
            Dim s As New Series(sName)
            Add(s)
            Return s
        End Function
    End Class

    ''' <summary>
    ''' The chart: its first chart area is drawn with every series, columns side by side (or
    ''' stacked) at their point positions, lines, points and bubbles at their X values.
    ''' </summary>
    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Private Shared ReadOnly aColours() As Color = {Color.SteelBlue, Color.IndianRed, Color.SeaGreen, Color.DarkOrange, Color.MediumPurple}
        Public ReadOnly Property ChartAreas As New NamedCollection(Of ChartArea)
        Public ReadOnly Property Legends As New NamedCollection(Of Legend)
        Public ReadOnly Property Series As New SeriesCollection

        Public Sub New()
            ChartAreas.Chart = Me
            Legends.Chart = Me
            Series.Chart = Me
            BackColor = Color.White
            DoubleBuffered = True
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub

        ''' <summary>Forgets the axis limits worked out from the last data drawn.</summary>
        Public Sub ResetAutoValues()
            Invalidate()
        End Sub

        Private Shared Function b_ByPosition(ByVal s As Series) As Boolean
            Return s.ChartType = SeriesChartType.Column OrElse s.ChartType = SeriesChartType.StackedColumn OrElse s.ChartType = SeriesChartType.Bar
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            If ChartAreas.Count = 0 Then Return
            Dim area As ChartArea = ChartAreas(0)
            Dim lsSeries As List(Of Series) = Series.Where(Function(s) s.Points.Count > 0).ToList()
            Dim iLegendHeight As Integer = 0
            If Legends.Count > 0 AndAlso Legends(0).Enabled AndAlso Series.Count > 0 Then iLegendHeight = Font.Height + 4
            Dim rPlot As New Rectangle(Font.Height * 2 + 30, 8 + iLegendHeight, Width - Font.Height * 2 - 40, Height - 3 * Font.Height - 24 - iLegendHeight)
            If rPlot.Width < 10 OrElse rPlot.Height < 10 Then Return

            'limits: the axes' own, or the data's
            Dim fXMin, fXMax, fYMin, fYMax As Double
            Dim bStacked As Boolean = lsSeries.Any(Function(s) s.ChartType = SeriesChartType.StackedColumn)
            Dim bByPosition As Boolean = lsSeries.Count > 0 AndAlso lsSeries.All(AddressOf b_ByPosition)
            Dim iPositions As Integer = 0
            fXMin = Double.MaxValue : fXMax = Double.MinValue : fYMin = 0 : fYMax = Double.MinValue
            For Each s In lsSeries
                iPositions = Math.Max(iPositions, s.Points.Count)
                For i = 0 To s.Points.Count - 1
                    Dim p As DataPoint = s.Points(i)
                    fXMin = Math.Min(fXMin, p.XValue) : fXMax = Math.Max(fXMax, p.XValue)
                    Dim fY As Double = p.YValues(0)
                    If bStacked Then fY = lsSeries.Where(Function(o) o.Points.Count > i).Sum(Function(o) o.Points(i).YValues(0))
                    fYMin = Math.Min(fYMin, fY) : fYMax = Math.Max(fYMax, fY)
                Next
            Next
            If bByPosition Then fXMin = 0.5 : fXMax = iPositions + 0.5
            If Not Double.IsNaN(area.AxisX.Minimum) Then fXMin = area.AxisX.Minimum
            If Not Double.IsNaN(area.AxisX.Maximum) Then fXMax = area.AxisX.Maximum
            If Not Double.IsNaN(area.AxisY.Minimum) Then fYMin = area.AxisY.Minimum
            If Not Double.IsNaN(area.AxisY.Maximum) Then fYMax = area.AxisY.Maximum
            If lsSeries.Count = 0 OrElse fXMax <= fXMin Then fXMin -= 1 : fXMax += 1
            If fYMax <= fYMin Then fYMax = fYMin + 1
            Dim fPixelX = Function(x As Double) CSng(rPlot.Left + (x - fXMin) / (fXMax - fXMin) * rPlot.Width)
            Dim fPixelY = Function(y As Double) CSng(rPlot.Bottom - (y - fYMin) / (fYMax - fYMin) * rPlot.Height)

            'axes, their titles and limits
            g.DrawRectangle(Pens.Gray, rPlot)
            Using br As New SolidBrush(ForeColor)
                g.DrawString(area.AxisX.Title, Font, br, rPlot.Left + rPlot.Width \ 2 - g.MeasureString(area.AxisX.Title, Font).Width / 2, rPlot.Bottom + Font.Height + 6)
                g.DrawString(Format(fYMax, "0.##"), Font, br, 2, rPlot.Top)
                g.DrawString(Format(fYMin, "0.##"), Font, br, 2, rPlot.Bottom - Font.Height)
                Dim st As New StringFormat With {.FormatFlags = StringFormatFlags.DirectionVertical}
                g.DrawString(area.AxisY.Title, Font, br, 2, rPlot.Top + Font.Height * 2, st)
                If Not bByPosition AndAlso lsSeries.Count > 0 Then
                    Dim bDates As Boolean = lsSeries(0).XValueType = ChartValueType.DateTime
                    For Each fLimit In {fXMin, fXMax}
                        Dim sX As String = If(bDates, Date.FromOADate(fLimit).ToShortDateString(), Format(fLimit, "0.##"))
                        g.DrawString(sX, Font, br, Math.Min(fPixelX(fLimit), rPlot.Right - g.MeasureString(sX, Font).Width), rPlot.Bottom + 2)
                    Next
                End If

                'the series
                Dim fColumnWidth As Single = rPlot.Width / Math.Max(iPositions, 1) * 0.8F
                Dim iColumnSeries As Integer = If(bStacked, 1, Math.Max(lsSeries.Count, 1))
                Dim fStackBase(iPositions) As Double
                For iSeries = 0 To lsSeries.Count - 1
                    Dim s As Series = lsSeries(iSeries)
                    Using brSeries As New SolidBrush(aColours(iSeries Mod aColours.Length)), pen As New Pen(aColours(iSeries Mod aColours.Length), 2)
                        Dim ptLast As PointF = PointF.Empty
                        For i = 0 To s.Points.Count - 1
                            Dim p As DataPoint = s.Points(i)
                            Select Case s.ChartType
                                Case SeriesChartType.Column, SeriesChartType.StackedColumn, SeriesChartType.Bar
                                    Dim fW As Single = fColumnWidth / iColumnSeries
                                    Dim fLeft As Single = fPixelX(i + 1) - fColumnWidth / 2 + If(bStacked, 0, iSeries * fW)
                                    Dim fBase As Double = If(bStacked, fStackBase(i), 0)
                                    Dim fTop As Single = fPixelY(fBase + p.YValues(0))
                                    g.FillRectangle(brSeries, fLeft, fTop, fW, Math.Max(fPixelY(fBase) - fTop, 0))
                                    If bStacked Then fStackBase(i) += p.YValues(0)
                                    If iSeries = 0 AndAlso p.AxisLabel <> "" Then g.DrawString(p.AxisLabel, Font, br, fPixelX(i + 1) - g.MeasureString(p.AxisLabel, Font).Width / 2, rPlot.Bottom + 2)
                                Case SeriesChartType.Line, SeriesChartType.Spline, SeriesChartType.FastLine, SeriesChartType.Area
                                    Dim pt As New PointF(fPixelX(p.XValue), fPixelY(p.YValues(0)))
                                    If i > 0 Then g.DrawLine(pen, ptLast, pt)
                                    g.FillEllipse(brSeries, pt.X - 2, pt.Y - 2, 4, 4)
                                    ptLast = pt
                                Case SeriesChartType.Bubble
                                    Dim fSize As Double = If(p.YValues.Length > 1, p.YValues(1), 0.1)
                                    Dim fR As Single = CSng(4 + Math.Sqrt(Math.Max(fSize, 0)) * Math.Min(rPlot.Width, rPlot.Height) / 6)
                                    g.FillEllipse(brSeries, fPixelX(p.XValue) - fR, fPixelY(p.YValues(0)) - fR, fR * 2, fR * 2)
                                Case Else
                                    g.FillEllipse(brSeries, fPixelX(p.XValue) - 3, fPixelY(p.YValues(0)) - 3, 6, 6)
                            End Select
                        Next
                    End Using
                Next

                'the legend: one coloured name a series, across the top
                If iLegendHeight > 0 Then
                    Dim fLeft As Single = rPlot.Left
                    For iSeries = 0 To lsSeries.Count - 1
                        Using brSeries As New SolidBrush(aColours(iSeries Mod aColours.Length))
                            g.FillRectangle(brSeries, fLeft, 6, 10, 10)
                        End Using
                        g.DrawString(lsSeries(iSeries).Name, Font, br, fLeft + 12, 4)
                        fLeft += 24 + g.MeasureString(lsSeries(iSeries).Name, Font).Width
                    Next
                End If
            End Using
        End Sub
    End Class

End Namespace
