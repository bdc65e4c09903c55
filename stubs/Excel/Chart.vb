' Stand-in for Excel's Chart and its parts (Microsoft.Office.Interop.Excel): series with their
' values and trendlines, axes with their scales and titles, chart title, chart and plot areas,
' legend and legend entries. A chart is a chart sheet of a workbook or sits in a ChartObject.

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>A chart: a chart sheet, or embedded in a worksheet through a ChartObject.</summary>
    Public Class _Chart
        ' A chart sheet fills a landscape Letter page less Excel's chart-sheet margins (0.75 in
        ' left and right, 1 in top and bottom). A chart moved onto a worksheet starts 5 x 3 in.
        Friend Const PageWidth As Double = 792 - 2 * 54
        Friend Const PageHeight As Double = 612 - 2 * 72
        Friend Const EmbeddedWidth As Double = 360
        Friend Const EmbeddedHeight As Double = 216

        Friend App As Application
        Friend Book As Workbook
        Friend Container As ChartObject
        Friend SheetName As String
        Friend SeriesList As New List(Of Series)
        Private _hasTitle As Boolean
        Private ValueAxis, CategoryAxis As Axis
        Private Title As ChartTitle
        Private Area As ChartArea
        Private Plot As PlotArea
        Private Lgd As Legend
        Private ReadOnly ShapeList As New Shapes()

        Public Property ChartType As Object
        Public Property HasLegend As Boolean = True
        ''' <summary>
        ''' Stored only. The series' numbers and the axis scale still take in cells of hidden rows
        ''' and columns, which Excel leaves out of the chart while this is True.
        ''' </summary>
        Public Property PlotVisibleOnly As Boolean = True

        ''' <summary>A new chart sheet of book.</summary>
        Friend Sub New(ByVal book As Workbook)
            Me.New(book.App)
            Me.Book = book
        End Sub

        Friend Sub New(ByVal app As Application)
            Me.App = app
            ValueAxis = New Axis(Me, XlAxisType.xlValue)
            CategoryAxis = New Axis(Me, XlAxisType.xlCategory)
            Title = New ChartTitle(Me)
            Area = New ChartArea(Me)
            Plot = New PlotArea(Me)
            Lgd = New Legend(Me)
        End Sub

        ''' <summary>The sheet name of a chart sheet; "Sheet Chart n" for an embedded chart.</summary>
        Public Property Name As String
            Get
                Return SheetName
            End Get
            Set(ByVal value As String)
                If Book IsNot Nothing Then Book.CheckName(Me, value)
                SheetName = value
            End Set
        End Property

        ''' <summary>Turning the title off drops its text.</summary>
        Public Property HasTitle As Boolean
            Get
                Return _hasTitle
            End Get
            Set(ByVal value As Boolean)
                _hasTitle = value
                If Not value Then Title.Text = ""
            End Set
        End Property

        Public Function SeriesCollection() As SeriesCollection
            Return New SeriesCollection(Me)
        End Function

        ''' <summary>
        ''' AxisGroup is ignored, and any type but xlValue gives the category axis, xlSeriesAxis
        ''' included. Excel keeps separate primary and secondary axes and has no series axis on a
        ''' 2-D chart.
        ''' </summary>
        Public Function Axes(ByVal Type As XlAxisType, Optional ByVal AxisGroup As Object = Nothing) As Axis
            Return If(Type = XlAxisType.xlValue, ValueAxis, CategoryAxis)
        End Function

        Public ReadOnly Property ChartTitle As ChartTitle
            Get
                Return Title
            End Get
        End Property

        Public ReadOnly Property ChartArea As ChartArea
            Get
                Return Area
            End Get
        End Property

        Public ReadOnly Property PlotArea As PlotArea
            Get
                Return Plot
            End Get
        End Property

        Public ReadOnly Property Legend As Legend
            Get
                Return Lgd
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes
            Get
                Return ShapeList
            End Get
        End Property

        ''' <summary>
        ''' Moves a chart sheet onto the worksheet named Name: the sheet leaves the workbook, the
        ''' chart becomes that worksheet's last shape and ChartObject, and the worksheet becomes
        ''' active.
        ''' </summary>
        Public Function Location(ByVal Where As XlChartLocation, Optional ByVal Name As Object = Nothing) As Chart
            Dim wb As Workbook = Book
            Dim sheet As _Worksheet = DirectCast(wb.Sheets.Item(Name), _Worksheet)
            wb.RemoveSheet(Me)
            sheet.ShapeList.Add(New ChartObject(sheet, DirectCast(Me, Chart)))
            wb.Active = sheet
            Return DirectCast(Me, Chart)
        End Function

        Public Sub Delete()
            Book.RemoveSheet(Me)
        End Sub

        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
            If Book IsNot Nothing Then Book.Active = Me
        End Sub

        ''' <summary>A separate chart with the same series, axes, titles and layout (for the clipboard).</summary>
        Friend Function CopyChart() As Chart
            Dim c As New Chart(App)
            c.ChartType = ChartType
            c.HasLegend = HasLegend
            c.PlotVisibleOnly = PlotVisibleOnly
            c._hasTitle = _hasTitle
            For Each s As Series In SeriesList
                c.SeriesList.Add(s.CopyFor(c))
            Next
            c.ValueAxis = ValueAxis.CopyFor(c)
            c.CategoryAxis = CategoryAxis.CopyFor(c)
            c.Title = Title.CopyFor(c)
            c.Area = Area.CopyFor(c)
            c.Plot = Plot.CopyFor(c)
            c.Lgd = Lgd.CopyFor(c)
            Return c
        End Function
    End Class

    Public Class Chart
        Inherits _Chart

        Friend Sub New(ByVal book As Workbook)
            MyBase.New(book)
        End Sub

        Friend Sub New(ByVal app As Application)
            MyBase.New(app)
        End Sub
    End Class

    ''' <summary>Shallow copies through Object.MemberwiseClone, for copying a chart's parts.</summary>
    Friend Module Cloning
        Private ReadOnly CloneMethod As MethodInfo = GetType(Object).GetMethod("MemberwiseClone", BindingFlags.Instance Or BindingFlags.NonPublic)

        Function Dup(Of T As Class)(ByVal x As T) As T
            If x Is Nothing Then Return Nothing
            Return DirectCast(CloneMethod.Invoke(x, Nothing), T)
        End Function
    End Module

    Public Class SeriesCollection
        Implements IEnumerable

        Private ReadOnly Chart As _Chart

        Friend Sub New(ByVal chart As _Chart)
            Me.Chart = chart
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Chart.SeriesList.Count
            End Get
        End Property

        ''' <summary>
        ''' Takes only a 1-based number; a series name fails the CInt conversion here, whereas
        ''' Excel's Item also accepts the series' name.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Series
            Get
                Return Chart.SeriesList(CInt(Index) - 1)
            End Get
        End Property

        Public Function NewSeries() As Series
            Dim s As New Series(Chart)
            Chart.SeriesList.Add(s)
            Return s
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Chart.SeriesList.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' A series. Values and XValues take a Range (read when asked, as Excel links them) or an
    ''' array of numbers; read back they give a 1-based array of the values.
    ''' </summary>
    Public Class Series
        Friend Chart As _Chart
        Friend LegendDeleted As Boolean
        Friend TrendList As New List(Of Trendline)
        Private _name As String
        Private _values As Object
        Private _xvalues As Object
        Private _border As Border

        Public Property MarkerBackgroundColorIndex As Object
        Public Property MarkerForegroundColorIndex As Object
        Public Property MarkerBackgroundColor As Object
        Public Property MarkerForegroundColor As Object
        Public Property MarkerStyle As Object
        Public Property MarkerSize As Object
        Public Property Smooth As Object
        Public Property Shadow As Object

        Friend Sub New(ByVal chart As _Chart)
            Me.Chart = chart
        End Sub

        ''' <summary>Excel's default is "Series" and the series' place in the chart.</summary>
        Public Property Name As String
            Get
                If _name Is Nothing Then Return "Series" & (Chart.SeriesList.IndexOf(Me) + 1)
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Public Property Values As Object
            Get
                Return Listing(_values)
            End Get
            Set(ByVal value As Object)
                _values = value
            End Set
        End Property

        Public Property XValues As Object
            Get
                Return Listing(_xvalues)
            End Get
            Set(ByVal value As Object)
                _xvalues = value
            End Set
        End Property

        Private Shared Function Items(ByVal source As Object) As List(Of Object)
            Dim list As New List(Of Object)
            If TypeOf source Is Range Then
                Dim r As Range = DirectCast(source, Range)
                For row As Integer = r.R1 To r.R2
                    For col As Integer = r.C1 To r.C2
                        list.Add(r.Sheet.GetCell(row, col))
                    Next
                Next
            ElseIf TypeOf source Is Array Then
                For Each v As Object In DirectCast(source, Array)
                    list.Add(v)
                Next
            End If
            Return list
        End Function

        Private Shared Function Listing(ByVal source As Object) As Array
            Dim list As List(Of Object) = Items(source)
            Dim a As Array = Array.CreateInstance(GetType(Object), New Integer() {list.Count}, New Integer() {1})
            For i As Integer = 0 To list.Count - 1
                a.SetValue(list(i), i + 1)
            Next
            Return a
        End Function

        ''' <summary>The numbers among the values (or the x values); text and empty cells are left out.</summary>
        Friend Function Numbers(ByVal x As Boolean) As List(Of Double)
            Dim list As New List(Of Double)
            For Each v As Object In Items(If(x, _xvalues, _values))
                If TypeOf v Is String Or v Is Nothing Then Continue For
                If IsNumeric(v) Then list.Add(CDbl(v))
            Next
            Return list
        End Function

        Public ReadOnly Property Border As Border
            Get
                If _border Is Nothing Then _border = New Border()
                Return _border
            End Get
        End Property

        Public Function Trendlines() As Trendlines
            Return New Trendlines(Me)
        End Function

        Public Sub Delete()
            Chart.SeriesList.Remove(Me)
        End Sub

        Friend Function CopyFor(ByVal chart As _Chart) As Series
            Dim c As Series = Dup(Me)
            c.Chart = chart
            c._border = Dup(_border)
            c.TrendList = New List(Of Trendline)
            For Each t As Trendline In TrendList
                c.TrendList.Add(t.CopyFor(c))
            Next
            Return c
        End Function
    End Class

    Public Class Trendlines
        Private ReadOnly Series As Series

        Friend Sub New(ByVal series As Series)
            Me.Series = series
        End Sub

        ''' <summary>
        ''' Only the type is taken. Excel's Add also accepts order, period, forward and backward
        ''' forecast, intercept, equation, R-squared and name.
        ''' </summary>
        Public Function Add(Optional ByVal Type As XlTrendlineType = XlTrendlineType.xlLinear) As Trendline
            Dim t As New Trendline(Series)
            t.Type = Type
            Series.TrendList.Add(t)
            Return t
        End Function
    End Class

    Public Class Trendline
        Friend Series As Series
        Friend LegendDeleted As Boolean
        Private _border As Border
        Private _label As DataLabel

        Friend Type As XlTrendlineType
        Public Property DisplayEquation As Boolean
        Public Property DisplayRSquared As Boolean
        Public Property InterceptIsAuto As Boolean = True
        Public Property Intercept As Double

        Friend Sub New(ByVal series As Series)
            Me.Series = series
        End Sub

        Public ReadOnly Property Border As Border
            Get
                If _border Is Nothing Then _border = New Border()
                Return _border
            End Get
        End Property

        Public ReadOnly Property DataLabel As DataLabel
            Get
                If _label Is Nothing Then _label = New DataLabel()
                Return _label
            End Get
        End Property

        Friend Function CopyFor(ByVal series As Series) As Trendline
            Dim c As Trendline = Dup(Me)
            c.Series = series
            c._border = Dup(_border)
            c._label = If(_label Is Nothing, Nothing, _label.Copy())
            Return c
        End Function
    End Class

    Public Class DataLabel
        Private _font As Font
        Private _interior As Interior

        Public Property Text As String = ""
        Public Property Top As Double
        Public Property Left As Double

        Public ReadOnly Property Characters(Optional ByVal Start As Object = Nothing, Optional ByVal Length As Object = Nothing) As Characters
            Get
                Return New Characters(Function() Text, Sub(t) Text = t, Start, Length)
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                If _font Is Nothing Then _font = New Font()
                Return _font
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                If _interior Is Nothing Then _interior = New Interior()
                Return _interior
            End Get
        End Property

        Friend Function Copy() As DataLabel
            Dim c As DataLabel = Dup(Me)
            c._font = Dup(_font)
            c._interior = Dup(_interior)
            Return c
        End Function
    End Class

    ''' <summary>
    ''' An axis. MinimumScale and MaximumScale read back what was set, or else Excel's automatic
    ''' scale worked out from the chart's series (values for the value axis, x values for the
    ''' category axis).
    ''' </summary>
    Public Class Axis
        Friend Chart As _Chart
        Private ReadOnly Type As XlAxisType
        Private _min As Double?
        Private _max As Double?
        Private _title As AxisTitle
        Private _tickLabels As TickLabels
        Private _border As Border

        Public Property HasTitle As Boolean
        Public Property HasMajorGridlines As Boolean
        Public Property Width As Double = 20
        Public Property Left As Double
        Public Property Top As Double

        Friend Sub New(ByVal chart As _Chart, ByVal type As XlAxisType)
            Me.Chart = chart
            Me.Type = type
            HasMajorGridlines = (type = XlAxisType.xlValue)
            _title = New AxisTitle(Me)
        End Sub

        Public Property MinimumScale As Double
            Get
                Dim lo, hi As Double
                Scale(lo, hi)
                Return lo
            End Get
            Set(ByVal value As Double)
                _min = value
            End Set
        End Property

        Public Property MaximumScale As Double
            Get
                Dim lo, hi As Double
                Scale(lo, hi)
                Return hi
            End Get
            Set(ByVal value As Double)
                _max = value
            End Set
        End Property

        ''' <summary>
        ''' Excel's rule: the axis starts at 0 when the data are all positive and the smallest is
        ''' at most 5/6 of the largest (ends at 0 likewise for negative data); otherwise the data
        ''' range widened by 5% is rounded out to the major unit, which is 0.2, 0.5 or 1 times a
        ''' power of ten, giving 5 to 10 divisions. No data gives 0 to 1.
        ''' </summary>
        Private Sub Scale(ByRef lo As Double, ByRef hi As Double)
            Dim nums As New List(Of Double)
            For Each s As Series In Chart.SeriesList
                nums.AddRange(s.Numbers(Type = XlAxisType.xlCategory))
            Next
            Dim dmin As Double = 0, dmax As Double = 1
            If nums.Count > 0 Then
                dmin = nums.Min()
                dmax = nums.Max()
            End If
            Dim zeroLo As Boolean = dmin >= 0 And dmin <= dmax * 5 / 6
            Dim zeroHi As Boolean = dmax <= 0 And dmax >= dmin * 5 / 6
            If zeroLo Then dmin = 0
            If zeroHi Then dmax = 0
            If _min.HasValue Then dmin = _min.Value
            If _max.HasValue Then dmax = _max.Value
            Dim span As Double = dmax - dmin
            If span <= 0 Then span = If(dmax = 0, 1, Math.Abs(dmax))
            Dim p As Double = 10 ^ Math.Floor(Math.Log10(span))
            Dim f As Double = span / p
            Dim unit As Double = If(f <= 2, 0.2 * p, If(f <= 5, 0.5 * p, p))
            lo = If(_min.HasValue Or zeroLo, dmin, Math.Round(Math.Floor((dmin - 0.05 * span) / unit) * unit, 10))
            hi = If(_max.HasValue Or zeroHi Or nums.Count = 0, dmax, Math.Round(Math.Ceiling((dmax + 0.05 * span) / unit) * unit, 10))
        End Sub

        Public ReadOnly Property AxisTitle As AxisTitle
            Get
                Return _title
            End Get
        End Property

        Public ReadOnly Property TickLabels As TickLabels
            Get
                If _tickLabels Is Nothing Then _tickLabels = New TickLabels()
                Return _tickLabels
            End Get
        End Property

        Public ReadOnly Property Border As Border
            Get
                If _border Is Nothing Then _border = New Border()
                Return _border
            End Get
        End Property

        Friend Function CopyFor(ByVal chart As _Chart) As Axis
            Dim c As Axis = Dup(Me)
            c.Chart = chart
            c._title = _title.CopyFor(c)
            c._tickLabels = If(_tickLabels Is Nothing, Nothing, _tickLabels.Copy())
            c._border = Dup(_border)
            Return c
        End Function

        Friend ReadOnly Property IsValue As Boolean
            Get
                Return Type = XlAxisType.xlValue
            End Get
        End Property
    End Class

    Public Class TickLabels
        Private _font As Font

        Public ReadOnly Property Font As Font
            Get
                If _font Is Nothing Then _font = New Font()
                Return _font
            End Get
        End Property

        Friend Function Copy() As TickLabels
            Dim c As TickLabels = Dup(Me)
            c._font = Dup(_font)
            Return c
        End Function
    End Class

    ''' <summary>
    ''' An axis title. Until placed, the value-axis title sits at mid-height and the category-axis
    ''' title 20 points above the bottom of the chart area.
    ''' </summary>
    Public Class AxisTitle
        Private Axis As Axis
        Private _font As Font
        Private _top As Double?
        Private _width As Double?

        Public Property Text As String = ""
        Public Property Left As Double

        Friend Sub New(ByVal axis As Axis)
            Me.Axis = axis
        End Sub

        Public ReadOnly Property Characters(Optional ByVal Start As Object = Nothing, Optional ByVal Length As Object = Nothing) As Characters
            Get
                Return New Characters(Function() Text, Sub(t) Text = t, Start, Length)
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                If _font Is Nothing Then _font = New Font()
                Return _font
            End Get
        End Property

        Public Property Top As Double
            Get
                If _top.HasValue Then Return _top.Value
                Dim h As Double = Axis.Chart.ChartArea.Height
                Return If(Axis.IsValue, h / 2, h - 20)
            End Get
            Set(ByVal value As Double)
                _top = value
            End Set
        End Property

        ''' <summary>Until set, about 5 points a character of the text.</summary>
        Public Property Width As Double
            Get
                Return If(_width.HasValue, _width.Value, 5 * Text.Length)
            End Get
            Set(ByVal value As Double)
                _width = value
            End Set
        End Property

        Friend Function CopyFor(ByVal axis As Axis) As AxisTitle
            Dim c As AxisTitle = Dup(Me)
            c.Axis = axis
            c._font = Dup(_font)
            Return c
        End Function
    End Class

    Public Class ChartTitle
        Private Chart As _Chart
        Private _font As Font

        Public Property Text As String = ""
        Public Property Left As Double
        Public Property Top As Double = 4
        Public Property HorizontalAlignment As Object
        Public Property VerticalAlignment As Object

        Friend Sub New(ByVal chart As _Chart)
            Me.Chart = chart
        End Sub

        Public ReadOnly Property Characters(Optional ByVal Start As Object = Nothing, Optional ByVal Length As Object = Nothing) As Characters
            Get
                Return New Characters(Function() Text, Sub(t) Text = t, Start, Length)
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                If _font Is Nothing Then _font = New Font()
                Return _font
            End Get
        End Property

        Friend Function CopyFor(ByVal chart As _Chart) As ChartTitle
            Dim c As ChartTitle = Dup(Me)
            c.Chart = chart
            c._font = Dup(_font)
            Return c
        End Function
    End Class

    ''' <summary>The whole chart: a chart sheet's page, or the size of its ChartObject.</summary>
    Public Class ChartArea
        Private Chart As _Chart
        Private _border As Border
        Private _interior As Interior

        Public Property Left As Double
        Public Property AutoScaleFont As Object

        Friend Sub New(ByVal chart As _Chart)
            Me.Chart = chart
        End Sub

        ''' <summary>
        ''' Read-only here, being the chart sheet's page or the container's size, whereas Excel also
        ''' lets ChartArea.Width and Height be set.
        ''' </summary>
        Public ReadOnly Property Width As Double
            Get
                If Chart.Container IsNot Nothing Then Return Chart.Container.Width
                Return _Chart.PageWidth
            End Get
        End Property

        Public ReadOnly Property Height As Double
            Get
                If Chart.Container IsNot Nothing Then Return Chart.Container.Height
                Return _Chart.PageHeight
            End Get
        End Property

        ''' <summary>Puts a copy of the chart, with its size, on the clipboard.</summary>
        Public Function Copy() As Object
            Chart.App.ClipRange = Nothing
            Chart.App.ClipChart = Chart.CopyChart()
            Chart.App.ClipWidth = Width
            Chart.App.ClipHeight = Height
            Return True
        End Function

        Public Function [Select]() As Object
            Chart.Select()
            Return True
        End Function

        Public ReadOnly Property Border As Border
            Get
                If _border Is Nothing Then _border = New Border()
                Return _border
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                If _interior Is Nothing Then _interior = New Interior()
                Return _interior
            End Get
        End Property

        Friend Function CopyFor(ByVal chart As _Chart) As ChartArea
            Dim c As ChartArea = Dup(Me)
            c.Chart = chart
            c._border = Dup(_border)
            c._interior = Dup(_interior)
            Return c
        End Function
    End Class

    ''' <summary>The plot area; until placed it takes the chart area less 8% a side and 20% below.</summary>
    Public Class PlotArea
        Private Chart As _Chart
        Private _left, _top, _width, _height As Double?
        Private _border As Border
        Private _interior As Interior

        Friend Sub New(ByVal chart As _Chart)
            Me.Chart = chart
        End Sub

        Public Property Left As Double
            Get
                Return If(_left.HasValue, _left.Value, 0.08 * Chart.ChartArea.Width)
            End Get
            Set(ByVal value As Double)
                _left = value
            End Set
        End Property

        Public Property Top As Double
            Get
                Return If(_top.HasValue, _top.Value, 0.08 * Chart.ChartArea.Height)
            End Get
            Set(ByVal value As Double)
                _top = value
            End Set
        End Property

        Public Property Width As Double
            Get
                Return If(_width.HasValue, _width.Value, 0.84 * Chart.ChartArea.Width)
            End Get
            Set(ByVal value As Double)
                _width = value
            End Set
        End Property

        Public Property Height As Double
            Get
                Return If(_height.HasValue, _height.Value, 0.72 * Chart.ChartArea.Height)
            End Get
            Set(ByVal value As Double)
                _height = value
            End Set
        End Property

        Public ReadOnly Property Border As Border
            Get
                If _border Is Nothing Then _border = New Border()
                Return _border
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                If _interior Is Nothing Then _interior = New Interior()
                Return _interior
            End Get
        End Property

        Friend Function CopyFor(ByVal chart As _Chart) As PlotArea
            Dim c As PlotArea = Dup(Me)
            c.Chart = chart
            c._border = Dup(_border)
            c._interior = Dup(_interior)
            Return c
        End Function
    End Class

    ''' <summary>The legend; until placed it sits at the right, mid-height.</summary>
    Public Class Legend
        Private Chart As _Chart
        Private _left, _top As Double?
        Private _border As Border
        Private _font As Font

        ''' <summary>
        ''' Position is only stored and Left and Top keep their values, whereas Excel moves the
        ''' legend when Position is set.
        ''' </summary>
        Public Property Position As Object
        ''' <summary>
        ''' Fixed default size; Excel sizes the legend to fit its entries.
        ''' </summary>
        Public Property Width As Double = 75
        Public Property Height As Double = 40

        Friend Sub New(ByVal chart As _Chart)
            Me.Chart = chart
        End Sub

        Public Property Left As Double
            Get
                Return If(_left.HasValue, _left.Value, Chart.ChartArea.Width - Width - 5)
            End Get
            Set(ByVal value As Double)
                _left = value
            End Set
        End Property

        Public Property Top As Double
            Get
                Return If(_top.HasValue, _top.Value, (Chart.ChartArea.Height - Height) / 2)
            End Get
            Set(ByVal value As Double)
                _top = value
            End Set
        End Property

        Public Function LegendEntries() As LegendEntries
            Return New LegendEntries(Chart)
        End Function

        Public ReadOnly Property Border As Border
            Get
                If _border Is Nothing Then _border = New Border()
                Return _border
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                If _font Is Nothing Then _font = New Font()
                Return _font
            End Get
        End Property

        Friend Function CopyFor(ByVal chart As _Chart) As Legend
            Dim c As Legend = Dup(Me)
            c.Chart = chart
            c._border = Dup(_border)
            c._font = Dup(_font)
            Return c
        End Function
    End Class

    ''' <summary>The legend's entries as Excel lists them: one a series, then one a trendline; deleted ones left out.</summary>
    Public Class LegendEntries
        Private ReadOnly List As New List(Of LegendEntry)

        Friend Sub New(ByVal chart As _Chart)
            For Each s As Series In chart.SeriesList
                If Not s.LegendDeleted Then List.Add(New LegendEntry(s))
            Next
            For Each s As Series In chart.SeriesList
                For Each t As Trendline In s.TrendList
                    If Not t.LegendDeleted Then List.Add(New LegendEntry(t))
                Next
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As LegendEntry
            Get
                Return List(CInt(Index) - 1)
            End Get
        End Property
    End Class

    Public Class LegendEntry
        Private ReadOnly Target As Object

        Friend Sub New(ByVal target As Object)
            Me.Target = target
        End Sub

        ''' <summary>Takes the series' or trendline's entry out of the legend.</summary>
        Public Sub Delete()
            If TypeOf Target Is Series Then
                DirectCast(Target, Series).LegendDeleted = True
            Else
                DirectCast(Target, Trendline).LegendDeleted = True
            End If
        End Sub
    End Class

End Namespace
