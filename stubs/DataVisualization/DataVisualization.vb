' STAND-IN FOR SYSTEM.WINDOWS.FORMS.DATAVISUALIZATION (THE CHART CONTROL), WRITTEN FROM THE CALLS OF THE CHART FORMS ONLY;
' MONO SHIPS IT AS AN EMPTY SHELL. IT DRAWS LINE SERIES ON LINEAR OR LOGARITHMIC AXES WITH GRIDS, LABELS AND TITLES
' THROUGH SYSTEM.DRAWING, RAISES POSTPAINT AND CONVERTS AXIS VALUES TO POSITIONS AS THE FORMS' LABEL CODE READS THEM.
' THE ASSEMBLY IS NAMED DataVisualization, SO THAT THE BUILD DOES NOT TAKE THE FRAMEWORK'S ASSEMBLY OF THAT NAME FOR IT.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace System.Windows.Forms.DataVisualization.Charting

    ''' <summary>
    ''' MIMICS THE CHART CONTROL FOR LINE SERIES ONLY. EACH DRAW SCALES EVERY AREA'S AXES FROM THE
    ''' POINTS OF ITS SERIES, THEN PAINTS GRIDS, CLIPPED POLYLINES, THE PLOT FRAME, LABELS AND AXIS
    ''' TITLES, AND RAISES POSTPAINT FOR THE CHART AND FOR EACH SERIES THAT HAS POINTS. EACH AXIS
    ''' KEEPS THE SCALE OF THE LAST DRAW, SO MINIMUM AND MAXIMUM READ BACK COMPUTED VALUES, AND
    ''' VALUETOPIXELPOSITION AND GETPOSITIONFROMAXIS GIVE USABLE POSITIONS, ONLY AFTER A PAINT OR A
    ''' SAVEIMAGE.
    ''' </summary>
    Public Enum ChartDashStyle
        NotSet
        Solid
    End Enum
    Public Enum AxisName
        X
        Y
    End Enum
    Public Enum SeriesChartType
        Line
    End Enum
    Public Enum ChartImageFormat
        Png
        Emf
    End Enum
    Public Enum AntiAliasingStyles
        All
    End Enum
    Public Enum TextAntiAliasingQuality
        High
    End Enum
    Public Enum DateTimeIntervalType
        Number
    End Enum
    Public Enum LabelMarkStyle
        LineSideMark
    End Enum
    Public Enum GridTickTypes
        All
    End Enum

    ' POSITION AND SIZE IN PERCENT OF THE CONTAINER (THE CHART FOR AN AREA, THE AREA FOR ITS PLOT)
    Public Class ElementPosition
        Public Auto As Boolean = True
        Public X, Y, Width, Height As Single
        Friend Sub New(x As Single, y As Single, w As Single, h As Single)
            Me.X = x : Me.Y = y : Width = w : Height = h
        End Sub
        Public Function ToRectangleF() As RectangleF
            Return New RectangleF(X, Y, Width, Height)
        End Function
    End Class

    Public Class NamedCollection(Of T As {Class, New})
        Inherits Collection(Of T)
        Public Overloads Function Add(Name As String) As T
            Dim e As New T
            CallByName(e, "Name", CallType.Let, Name)
            Add(e)
            Return e
        End Function
    End Class

    ' INTERVAL NaN OR 0: THE AXIS'S OWN (A FIFTH OF IT FOR THE MINOR GRID)
    Public Class Grid
        Public Enabled As Boolean = True
        Public LineColor As Color = Color.Black
        Public LineDashStyle As ChartDashStyle = ChartDashStyle.Solid
        Public LineWidth As Integer = 1
        Friend Axis As Axis, Part As Double = 1, Own As Double = Double.NaN
        Public Property Interval As Double
            Get
                Return If(Double.IsNaN(Own) OrElse Own = 0, Axis.Stp / Part, Own)
            End Get
            Set(value As Double)
                Own = value
            End Set
        End Property
    End Class
    Public Class TickMark
        Inherits Grid
    End Class

    Public Class LabelStyle
        Inherits Grid
        Public Font As New Font("Microsoft Sans Serif", 8)
        Public Format As String = ""
        Public Angle As Integer
        Public IntervalType As DateTimeIntervalType
    End Class

    Public Class CustomLabel
        Public FromPosition, ToPosition As Double, Text As String
    End Class
    Public Class CustomLabelsCollection
        Inherits Collection(Of CustomLabel)
        ''' <summary>
        ''' ROWINDEX, MARKSTYLE AND GRIDTICK ARE IGNORED IN THIS STUB; THE LIBRARY USES THEM TO PUT
        ''' THE LABEL IN A ROW AND TO DRAW ITS MARK AND ITS GRID OR TICK LINE.
        ''' </summary>
        Public Overloads Function Add(fromPosition As Double, toPosition As Double, text As String, rowIndex As Integer, markStyle As LabelMarkStyle, gridTick As GridTickTypes) As CustomLabel
            Dim c As New CustomLabel With {.FromPosition = fromPosition, .ToPosition = toPosition, .Text = text}
            Add(c)
            Return c
        End Function
    End Class

    ''' <summary>
    ''' MINIMUM, MAXIMUM AND INTERVAL LEFT NaN ARE WORKED OUT FROM THE DATA WHEN THE CHART IS DRAWN
    ''' AND READ BACK SO AFTERWARDS. A LOGARITHMIC AXIS KEEPS ITS LIMITS IN DATA VALUES; ITS
    ''' INTERVAL AND CUSTOM LABEL POSITIONS ARE IN POWERS OF THE BASE.
    ''' </summary>
    Public Class Axis
        Public Title As String = ""
        Public TitleFont As New Font("Microsoft Sans Serif", 8)
        Public TitleAlignment As StringAlignment = StringAlignment.Center
        Public ReadOnly LabelStyle As New LabelStyle, MajorGrid As New Grid, MinorGrid As New Grid With {.Enabled = False, .Part = 5}
        ''' <summary>
        ''' THIS STUB NEVER DRAWS TICK MARKS, SO THESE ONLY HOLD SETTINGS; THE LIBRARY DRAWS THEM
        ''' ALONG THE AXIS.
        ''' </summary>
        Public ReadOnly MajorTickMark As New TickMark, MinorTickMark As New TickMark With {.Enabled = False, .Part = 5}
        Public ReadOnly CustomLabels As New CustomLabelsCollection
        Public IsMarginVisible As Boolean = True
        Public IsLogarithmic As Boolean
        Public LogarithmBase As Double = 10
        Public Interval As Double = Double.NaN
        Private SetMin As Double = Double.NaN, SetMax As Double = Double.NaN, Drawn As Boolean
        Friend Lo, Hi, Stp As Double, P0, P1 As Single
        Friend ReadOnly Vertical As Boolean

        Public Property Minimum As Double
            Get
                Return If(Drawn, If(IsLogarithmic, LogarithmBase ^ Lo, Lo), SetMin)
            End Get
            Set(value As Double)
                SetMin = value
            End Set
        End Property
        Public Property Maximum As Double
            Get
                Return If(Drawn, If(IsLogarithmic, LogarithmBase ^ Hi, Hi), SetMax)
            End Get
            Set(value As Double)
                SetMax = value
            End Set
        End Property

        Friend Sub New(Vertical As Boolean)
            Me.Vertical = Vertical
            For Each g As Grid In {LabelStyle, MajorGrid, MinorGrid, MajorTickMark, MinorTickMark}
                g.Axis = Me
            Next
        End Sub

        Friend Function T(v As Double) As Double
            Return If(IsLogarithmic, Math.Log(v, LogarithmBase), v)
        End Function

        ' LIMITS FROM THE DATA ROUNDED TO A STEP OF 1, 2 OR 5 TIMES A POWER OF TEN, UNLESS GIVEN
        Friend Sub Scale(DataMin As Double, DataMax As Double, From As Single, [To] As Single)
            Dim a As Double = If(Double.IsNaN(SetMin), T(DataMin), T(SetMin)), b As Double = If(Double.IsNaN(SetMax), T(DataMax), T(SetMax))
            If Double.IsNaN(a) Or Double.IsInfinity(a) Then a = 0
            If Double.IsNaN(b) Or Double.IsInfinity(b) Or b <= a Then b = a + 1
            Stp = Interval
            If Double.IsNaN(Stp) OrElse Stp <= 0 Then
                Dim p As Double = 10 ^ Math.Floor(Math.Log10((b - a) / 5))
                Stp = p * If((b - a) / p <= 5 * 1.5, 1, If((b - a) / p <= 5 * 3, 2, 5))
                If IsLogarithmic Then Stp = Math.Max(1, Math.Round(Stp))
            End If
            If Double.IsNaN(SetMin) And Not IsLogarithmic Then a = Math.Floor(a / Stp + 0.000001) * Stp
            If Double.IsNaN(SetMax) And Not IsLogarithmic Then b = Math.Ceiling(b / Stp - 0.000001) * Stp
            Lo = a : Hi = b : P0 = From : P1 = [To] : Drawn = True
        End Sub

        Friend Function Pix(v As Double) As Single
            Return CSng(P0 + (T(v) - Lo) / (Hi - Lo) * (P1 - P0))
        End Function

        Public Function ValueToPixelPosition(axisValue As Double) As Double
            Return Pix(axisValue)
        End Function
    End Class

    Public Class ChartArea
        Public Name As String = ""
        Public ReadOnly Position As New ElementPosition(0, 0, 100, 100), InnerPlotPosition As New ElementPosition(8, 4, 88, 84)
        Public ReadOnly AxisX As New Axis(False), AxisY As New Axis(True)
        Public BorderColor As Color = Color.Black
        Public BorderDashStyle As ChartDashStyle = ChartDashStyle.NotSet
        Public BorderWidth As Integer = 1
    End Class

    Public Class DataPoint
        Public XValue As Double, YValues As Double()
    End Class
    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)
        Public Function AddXY(xValue As Object, ParamArray yValue As Object()) As Integer
            Add(New DataPoint With {.XValue = CDbl(xValue), .YValues = yValue.Select(Function(y) CDbl(y)).ToArray})
            Return Count - 1
        End Function
    End Class

    Public Class Series
        Public Name As String = "", LegendText As String = "", ChartArea As String = "", Legend As String = ""
        Public ChartType As SeriesChartType = SeriesChartType.Line
        Public Tag As Object
        Public BorderDashStyle As ChartDashStyle = ChartDashStyle.Solid
        Public BorderWidth As Integer = 1
        Public IsVisibleInLegend As Boolean = True
        Public Color As Color = Color.Blue
        Public ReadOnly Points As New DataPointCollection
    End Class

    Public Class Legend
        Public Name As String = ""
    End Class
    Public Class Title
        Public Name As String = ""
    End Class
    Public Class Annotation
        Public Name As String = ""
    End Class

    ' POSITIONS ARE IN PERCENT OF THE CHART, AS THE ELEMENT POSITIONS
    Public Class ChartGraphics
        Public ReadOnly Graphics As Graphics
        Private ReadOnly Chart As Chart
        Friend Sub New(g As Graphics, c As Chart)
            Graphics = g : Chart = c
        End Sub
        Public Function GetPositionFromAxis(chartAreaName As String, axis As AxisName, axisValue As Double) As Double
            Dim a As ChartArea = Chart.ChartAreas.First(Function(c) c.Name = chartAreaName)
            If axis = AxisName.X Then Return a.AxisX.Pix(axisValue) * 100 / Chart.Width
            Return a.AxisY.Pix(axisValue) * 100 / Chart.Height
        End Function
        Public Function GetAbsolutePoint(point As PointF) As PointF
            Return New PointF(point.X * Chart.Width / 100, point.Y * Chart.Height / 100)
        End Function
        Public Function GetAbsoluteRectangle(rectangle As RectangleF) As RectangleF
            Return New RectangleF(GetAbsolutePoint(rectangle.Location), New SizeF(rectangle.Width * Chart.Width / 100, rectangle.Height * Chart.Height / 100))
        End Function
    End Class

    Public Class ChartPaintEventArgs
        Inherits EventArgs
        Public ReadOnly Chart As Chart, ChartElement As Object, ChartGraphics As ChartGraphics
        Friend Sub New(c As Chart, e As Object, g As ChartGraphics)
            Chart = c : ChartElement = e : ChartGraphics = g
        End Sub
    End Class

    Public Class Chart
        Inherits Control
        Implements Global.System.ComponentModel.ISupportInitialize
        Public ReadOnly ChartAreas As New NamedCollection(Of ChartArea), Series As New NamedCollection(Of Charting.Series)
        ''' <summary>
        ''' THIS STUB ONLY COLLECTS LEGENDS, TITLES AND ANNOTATIONS AND NEVER DRAWS THEM. THE
        ''' LIBRARY RENDERS THEM, FOR EXAMPLE A LEGEND THAT LISTS THE SERIES.
        ''' </summary>
        Public ReadOnly Legends As New NamedCollection(Of Legend), Titles As New NamedCollection(Of Title), Annotations As New NamedCollection(Of Annotation)
        Public AntiAliasing As AntiAliasingStyles = AntiAliasingStyles.All
        Public TextAntiAliasingQuality As TextAntiAliasingQuality = TextAntiAliasingQuality.High
        Public BorderColor As Color = Color.Black
        Public BorderDashStyle As ChartDashStyle = ChartDashStyle.NotSet
        Public BorderWidth As Integer = 1
        Public Event PostPaint As EventHandler(Of ChartPaintEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            BackColor = Color.White
        End Sub
        Public Sub BeginInit() Implements Global.System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements Global.System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Draw(e.Graphics)
            MyBase.OnPaint(e)
        End Sub

        Public Sub SaveImage(imageStream As IO.Stream, format As ChartImageFormat)
            Using b As New Bitmap(Width, Height), g As Graphics = Graphics.FromImage(b)
                Draw(g)
                ' THE FORMAT ARGUMENT IS IGNORED, SO THE STREAM ALWAYS GETS A PNG, EVEN FOR EMF,
                ' WHICH THE LIBRARY WRITES AS A METAFILE.
                b.Save(imageStream, Imaging.ImageFormat.Png)
            End Using
        End Sub

        ' BACKGROUND, EACH AREA'S GRIDS, SERIES, AXES, LABELS AND TITLES, THEN POSTPAINT FOR THE CHART AND FOR EACH SERIES
        Private Sub Draw(g As Graphics)
            Dim cg As New ChartGraphics(g, Me)
            g.SmoothingMode = If(AntiAliasing = AntiAliasingStyles.All, SmoothingMode.AntiAlias, SmoothingMode.None)
            g.Clear(BackColor)
            If BorderDashStyle <> ChartDashStyle.NotSet Then g.DrawRectangle(New Pen(BorderColor, BorderWidth), 0, 0, Width - 1, Height - 1)
            For Each a As ChartArea In ChartAreas
                Dim ar As RectangleF = cg.GetAbsoluteRectangle(a.Position.ToRectangleF)
                Dim ip As RectangleF = a.InnerPlotPosition.ToRectangleF
                Dim pr As New RectangleF(ar.X + ar.Width * ip.X / 100, ar.Y + ar.Height * ip.Y / 100, ar.Width * ip.Width / 100, ar.Height * ip.Height / 100)
                Dim pts = Series.Where(Function(s) s.ChartArea = "" Or s.ChartArea = a.Name).SelectMany(Function(s) s.Points).ToList
                a.AxisX.Scale(If(pts.Count > 0, pts.Min(Function(p) p.XValue), 0), If(pts.Count > 0, pts.Max(Function(p) p.XValue), 1), pr.Left, pr.Right)
                a.AxisY.Scale(If(pts.Count > 0, pts.Min(Function(p) p.YValues(0)), 0), If(pts.Count > 0, pts.Max(Function(p) p.YValues(0)), 1), pr.Bottom, pr.Top)
                For Each ax As Axis In {a.AxisX, a.AxisY}
                    For Each gr As Grid In {ax.MinorGrid, ax.MajorGrid}
                        If gr.Enabled Then
                            For Each v In Steps(ax, gr.Interval)
                                Dim p As Single = ax.Pix(v)
                                Dim pn As New Pen(gr.LineColor, gr.LineWidth)
                                ' GRID LINES ARE ALWAYS SOLID HERE BECAUSE LINEDASHSTYLE IS NEVER
                                ' READ; THE LIBRARY DRAWS THE DASH STYLE THAT IS SET.
                                If ax.Vertical Then g.DrawLine(pn, pr.Left, p, pr.Right, p) Else g.DrawLine(pn, p, pr.Top, p, pr.Bottom)
                            Next
                        End If
                    Next
                Next
                g.SetClip(pr)
                For Each s As Charting.Series In Series.Where(Function(x) x.Points.Count > 1 And (x.ChartArea = "" Or x.ChartArea = a.Name))
                    ' EVERY SERIES IS DRAWN AS A SOLID LINE; ITS CHARTTYPE AND BORDERDASHSTYLE ARE
                    ' NOT READ, WHILE THE LIBRARY HONOURS BOTH.
                    g.DrawLines(New Pen(s.Color, s.BorderWidth), s.Points.Select(Function(p) New PointF(a.AxisX.Pix(p.XValue), a.AxisY.Pix(p.YValues(0)))).ToArray)
                Next
                g.ResetClip()
                ' THE AREA'S BORDERCOLOR, BORDERDASHSTYLE AND BORDERWIDTH ARE NEVER READ IN THIS
                ' STUB, WHICH ALWAYS FRAMES THE PLOT IN THIN BLACK; THE LIBRARY DRAWS THE AREA
                ' BORDER FROM THOSE SETTINGS.
                g.DrawRectangle(Pens.Black, pr.X, pr.Y, pr.Width, pr.Height)
                Labels(g, a.AxisX, pr)
                Labels(g, a.AxisY, pr)
            Next
            RaiseEvent PostPaint(Me, New ChartPaintEventArgs(Me, Me, cg))
            For Each s As Charting.Series In Series
                If s.Points.Count > 0 Then RaiseEvent PostPaint(Me, New ChartPaintEventArgs(Me, s, cg))
            Next
        End Sub

        ' THE VALUES FROM THE AXIS MINIMUM TO ITS MAXIMUM IN STEPS OF INTERVAL (ON A LOGARITHMIC AXIS, POWERS OF THE BASE)
        Private Shared Function Steps(ax As Axis, Interval As Double) As List(Of Double)
            Dim l As New List(Of Double), k As Double = ax.Lo
            Do While k <= ax.Hi + Interval / 1000 And Interval > 0
                l.Add(If(ax.IsLogarithmic, ax.LogarithmBase ^ k, k))
                k += Interval
            Loop
            Return l
        End Function

        ' THE LABELS (THE CUSTOM ONES IF ANY, AT THE MIDDLE OF THEIR RANGE) AND THE TITLE OUTSIDE THE PLOT
        Private Shared Sub Labels(g As Graphics, ax As Axis, pr As RectangleF)
            Dim f As Font = ax.LabelStyle.Font, w As Single = 0, txt As String, p As Single, sz As SizeF
            Dim l As New List(Of Tuple(Of Single, String))
            If ax.CustomLabels.Count > 0 Then
                For Each c As CustomLabel In ax.CustomLabels
                    l.Add(Tuple.Create(CSng(ax.P0 + ((c.FromPosition + c.ToPosition) / 2 - ax.Lo) / (ax.Hi - ax.Lo) * (ax.P1 - ax.P0)), c.Text))
                Next
            ElseIf ax.LabelStyle.Enabled Then
                For Each v In Steps(ax, ax.LabelStyle.Interval)
                    l.Add(Tuple.Create(ax.Pix(v), v.ToString(ax.LabelStyle.Format)))
                Next
            End If
            For Each lb In l
                p = lb.Item1 : txt = lb.Item2 : sz = g.MeasureString(txt, f)
                If ax.Vertical Then
                    g.DrawString(txt, f, Brushes.Black, pr.Left - sz.Width - 4, p - sz.Height / 2)
                    w = Math.Max(w, sz.Width)
                ElseIf ax.LabelStyle.Angle <> 0 Then
                    Dim st = g.Save()
                    g.TranslateTransform(p, pr.Bottom + 4) : g.RotateTransform(ax.LabelStyle.Angle)
                    g.DrawString(txt, f, Brushes.Black, -sz.Width, -sz.Height / 2)
                    g.Restore(st)
                    w = Math.Max(w, sz.Width)
                Else
                    g.DrawString(txt, f, Brushes.Black, p - sz.Width / 2, pr.Bottom + 4)
                    w = Math.Max(w, sz.Height)
                End If
            Next
            sz = g.MeasureString(ax.Title, ax.TitleFont)
            If ax.Vertical Then
                Dim st = g.Save()
                g.TranslateTransform(pr.Left - w - 8 - sz.Height, pr.Top + pr.Height / 2) : g.RotateTransform(-90)
                g.DrawString(ax.Title, ax.TitleFont, Brushes.Black, -sz.Width / 2, 0)
                g.Restore(st)
            Else
                g.DrawString(ax.Title, ax.TitleFont, Brushes.Black, pr.Left + (pr.Width - sz.Width) / 2, pr.Bottom + w + 8)
            End If
        End Sub
    End Class

End Namespace
