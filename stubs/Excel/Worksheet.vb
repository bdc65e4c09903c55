' Stand-in for Excel's Worksheet, Range, PageSetup, Shapes, Shape and ChartObjects objects
' (Microsoft.Office.Interop.Excel). A worksheet keeps its cell values in a dictionary keyed by row
' and column, and its shapes (embedded charts, text boxes) in a list.

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>A worksheet: cell values, the active cell, page setup and shapes.</summary>
    Public Class _Worksheet
        Friend Const MaxRow As Integer = 1048576
        Friend Const MaxCol As Integer = 16384
        ' Excel's default cell size in points, used to place pasted and moved charts.
        Friend Const ColumnWidth As Double = 48
        Friend Const RowHeight As Double = 12.75

        Friend Book As Workbook
        Friend SheetName As String
        Friend Cells As New Dictionary(Of Long, Object)
        Friend ActRow As Integer = 1, ActCol As Integer = 1
        Friend ShapeList As New Shapes()
        Private ReadOnly _pageSetup As New PageSetup()

        Friend Sub New(ByVal book As Workbook)
            Me.Book = book
        End Sub

        Public Property Name As String
            Get
                Return SheetName
            End Get
            Set(ByVal value As String)
                Book.CheckName(Me, value)
                SheetName = value
            End Set
        End Property

        Public Property Visible As Object = True

        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return _pageSetup
            End Get
        End Property

        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Dim r As Range = AsRange(Cell1)
                If Cell2 Is Nothing Then Return r
                Dim r2 As Range = AsRange(Cell2)
                Return New Range(Me, Math.Min(r.R1, r2.R1), Math.Min(r.C1, r2.C1), Math.Max(r.R2, r2.R2), Math.Max(r.C2, r2.C2))
            End Get
        End Property

        Private Function AsRange(ByVal cell As Object) As Range
            If TypeOf cell Is Range Then Return DirectCast(cell, Range)
            Return Address.Parse(Me, CStr(cell))
        End Function

        ''' <summary>The rectangle from the first to the last row and column holding a value (A1 when empty).</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                ' Only cells holding a value count here; Excel's UsedRange also takes in cells
                ' that carry only formatting.
                If Cells.Count = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Dim r1 As Integer = MaxRow, c1 As Integer = MaxCol, r2 As Integer = 1, c2 As Integer = 1
                For Each k As Long In Cells.Keys
                    Dim r As Integer = KeyRow(k), c As Integer = KeyCol(k)
                    r1 = Math.Min(r1, r) : r2 = Math.Max(r2, r)
                    c1 = Math.Min(c1, c) : c2 = Math.Max(c2, c)
                Next
                Return New Range(Me, r1, c1, r2, c2)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, MaxRow, MaxCol, Global.Microsoft.Office.Interop.Excel.Range.Kinds.Columns)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, 1, 1, MaxRow, MaxCol, Global.Microsoft.Office.Interop.Excel.Range.Kinds.Rows)
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes
            Get
                Return ShapeList
            End Get
        End Property

        Public Function ChartObjects() As ChartObjects
            Return New ChartObjects(ShapeList)
        End Function

        Public Function ChartObjects(ByVal Index As Object) As ChartObject
            Return New ChartObjects(ShapeList).Item(Index)
        End Function

        ''' <summary>Pastes a copied chart as a new embedded chart, the sheet's last shape, at the active cell.</summary>
        Public Sub Paste(Optional ByVal Destination As Object = Nothing, Optional ByVal Link As Object = Nothing)
            ' Destination and Link are ignored and a copied range pastes nothing here, while
            ' Excel's Worksheet.Paste also pastes ranges and pastes at Destination when one is
            ' given.
            Dim app As Application = Book.App
            If app.ClipChart Is Nothing Then Return
            Dim co As New ChartObject(Me, app.ClipChart.CopyChart())
            co.Width = app.ClipWidth
            co.Height = app.ClipHeight
            ShapeList.Add(co)
        End Sub

        Public Sub Move(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
            Book.MoveSheet(Me, Before, After)
        End Sub

        Public Sub Activate()
            Book.Active = Me
        End Sub

        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
            Book.Active = Me
        End Sub

        Friend Shared Function Key(ByVal row As Integer, ByVal col As Integer) As Long
            Return CLng(row) * 65536 + col
        End Function

        Friend Shared Function KeyRow(ByVal k As Long) As Integer
            Return CInt(k \ 65536)
        End Function

        Friend Shared Function KeyCol(ByVal k As Long) As Integer
            Return CInt(k Mod 65536)
        End Function

        Friend Function GetCell(ByVal row As Integer, ByVal col As Integer) As Object
            Dim v As Object = Nothing
            Cells.TryGetValue(Key(row, col), v)
            Return v
        End Function

        ''' <summary>Nothing or "" empties the cell; numbers are kept as Double, as Excel keeps them.</summary>
        Friend Sub SetCell(ByVal row As Integer, ByVal col As Integer, ByVal value As Object)
            If value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value) = "") Then
                Cells.Remove(Key(row, col))
            ElseIf TypeOf value Is Byte Or TypeOf value Is Short Or TypeOf value Is Integer Or TypeOf value Is Long _
                Or TypeOf value Is Single Or TypeOf value Is Decimal Then
                Cells(Key(row, col)) = CDbl(value)
            Else
                ' Text is kept as given, so "12" stays a string, whereas Excel reads a string
                ' written to Value as it reads typing and stores the number 12.
                Cells(Key(row, col)) = value
            End If
        End Sub
    End Class

    Public Class Worksheet
        Inherits _Worksheet

        Friend Sub New(ByVal book As Workbook)
            MyBase.New(book)
        End Sub
    End Class

    ''' <summary>Reads A1-style addresses: "B7", "$B$7", "A1:D9", "1:2" (whole rows), "C:D" (whole columns), "B3:B4:B12".</summary>
    Friend Module Address
        Function Parse(ByVal sheet As _Worksheet, ByVal text As String) As Range
            Dim r1 As Integer = Integer.MaxValue, c1 As Integer = Integer.MaxValue, r2 As Integer = 0, c2 As Integer = 0
            ' Letters alone such as "C" give a whole column here, and references past XFD or row
            ' 1048576 are accepted; Excel rejects both. Excel also accepts sheet-qualified
            ' addresses, which throw here.
            For Each part As String In text.Replace("$", "").ToUpperInvariant().Split(":"c)
                Dim letters As Integer = 0
                While letters < part.Length AndAlso Char.IsLetter(part(letters))
                    letters += 1
                End While
                Dim col As Integer = 0
                For i As Integer = 0 To letters - 1
                    col = col * 26 + (AscW(part(i)) - 64)
                Next
                Dim row As Integer = 0
                If (letters = 0 And part.Length = 0) OrElse (letters < part.Length AndAlso Not Integer.TryParse(part.Substring(letters), row)) Then
                    Throw New COMException("Exception from HRESULT: 0x800A03EC", &H800A03EC)
                End If
                If letters = 0 Then
                    c1 = 1 : c2 = _Worksheet.MaxCol
                Else
                    c1 = Math.Min(c1, col) : c2 = Math.Max(c2, col)
                End If
                If row = 0 Then
                    r1 = 1 : r2 = _Worksheet.MaxRow
                Else
                    r1 = Math.Min(r1, row) : r2 = Math.Max(r2, row)
                End If
            Next
            Return New Range(sheet, r1, c1, r2, c2)
        End Function
    End Module

    ''' <summary>
    ''' A rectangle of cells R1:C1 to R2:C2 of one worksheet. As the Rows or Columns of a range it
    ''' counts and indexes by row or by column.
    ''' </summary>
    Public Class Range
        Friend Enum Kinds
            Cells
            Rows
            Columns
        End Enum

        Friend Sheet As _Worksheet
        Friend R1, C1, R2, C2 As Integer
        Friend Kind As Kinds
        ''' <summary>
        ''' Font, Interior, Borders and the format properties belong to this Range object, so
        ''' another Range for the same cells does not see them, unlike Excel, where formatting
        ''' belongs to the cells.
        ''' </summary>
        Private _font As Font
        Private _interior As Interior
        Private _borders As Borders

        Public Property MergeCells As Object
        Public Property HorizontalAlignment As Object
        Public Property NumberFormat As Object

        Friend Sub New(ByVal sheet As _Worksheet, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, Optional ByVal kind As Kinds = Kinds.Cells)
            Me.Sheet = sheet
            Me.R1 = r1 : Me.C1 = c1 : Me.R2 = r2 : Me.C2 = c2
            Me.Kind = kind
        End Sub

        ''' <summary>
        ''' One cell gives its value (Nothing when empty); more give a 2-D Object array with
        ''' 1-based bounds (row, column), as Excel does. Set: a scalar fills every cell, a 2-D
        ''' array fills the cells from the top-left.
        ''' </summary>
        Public Property Value As Object
            Get
                If R1 = R2 And C1 = C2 Then Return Sheet.GetCell(R1, C1)
                Dim a As Array = Array.CreateInstance(GetType(Object), New Integer() {R2 - R1 + 1, C2 - C1 + 1}, New Integer() {1, 1})
                For r As Integer = R1 To R2
                    For c As Integer = C1 To C2
                        a.SetValue(Sheet.GetCell(r, c), r - R1 + 1, c - C1 + 1)
                    Next
                Next
                Return a
            End Get
            Set(ByVal value As Object)
                ' A smaller 2-D array leaves the remaining cells untouched, where Excel fills them
                ' with #N/A; a 1-D array reaches the last branch and is stored whole in each cell,
                ' where Excel spreads it along the row.
                If TypeOf value Is Array AndAlso DirectCast(value, Array).Rank = 2 Then
                    Dim a As Array = DirectCast(value, Array)
                    Dim rows As Integer = Math.Min(R2 - R1 + 1, a.GetLength(0))
                    Dim cols As Integer = Math.Min(C2 - C1 + 1, a.GetLength(1))
                    For i As Integer = 0 To rows - 1
                        For j As Integer = 0 To cols - 1
                            Sheet.SetCell(R1 + i, C1 + j, a.GetValue(a.GetLowerBound(0) + i, a.GetLowerBound(1) + j))
                        Next
                    Next
                ElseIf value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value) = "") Then
                    ' Empties the cells: through the rectangle when it is small, else through the stored cells.
                    If CLng(R2 - R1 + 1) * (C2 - C1 + 1) <= Sheet.Cells.Count Then
                        For r As Integer = R1 To R2
                            For c As Integer = C1 To C2
                                Sheet.Cells.Remove(_Worksheet.Key(r, c))
                            Next
                        Next
                    Else
                        For Each k As Long In New List(Of Long)(Sheet.Cells.Keys)
                            If Contains(_Worksheet.KeyRow(k), _Worksheet.KeyCol(k)) Then Sheet.Cells.Remove(k)
                        Next
                    End If
                Else
                    For r As Integer = R1 To R2
                        For c As Integer = C1 To C2
                            Sheet.SetCell(r, c, value)
                        Next
                    Next
                End If
            End Set
        End Property

        ''' <summary>No formulas here: a formula written is kept as the cell's value.</summary>
        Public Property FormulaR1C1 As Object
            Get
                Return Value
            End Get
            Set(ByVal value As Object)
                Me.Value = value
            End Set
        End Property

        Private Function Contains(ByVal row As Integer, ByVal col As Integer) As Boolean
            Return row >= R1 And row <= R2 And col >= C1 And col <= C2
        End Function

        ''' <summary>
        ''' Item(row, column) is a cell counted from the range's top-left. Item(n) is the n-th row
        ''' of Rows, the n-th column of Columns, or the n-th cell row by row. Setting an item sets
        ''' its value.
        ''' </summary>
        Default Public Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Object
            Get
                Dim n As Integer = CInt(RowIndex)
                If ColumnIndex IsNot Nothing Then
                    Dim r As Integer = R1 + n - 1, c As Integer = C1 + CInt(ColumnIndex) - 1
                    Return New Range(Sheet, r, c, r, c)
                End If
                Select Case Kind
                    Case Kinds.Rows
                        Return New Range(Sheet, R1 + n - 1, C1, R1 + n - 1, C2, Kinds.Rows)
                    Case Kinds.Columns
                        Return New Range(Sheet, R1, C1 + n - 1, R2, C1 + n - 1, Kinds.Columns)
                    Case Else
                        Dim w As Integer = C2 - C1 + 1
                        Dim r As Integer = R1 + (n - 1) \ w, c As Integer = C1 + (n - 1) Mod w
                        Return New Range(Sheet, r, c, r, c)
                End Select
            End Get
            Set(ByVal value As Object)
                DirectCast(Item(RowIndex, ColumnIndex), Range).Value = value
            End Set
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Select Case Kind
                    Case Kinds.Rows
                        Return R2 - R1 + 1
                    Case Kinds.Columns
                        Return C2 - C1 + 1
                    Case Else
                        Return (R2 - R1 + 1) * (C2 - C1 + 1)
                End Select
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, Kinds.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, Kinds.Columns)
            End Get
        End Property

        Public Function Resize(Optional ByVal RowSize As Object = Nothing, Optional ByVal ColumnSize As Object = Nothing) As Range
            Dim rows As Integer = If(RowSize Is Nothing, R2 - R1 + 1, CInt(RowSize))
            Dim cols As Integer = If(ColumnSize Is Nothing, C2 - C1 + 1, CInt(ColumnSize))
            Return New Range(Sheet, R1, C1, R1 + rows - 1, C1 + cols - 1)
        End Function

        ''' <summary>
        ''' Only the top-left cell becomes active, and the sheet is not checked; Excel selects the
        ''' whole range and fails when its sheet is not the active one.
        ''' </summary>
        Public Function [Select]() As Object
            Sheet.ActRow = R1
            Sheet.ActCol = C1
            Return True
        End Function

        ''' <summary>Puts the range on the clipboard.</summary>
        Public Function Copy(Optional ByVal Destination As Object = Nothing) As Object
            ' Destination is ignored here; Excel copies straight into it when one is given.
            Dim app As Application = Sheet.Book.App
            app.ClipChart = Nothing
            app.ClipRange = Me
            Return True
        End Function

        ''' <summary>
        ''' Pastes the clipboard range over this one, repeating it to fill it. With the Multiply
        ''' operation each cell that holds a number, or text that reads as one, or nothing (taken
        ''' as 0), becomes that number times the copied cell; other text stays as it is.
        ''' </summary>
        Public Function PasteSpecial(Optional ByVal Paste As XlPasteType = XlPasteType.xlPasteAll, Optional ByVal Operation As XlPasteSpecialOperation = XlPasteSpecialOperation.xlPasteSpecialOperationNone, Optional ByVal SkipBlanks As Object = Nothing, Optional ByVal Transpose As Object = Nothing) As Object
            Dim src As Range = Sheet.Book.App.ClipRange
            Dim h As Integer = src.R2 - src.R1 + 1, w As Integer = src.C2 - src.C1 + 1
            ' Only this rectangle is written, so pasting onto one cell fills that cell alone,
            ' where Excel pastes the whole copied block. The block repeats even when the sizes do
            ' not divide evenly, which Excel does only for whole multiples. Paste, SkipBlanks and
            ' Transpose are ignored.
            For r As Integer = R1 To R2
                For c As Integer = C1 To C2
                    Dim s As Object = src.Sheet.GetCell(src.R1 + (r - R1) Mod h, src.C1 + (c - C1) Mod w)
                    If Operation = XlPasteSpecialOperation.xlPasteSpecialOperationMultiply Then
                        Dim target As Object = Sheet.GetCell(r, c)
                        Dim x As Double = 0, y As Double = 0
                        If (target Is Nothing OrElse ReadNumber(target, x)) And ReadNumber(s, y) Then
                            Sheet.SetCell(r, c, x * y)
                        End If
                    Else
                        Sheet.SetCell(r, c, s)
                    End If
                Next
            Next
            Return True
        End Function

        Friend Shared Function ReadNumber(ByVal v As Object, ByRef number As Double) As Boolean
            number = 0
            If v Is Nothing Then Return False
            If TypeOf v Is Double Then
                number = CDbl(v)
                Return True
            End If
            If Not TypeOf v Is String Then Return False
            Dim s As String = CStr(v).Trim()
            For Each ch As Char In s
                If Char.IsLetter(ch) And ch <> "e"c And ch <> "E"c Then Return False
            Next
            Return Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, number)
        End Function

        ''' <summary>
        ''' Replaces What by Replacement in the text of every cell (the whole text with xlWhole).
        ''' A changed cell is read again as Excel reads typing: empty, a number, or text.
        ''' </summary>
        Public Function Replace(ByVal What As Object, ByVal Replacement As Object, Optional ByVal LookAt As Object = Nothing, Optional ByVal SearchOrder As Object = Nothing) As Boolean
            ' What is matched as plain text, where Excel treats * and ? as wildcards and ~ as an
            ' escape; an omitted LookAt means a part match here, while Excel reuses its last
            ' setting.
            Dim find As String = CStr(What), repl As String = CStr(Replacement)
            Dim cmp As StringComparison = StringComparison.OrdinalIgnoreCase
            For Each k As Long In New List(Of Long)(Sheet.Cells.Keys)
                Dim r As Integer = _Worksheet.KeyRow(k), c As Integer = _Worksheet.KeyCol(k)
                If Not Contains(r, c) Then Continue For
                Dim v As Object = Sheet.Cells(k)
                Dim text As String = If(TypeOf v Is Double, CDbl(v).ToString(CultureInfo.InvariantCulture), CStr(v))
                Dim changed As String
                If LookAt IsNot Nothing AndAlso CInt(LookAt) = XlLookAt.xlWhole Then
                    changed = If(String.Equals(text, find, cmp), repl, text)
                Else
                    changed = ReplaceAll(text, find, repl, cmp)
                End If
                If changed = text Then Continue For
                Dim number As Double
                If ReadNumber(changed, number) Then
                    Sheet.SetCell(r, c, number)
                Else
                    Sheet.SetCell(r, c, changed)
                End If
            Next
            Return True
        End Function

        Private Shared Function ReplaceAll(ByVal text As String, ByVal find As String, ByVal repl As String, ByVal cmp As StringComparison) As String
            Dim i As Integer = text.IndexOf(find, cmp)
            While i >= 0
                text = text.Substring(0, i) & repl & text.Substring(i + find.Length)
                i = text.IndexOf(find, i + repl.Length, cmp)
            End While
            Return text
        End Function

        ''' <summary>
        ''' Changes nothing here; Excel's AutoFit resizes the rows or columns to fit and fails on a
        ''' range that is not whole rows or columns.
        ''' </summary>
        Public Function AutoFit() As Object
            Return True
        End Function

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

        Public ReadOnly Property Borders As Borders
            Get
                If _borders Is Nothing Then _borders = New Borders()
                Return _borders
            End Get
        End Property
    End Class

    ''' <summary>Print settings; kept as set.</summary>
    Public Class PageSetup
        Public Property Orientation As Object
        Public Property Zoom As Object = 100
        Public Property TopMargin As Double
        Public Property BottomMargin As Double
        Public Property RightMargin As Double
        Public Property LeftHeader As String = ""
        Public Property RightHeader As String = ""
    End Class

    ''' <summary>The shapes of a worksheet or of a chart, in the order they were added.</summary>
    Public Class Shapes
        Friend List As New List(Of Shape)

        Friend Sub Add(ByVal shape As Shape)
            List.Add(shape)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Shape
            Get
                ' Only a 1-based number works here; Excel also takes a shape's name.
                Return List(CInt(Index) - 1)
            End Get
        End Property

        Public Function AddTextbox(ByVal Orientation As Microsoft.Office.Core.MsoTextOrientation, ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
            Dim s As New Shape()
            s.Left = Left : s.Top = Top : s.Width = Width : s.Height = Height
            List.Add(s)
            Return s
        End Function
    End Class

    ''' <summary>A shape: position and size in points, and the text of a text box.</summary>
    Public Class Shape
        Public Property Top As Double
        Public Property Left As Double
        Public Property Width As Double
        Public Property Height As Double
        Private _textFrame As TextFrame

        ''' <summary>Scales the width by Factor; msoScaleFromBottomRight keeps the right edge, else the left edge stays.</summary>
        Public Sub ScaleWidth(ByVal Factor As Single, ByVal RelativeToOriginalSize As Microsoft.Office.Core.MsoTriState, Optional ByVal Scale As Object = Nothing)
            Dim w As Double = Width * Factor
            Left += (Width - w) * Shift(Scale)
            Width = w
        End Sub

        Public Sub ScaleHeight(ByVal Factor As Single, ByVal RelativeToOriginalSize As Microsoft.Office.Core.MsoTriState, Optional ByVal Scale As Object = Nothing)
            Dim h As Double = Height * Factor
            Top += (Height - h) * Shift(Scale)
            Height = h
        End Sub

        ''' <summary>
        ''' msoScaleFromMiddle is treated as top-left here (shift 0), where Excel keeps the centre
        ''' fixed: width 100 scaled by 0.5 moves Left by 25 there and by 0 here.
        ''' RelativeToOriginalSize is ignored.
        ''' </summary>
        Private Shared Function Shift(ByVal scale As Object) As Double
            If scale IsNot Nothing AndAlso CInt(scale) = Microsoft.Office.Core.MsoScaleFrom.msoScaleFromBottomRight Then Return 1
            Return 0
        End Function

        Public ReadOnly Property TextFrame As TextFrame
            Get
                If _textFrame Is Nothing Then _textFrame = New TextFrame()
                Return _textFrame
            End Get
        End Property
    End Class

    Public Class TextFrame
        Friend Text As String = ""

        Public Function Characters(Optional ByVal Start As Object = Nothing, Optional ByVal Length As Object = Nothing) As Characters
            Return New Characters(Function() Text, Sub(t) Text = t, Start, Length)
        End Function
    End Class

    ''' <summary>The embedded charts of a worksheet: the shapes that are ChartObjects, in shape order.</summary>
    Public Class ChartObjects
        Private ReadOnly List As List(Of Shape)

        Friend Sub New(ByVal shapes As Shapes)
            ' The shapes are copied when the collection is made, so charts added afterwards do not
            ' appear in it, unlike Excel's live collection.
            List = shapes.List.FindAll(Function(s) TypeOf s Is ChartObject)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As ChartObject
            Get
                Return DirectCast(List(CInt(Index) - 1), ChartObject)
            End Get
        End Property
    End Class

    ''' <summary>A chart embedded in a worksheet; the chart's area takes the object's size.</summary>
    Public Class ChartObject
        Inherits Shape

        Private ReadOnly Embedded As Chart

        Friend Sub New(ByVal sheet As _Worksheet, ByVal chart As Chart)
            Embedded = chart
            chart.Container = Me
            chart.Book = Nothing
            chart.SheetName = sheet.Name & " Chart " & (sheet.ShapeList.Count + 1)
            Width = _Chart.EmbeddedWidth
            Height = _Chart.EmbeddedHeight
            Left = (sheet.ActCol - 1) * _Worksheet.ColumnWidth
            Top = (sheet.ActRow - 1) * _Worksheet.RowHeight
        End Sub

        Public ReadOnly Property Chart As Chart
            Get
                Return Embedded
            End Get
        End Property
    End Class

End Namespace
