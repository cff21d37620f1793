' Stand-in for System.Windows.Forms.DataVisualization.Charting (Mono's assembly throws
' NotImplementedException): a Chart control drawing column and line series with axes, axis labels,
' legend and titles from the points bound to its series.
Imports System.Collections
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Line = 3
        Column = 10
    End Enum

    Public Enum MarkerStyle
        None = 0
        Circle = 2
    End Enum

    Public Enum GradientStyle
        None = 0
        TopBottom = 2
    End Enum

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        ''' <summary>
        ''' A plain collection here, so ChartAreas.Add(name) and lookup by name are not available,
        ''' unlike the library's ChartAreaCollection.
        ''' </summary>
        Public ReadOnly Property ChartAreas As New Collection(Of ChartArea)
        Public ReadOnly Property Legends As New Collection(Of Legend)
        Public ReadOnly Property Series As SeriesCollection
        Public ReadOnly Property Titles As New TitleCollection

        Public Sub New()
            Series = New SeriesCollection With {.Owner = Me}
            DoubleBuffered = True
            ResizeRedraw = True
            BackColor = Color.White
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim top = 5.0F
            Using tf As New Font(Font.FontFamily, 12, FontStyle.Bold)
                For Each t In Titles
                    Dim sz = g.MeasureString(t.Text, tf)
                    g.DrawString(t.Text, tf, Brushes.Black, (Width - sz.Width) / 2, top)
                    top += sz.Height + 2
                Next
            End Using
            Dim right = Width - 10.0F
            ' Any legend at all lists every series by name here, since the stub reads neither
            ' Series.Legend nor the legend's name, unlike the library, which places each series in
            ' the legend it names.
            If Legends.Count > 0 AndAlso Series.Count > 0 Then
                Dim lw = Series.Max(Function(s) g.MeasureString(s.Name, Font).Width) + 24
                right -= lw
                Dim ly = top + 10
                For Each s In Series
                    Using b As New SolidBrush(s.Color)
                        g.FillRectangle(b, right + 8, ly + 2, 12, 10)
                    End Using
                    g.DrawString(s.Name, Font, Brushes.Black, right + 22, ly)
                    ly += Font.Height + 4
                Next
            End If
            ' Only the first chart area is drawn, and every series is plotted in it whatever its
            ' ChartArea property says, unlike the library, which draws each area and places each
            ' series in the area it names.
            Dim area = If(ChartAreas.Count > 0, ChartAreas(0), New ChartArea)
            Dim n = If(Series.Count = 0, 0, Series.Max(Function(s) s.Points.Count))
            Dim ys = Series.SelectMany(Function(s) s.Points).Select(Function(p) p.YValues(0)).ToList()
            ys.Add(0)
            Dim lo = ys.Min(), hi = ys.Max()
            If hi = lo Then hi = lo + 1
            Dim stp = area.AxisY.Interval
            If stp <= 0 Then
                stp = 10 ^ Math.Floor(Math.Log10((hi - lo) / 5))
                For Each m In {1, 2, 5, 10}
                    If (hi - lo) / (stp * m) <= 6 Then stp *= m : Exit For
                Next
            End If
            lo = Math.Floor(lo / stp) * stp
            hi = Math.Ceiling(hi / stp) * stp
            ' X labels come from the first series with labels; rotated when Angle is set.
            Dim lab = Series.FirstOrDefault(Function(s) s.Points.Any(Function(p) p.AxisLabel <> ""))
            ' Any non-zero Angle turns the X labels fully vertical here, unlike the library, which
            ' rotates them by the given angle.
            Dim xa = area.AxisX, vert = xa.LabelStyle.Angle <> 0
            Dim labH = Font.Height + 4.0F
            If lab IsNot Nothing AndAlso vert Then labH = lab.Points.Max(Function(p) g.MeasureString(p.AxisLabel, Font).Width) + 6
            Dim ytw = 0.0F, xth = 0.0F
            Dim ytf = If(area.AxisY.TitleFont, Font), xtf = If(xa.TitleFont, Font)
            If area.AxisY.Title <> "" Then ytw = g.MeasureString(area.AxisY.Title, ytf).Height + 4
            If xa.Title <> "" Then xth = g.MeasureString(xa.Title, xtf).Height + 4
            Dim yLabW = Math.Max(g.MeasureString(lo.ToString("#,##0"), Font).Width, g.MeasureString(hi.ToString("#,##0"), Font).Width) + 6
            Dim pr As New RectangleF(10 + ytw + yLabW, top + 10, right - 20 - ytw - yLabW, Height - top - 20 - labH - xth)
            If pr.Width < 10 OrElse pr.Height < 10 Then Return
            Dim yOf = Function(v As Double) CSng(pr.Bottom - (v - lo) / (hi - lo) * pr.Height)
            Dim v1 = lo
            Do While v1 <= hi + stp / 1000
                Dim y = yOf(v1)
                g.DrawLine(Pens.LightGray, pr.Left, y, pr.Right, y)
                Dim t = v1.ToString("#,##0"), sz = g.MeasureString(t, Font)
                g.DrawString(t, Font, Brushes.Black, pr.Left - sz.Width - 3, y - sz.Height / 2)
                v1 += stp
            Loop
            If ytw > 0 Then
                Dim st = g.Save()
                g.TranslateTransform(10, pr.Top + pr.Height / 2)
                g.RotateTransform(-90)
                Dim sz = g.MeasureString(area.AxisY.Title, ytf)
                g.DrawString(area.AxisY.Title, ytf, Brushes.Black, -sz.Width / 2, 0)
                g.Restore(st)
            End If
            Dim slot = If(n = 0, pr.Width, pr.Width / n)
            Dim every = Math.Max(1, CInt(xa.Interval))
            If lab IsNot Nothing Then
                For i = 0 To lab.Points.Count - 1 Step every
                    Dim t = lab.Points(i).AxisLabel, sz = g.MeasureString(t, Font), cx = pr.Left + slot * (i + 0.5F)
                    If vert Then
                        Dim st = g.Save()
                        g.TranslateTransform(cx - sz.Height / 2, pr.Bottom + 4)
                        g.RotateTransform(-90)
                        g.DrawString(t, Font, Brushes.Black, -sz.Width, 0)
                        g.Restore(st)
                    Else
                        g.DrawString(t, Font, Brushes.Black, cx - sz.Width / 2, pr.Bottom + 3)
                    End If
                Next
            End If
            If xth > 0 Then
                Dim sz = g.MeasureString(xa.Title, xtf)
                g.DrawString(xa.Title, xtf, Brushes.Black, pr.Left + (pr.Width - sz.Width) / 2, pr.Bottom + labH)
            End If
            ' Columns share each slot side by side; lines join the slot centres.
            Dim cols = Series.Where(Function(s) s.ChartType = SeriesChartType.Column).ToList()
            Dim bw = slot * 0.8F / Math.Max(1, cols.Count), y0 = yOf(Math.Max(lo, Math.Min(0, hi)))
            For k = 0 To cols.Count - 1
                Dim s = cols(k)
                For i = 0 To s.Points.Count - 1
                    Dim y = yOf(s.Points(i).YValues(0))
                    Dim rc As New RectangleF(pr.Left + slot * i + slot * 0.1F + bw * k, Math.Min(y, y0), bw, Math.Max(1, Math.Abs(y - y0)))
                    Using b As Brush = If(s.BackGradientStyle = GradientStyle.TopBottom, New LinearGradientBrush(rc, s.Color, s.BackSecondaryColor, LinearGradientMode.Vertical), New SolidBrush(s.Color))
                        g.FillRectangle(b, rc)
                    End Using
                Next
            Next
            For Each s In Series.Where(Function(x) x.ChartType = SeriesChartType.Line)
                Dim pts = s.Points.Select(Function(p, i) New PointF(pr.Left + slot * (i + 0.5F), yOf(p.YValues(0)))).ToArray()
                Using pen As New Pen(s.Color, 2)
                    If pts.Length > 1 Then g.DrawLines(pen, pts)
                End Using
                If s.MarkerStyle = MarkerStyle.Circle Then
                    Dim m = Math.Max(s.MarkerSize, 1)
                    Using b As New SolidBrush(s.MarkerColor), pen As New Pen(s.MarkerBorderColor)
                        For Each p In pts
                            g.FillEllipse(b, p.X - m / 2.0F, p.Y - m / 2.0F, m, m)
                            g.DrawEllipse(pen, p.X - m / 2.0F, p.Y - m / 2.0F, m, m)
                        Next
                    End Using
                End If
            Next
            g.DrawLine(Pens.Black, pr.Left, pr.Top, pr.Left, pr.Bottom)
            g.DrawLine(Pens.Black, pr.Left, y0, pr.Right, y0)
        End Sub
    End Class

    Public Class ChartArea
        Public Property Name As String
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
    End Class

    Public Class Axis
        Public Property Interval As Double
        Public Property Title As String
        Public Property TitleFont As Font
        Public ReadOnly Property LabelStyle As New LabelStyle
    End Class

    Public Class LabelStyle
        Public Property Angle As Integer
    End Class

    Public Class Legend
        Public Property Name As String
    End Class

    Public Class Title
        Public Property Text As String
    End Class

    Public Class TitleCollection
        Inherits Collection(Of Title)

        Public Overloads Function Add(text As String) As Title
            Dim t As New Title With {.Text = text}
            Add(t)
            Return t
        End Function
    End Class

    Public Class SeriesCollection
        Inherits Collection(Of Series)
        Friend Owner As Chart

        Public Overloads Function Add(name As String) As Series
            Dim s As New Series With {.Name = name}
            Add(s)
            Return s
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As Series)
            item.Points.Owner = Owner
            MyBase.InsertItem(index, item)
            Owner.Invalidate()
        End Sub
    End Class

    Public Class Series
        Public Property Name As String
        Public Property ChartArea As String
        Public Property Legend As String
        Public Property ChartType As SeriesChartType = SeriesChartType.Column
        ''' <summary>
        ''' Every series defaults to the same colour here, unlike the library, where an unset colour
        ''' is filled from the chart's palette so that series differ.
        ''' </summary>
        Public Property Color As Color = Color.SteelBlue
        Public Property BackSecondaryColor As Color
        Public Property BackGradientStyle As GradientStyle
        Public Property Font As Font
        Public Property LabelBackColor As Color
        Public Property LabelForeColor As Color
        Public Property MarkerStyle As MarkerStyle
        Public Property MarkerSize As Integer = 5
        Public Property MarkerColor As Color
        Public Property MarkerBorderColor As Color
        Public ReadOnly Property Points As New DataPointCollection
    End Class

    Public Class DataPoint
        Public Property AxisLabel As String = ""
        Public Property YValues As Double()
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)
        Friend Owner As Chart

        ''' <summary>
        ''' otherFields is ignored and yFields is read as one property name, unlike the library,
        ''' which accepts a comma-separated list of Y fields and maps the other fields onto point
        ''' properties.
        ''' </summary>
        Public Sub DataBind(dataSource As IEnumerable, xField As String, yFields As String, otherFields As String)
            Bind(dataSource, xField, yFields)
        End Sub

        Public Sub DataBindY(dataSource As IEnumerable, yFields As String)
            Bind(dataSource, Nothing, yFields)
        End Sub

        Private Sub Bind(src As IEnumerable, xf As String, yf As String)
            Clear()
            For Each o In src
                Dim pd = TypeDescriptor.GetProperties(o)
                Dim y = pd(yf).GetValue(o)
                Add(New DataPoint With {.AxisLabel = If(xf Is Nothing, "", CStr(pd(xf).GetValue(o) & "")),
                    .YValues = {If(IsDBNull(y) OrElse y Is Nothing, 0, CDbl(y))}})
            Next
            If Owner IsNot Nothing Then Owner.Invalidate()
        End Sub
    End Class

End Namespace
