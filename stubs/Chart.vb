' Stand-in for the Chart control of System.Windows.Forms.DataVisualization, which cannot even be
' created under Mono. Only the members the program uses. It draws each series as a line through
' its points, taken from its Points or, when DataSource is set, from the rows through XValueMember
' and YValueMembers; SaveImage writes that drawing as PNG.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Windows.Forms

Namespace Global.System.Windows.Forms.DataVisualization.Charting
    Public Enum SeriesChartType
        Line = 3
        Spline = 4
    End Enum

    Public Enum ChartValueType
        Auto = 0
        DateTime = 8
    End Enum

    Public Enum MarkerStyle
        None = 0
        Diamond = 3
    End Enum

    Public Enum ChartImageFormat
        Png = 1
    End Enum

    Public Class LabelStyle
        Public Property Format As String = ""
    End Class

    Public Class Axis
        Public ReadOnly Property LabelStyle As New LabelStyle
    End Class

    Public Class ChartArea
        Public Property Name As String
        Public ReadOnly Property AxisX As New Axis
    End Class

    Public Class Legend
        Public Property Name As String
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double()

        Public Sub New(xValue As Double, yValue As Double)
            Me.XValue = xValue
            YValues = {yValue}
        End Sub

        ''' <summary>yValues is a comma-separated list; the first is drawn.</summary>
        Public Sub New(xValue As Double, yValues As String)
            Me.XValue = xValue
            Me.YValues = yValues.Split(","c).Select(Function(v) Double.Parse(v, CultureInfo.InvariantCulture)).ToArray()
        End Sub
    End Class

    Public Class Series
        Public Property Name As String
        Public Property ChartArea As String
        Public Property Legend As String
        Public Property ChartType As SeriesChartType
        Public Property YValuesPerPoint As Integer = 1
        Public Property IsXValueIndexed As Boolean
        Public Property XValueType As ChartValueType
        Public Property MarkerSize As Integer
        Public Property MarkerStyle As MarkerStyle
        Public Property ToolTip As String
        Public Property XValueMember As String
        Public Property YValueMembers As String
        Public ReadOnly Property Points As New Collection(Of DataPoint)
    End Class

    Public Class SeriesCollection
        Inherits Collection(Of Series)

        Default Public Overloads ReadOnly Property Item(name As String) As Series
            Get
                Return Me.First(Function(s) s.Name = name)
            End Get
        End Property
    End Class

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Public ReadOnly Property ChartAreas As New Collection(Of ChartArea)
        Public ReadOnly Property Legends As New Collection(Of Legend)
        Public ReadOnly Property Series As New SeriesCollection
        Private _dataSource As Object

        Public Sub New()
            ' A resize repaints the whole chart, not only the uncovered part.
            ResizeRedraw = True
        End Sub

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                Invalidate()
            End Set
        End Property

        ''' <summary>The points of a series: the bound rows when DataSource is set, else its Points.</summary>
        Public Function PointsOf(s As Series) As List(Of PointF)
            Dim result As New List(Of PointF)
            Dim view As DataView = If(TypeOf _dataSource Is DataTable, DirectCast(_dataSource, DataTable).DefaultView, TryCast(_dataSource, DataView))
            If view IsNot Nothing AndAlso Not String.IsNullOrEmpty(s.YValueMembers) Then
                For i = 0 To view.Count - 1
                    Dim x As Object = If(String.IsNullOrEmpty(s.XValueMember), i, view(i)(s.XValueMember))
                    Dim xValue As Double = If(s.IsXValueIndexed, i, If(TypeOf x Is Date, DirectCast(x, Date).ToOADate(), Convert.ToDouble(x, CultureInfo.InvariantCulture)))
                    result.Add(New PointF(CSng(xValue), CSng(Convert.ToDouble(view(i)(s.YValueMembers), CultureInfo.InvariantCulture))))
                Next
            Else
                For i = 0 To s.Points.Count - 1
                    result.Add(New PointF(CSng(If(s.IsXValueIndexed, i, s.Points(i).XValue)), CSng(s.Points(i).YValues(0))))
                Next
            End If
            Return result
        End Function

        Private Sub Draw(g As Graphics, size As Size)
            g.Clear(Color.White)
            Dim all = Series.SelectMany(Function(s) PointsOf(s)).ToList()
            If all.Count = 0 Then Return
            Dim minX = all.Min(Function(p) p.X), maxX = all.Max(Function(p) p.X)
            Dim minY = all.Min(Function(p) p.Y), maxY = all.Max(Function(p) p.Y)
            Dim area As New RectangleF(40, 10, size.Width - 50, size.Height - 30)
            g.DrawRectangle(Pens.Gray, area.X, area.Y, area.Width, area.Height)
            g.DrawString(maxY.ToString(CultureInfo.InvariantCulture), Font, Brushes.Black, 2, area.Top)
            g.DrawString(minY.ToString(CultureInfo.InvariantCulture), Font, Brushes.Black, 2, area.Bottom - Font.Height)
            Dim colors = {Color.Blue, Color.Red, Color.Green, Color.Orange}
            For n = 0 To Series.Count - 1
                Dim points = PointsOf(Series(n)).Select(Function(p) New PointF(
                    area.Left + If(maxX = minX, area.Width / 2, (p.X - minX) / (maxX - minX) * area.Width),
                    area.Bottom - If(maxY = minY, area.Height / 2, (p.Y - minY) / (maxY - minY) * area.Height))).ToArray()
                ' Every series is drawn as straight segments with 6-pixel squares at its points,
                ' whatever its ChartType, MarkerStyle and MarkerSize. The real Chart draws a
                ' Spline as a curve and draws no markers for MarkerStyle.None.
                Using pen As New Pen(colors(n Mod colors.Length), 2)
                    If points.Length > 1 Then g.DrawLines(pen, points)
                    For Each p In points
                        g.FillRectangle(pen.Brush, p.X - 3, p.Y - 3, 6, 6)
                    Next
                End Using
                ' Series names are written at the top right in place of a legend, and every series
                ' shares one plot area whatever ChartAreas holds. The real Chart draws a legend
                ' only when Legends has one.
                g.DrawString(Series(n).Name, Font, New SolidBrush(colors(n Mod colors.Length)), area.Right - 150, area.Top + 2 + n * Font.Height)
            Next
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Draw(e.Graphics, ClientSize)
        End Sub

        ''' <summary>
        ''' The format argument is ignored and the file is always PNG, while the real SaveImage
        ''' writes the format it is given.
        ''' </summary>
        Public Sub SaveImage(path As String, format As ChartImageFormat)
            Using bitmap As New Bitmap(Math.Max(Width, 100), Math.Max(Height, 60))
                Using g = Graphics.FromImage(bitmap)
                    Draw(g, bitmap.Size)
                End Using
                bitmap.Save(path, ImageFormat.Png)
            End Using
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
