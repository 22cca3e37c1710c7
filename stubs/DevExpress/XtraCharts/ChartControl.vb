' Stand-in for DevExpress.XtraCharts.ChartControl: draws one series per line of its data source (a pivot grid's lines,
' with the pivot's columns as arguments) as lines or bars, with a legend.
Imports DevExpress.XtraPivotGrid

Namespace DevExpress.XtraCharts
    Public Class ChartControl
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Private _source As Object
        Public ReadOnly Property Series As New List(Of Series)
        Public ReadOnly Property SeriesTemplate As New SeriesBase()
        Public ReadOnly Property Legend As Object = New OptionBag()
        Public Property Diagram As Object
        Public Property SeriesSerializable As Series()
        Public Property CrosshairEnabled As DevExpress.Utils.DefaultBoolean

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Public Property DataSource As Object
            Get
                Return _source
            End Get
            Set(value As Object)
                If TypeOf _source Is PivotGridControl Then RemoveHandler CType(_source, PivotGridControl).DataChanged, AddressOf OnDataChanged
                _source = value
                If TypeOf value Is PivotGridControl Then AddHandler CType(value, PivotGridControl).DataChanged, AddressOf OnDataChanged
                RefreshData()
            End Set
        End Property

        Private Sub OnDataChanged(sender As Object, e As EventArgs)
            RefreshData()
        End Sub

        Public Sub RefreshData()
            ' Clears every series, including ones added by code, unlike DevExpress, which keeps
            ' added series apart from those it creates from the data source.
            Series.Clear()
            Dim pivot = TryCast(_source, PivotGridControl)
            ' Only a pivot grid yields series here; any other data source leaves the chart empty,
            ' while DevExpress binds it through its data member settings.
            If pivot IsNot Nothing Then
                For Each line In pivot.Table
                    Dim s As New Series With {.Name = line.Item1, .View = SeriesTemplate.View}
                    s.Points.AddRange(line.Item2)
                    Series.Add(s)
                Next
            End If
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Series.Count = 0 Then Return
            Dim g = e.Graphics
            Dim plot As New Rectangle(50, 10, Math.Max(10, Width - 200), Math.Max(10, Height - 40))
            Dim args = Series.SelectMany(Function(s) s.Points.Select(Function(p) p.Item1)).Distinct().ToList()
            Dim max = Math.Max(1, Series.SelectMany(Function(s) s.Points).Select(Function(p) p.Item2).DefaultIfEmpty(0).Max())
            Dim min = Math.Min(0, Series.SelectMany(Function(s) s.Points).Select(Function(p) p.Item2).DefaultIfEmpty(0).Min())
            g.DrawRectangle(Pens.Gray, plot)
            Dim yOf = Function(v As Double) CSng(plot.Bottom - (v - min) / (max - min) * plot.Height)
            Dim stepX = plot.Width / CSng(Math.Max(1, args.Count))
            For i = 0 To args.Count - 1
                TextRenderer.DrawText(g, args(i), Font, New Point(CInt(plot.X + i * stepX), plot.Bottom + 4), Color.Black)
            Next
            Dim colors = {Color.SteelBlue, Color.OrangeRed, Color.SeaGreen, Color.Goldenrod, Color.MediumPurple, Color.Teal, Color.Crimson}
            For si = 0 To Series.Count - 1
                Dim s = Series(si)
                Dim c = colors(si Mod colors.Length)
                Dim pts = s.Points.Select(Function(p) New PointF(plot.X + args.IndexOf(p.Item1) * stepX + stepX / 2, yOf(p.Item2))).ToArray()
                ' Any filled view, area views included, is drawn as grouped bars here, with
                ' Transparency and 3D ignored, whereas DevExpress draws areas as shaded regions.
                If SeriesTemplate.View IsNot Nothing AndAlso SeriesTemplate.View.Filled Then
                    Dim bw = stepX / (Series.Count + 1)
                    Using b As New SolidBrush(c)
                        For Each p In pts
                            g.FillRectangle(b, p.X - stepX / 2 + bw * (si + 0.5F), Math.Min(p.Y, yOf(0)), bw, Math.Abs(yOf(0) - p.Y))
                        Next
                    End Using
                ElseIf pts.Length > 1 Then
                    Using pen As New Pen(c, 2)
                        g.DrawLines(pen, pts)
                    End Using
                End If
                Using b As New SolidBrush(c)
                    g.FillRectangle(b, plot.Right + 10, 10 + si * 18, 10, 10)
                End Using
                TextRenderer.DrawText(g, s.Name, Font, New Point(plot.Right + 24, 8 + si * 18), Color.Black)
            Next
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            RefreshData()
        End Sub
    End Class
End Namespace
