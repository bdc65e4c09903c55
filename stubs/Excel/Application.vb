' Stand-in for Excel's Application, Workbooks, Workbook, Sheets and Window objects
' (Microsoft.Office.Interop.Excel). Excel cannot run here: this keeps the workbooks, their sheets
' in order, the active sheet and the windows in memory.

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>The Excel application: its workbooks, what is active, and the clipboard.</summary>
    Public Class Application
        ' The application frame is taken as a 1024 x 768 pixel screen in points (0.75 pt a
        ' pixel); menus, toolbars, formula bar and status bar take the height Usable* leaves out.
        Friend Const FrameWidth As Double = 768
        Friend Const FrameHeight As Double = 576

        Friend BookList As New List(Of Workbook)
        Friend Book As Workbook
        Friend ClipRange As Range
        Friend ClipChart As Chart
        Friend ClipWidth, ClipHeight As Double

        Public Property Version As String = "11.0"
        Public Property Hwnd As Integer = 0
        Public Property Caption As String = "Microsoft Excel"
        Public Property Visible As Boolean
        Public Property ScreenUpdating As Boolean = True
        Public Property DisplayAlerts As Boolean = True
        Public Property Interactive As Boolean = True
        Public Property DisplayStatusBar As Boolean = True
        Public Property EnableEvents As Boolean = True
        Public Property SheetsInNewWorkbook As Integer = 3
        Public Property WindowState As XlWindowState = XlWindowState.xlNormal
        Public Property Calculation As XlCalculation = XlCalculation.xlCalculationAutomatic

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property UsableWidth As Double
            Get
                Return FrameWidth - 10
            End Get
        End Property

        Public ReadOnly Property UsableHeight As Double
            Get
                Return FrameHeight - 130
            End Get
        End Property

        ''' <summary>0 (False) empties the clipboard.</summary>
        Public WriteOnly Property CutCopyMode As XlCutCopyMode
            Set(ByVal value As XlCutCopyMode)
                If value = 0 Then
                    ClipRange = Nothing
                    ClipChart = Nothing
                End If
            End Set
        End Property

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return New Workbooks(Me)
            End Get
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Book
            End Get
        End Property

        Public ReadOnly Property ActiveChart As Chart
            Get
                Return TryCast(Book.Active, Chart)
            End Get
        End Property

        ''' <summary>The active cell of the active worksheet (what the last Range.Select chose).</summary>
        Public ReadOnly Property ActiveCell As Range
            Get
                Dim ws As _Worksheet = TryCast(Book.Active, _Worksheet)
                If ws Is Nothing Then Return Nothing
                Return New Range(ws, ws.ActRow, ws.ActCol, ws.ActRow, ws.ActCol)
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return Book.Win
            End Get
        End Property

        ''' <summary>One window a workbook; Windows(1) is the active workbook's.</summary>
        Public ReadOnly Property Windows As WindowList
            Get
                Dim list As New List(Of Window)
                If Book IsNot Nothing Then list.Add(Book.Win)
                For Each wb As Workbook In BookList
                    If wb IsNot Book Then list.Add(wb.Win)
                Next
                Return New WindowList(list)
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return Book.Sheets
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return Book.Worksheets
            End Get
        End Property

        Public ReadOnly Property Charts As Sheets
            Get
                Return Book.Charts
            End Get
        End Property

        ''' <summary>A range of the active worksheet.</summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Return DirectCast(Book.Active, _Worksheet).Range(Cell1, Cell2)
            End Get
        End Property

        Public Function CentimetersToPoints(ByVal Centimeters As Double) As Double
            Return Centimeters * 72 / 2.54
        End Function

        ''' <summary>Closes every workbook without saving.</summary>
        Public Sub Quit()
            BookList.Clear()
            Book = Nothing
            Visible = False
        End Sub
    End Class

    ''' <summary>The creatable class behind Application.</summary>
    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Implements IEnumerable

        Private ReadOnly App As Application

        Friend Sub New(ByVal app As Application)
            Me.App = app
        End Sub

        ''' <summary>A new workbook of SheetsInNewWorkbook worksheets, Sheet1 active; it becomes the active workbook.</summary>
        Public Function Add() As Workbook
            Dim wb As New Workbook(App)
            For i As Integer = 1 To App.SheetsInNewWorkbook
                wb.AddSheet(New Worksheet(wb), wb.SheetList.Count)
            Next
            wb.Active = wb.SheetList(0)
            App.BookList.Add(wb)
            App.Book = wb
            Return wb
        End Function

        Public Sub Close()
            For Each wb As Workbook In App.BookList.ToArray()
                wb.Close()
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return App.BookList.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>A workbook: its sheets (worksheets and chart sheets) in tab order, the active one, its window.</summary>
    Public Class Workbook
        Friend App As Application
        Friend SheetList As New List(Of Object)
        Friend Active As Object
        Friend Win As Window
        Private SheetNumber, ChartNumber As Integer

        Friend Sub New(ByVal app As Application)
            Me.App = app
            Win = New Window(Me)
        End Sub

        Public ReadOnly Property Sheets As Sheets
            Get
                Return New Sheets(Me, Nothing)
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return New Sheets(Me, GetType(_Worksheet))
            End Get
        End Property

        Public ReadOnly Property Charts As Sheets
            Get
                Return New Sheets(Me, GetType(_Chart))
            End Get
        End Property

        Public ReadOnly Property Windows As WindowList
            Get
                Return New WindowList(New List(Of Window)(New Window() {Win}))
            End Get
        End Property

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            App.BookList.Remove(Me)
            If App.Book Is Me Then
                App.Book = If(App.BookList.Count = 0, Nothing, App.BookList(App.BookList.Count - 1))
            End If
        End Sub

        ''' <summary>Inserts a new sheet at index, named Sheet1, Sheet2... or Chart1, Chart2... as Excel counts them.</summary>
        Friend Sub AddSheet(ByVal sheet As Object, ByVal index As Integer)
            If TypeOf sheet Is _Chart Then
                ChartNumber += 1
                DirectCast(sheet, _Chart).SheetName = "Chart" & ChartNumber
            Else
                SheetNumber += 1
                DirectCast(sheet, _Worksheet).SheetName = "Sheet" & SheetNumber
            End If
            SheetList.Insert(index, sheet)
        End Sub

        ''' <summary>Takes a sheet out; when it was the active one, the sheet that takes its place becomes active.</summary>
        Friend Sub RemoveSheet(ByVal sheet As Object)
            Dim index As Integer = SheetList.IndexOf(sheet)
            SheetList.RemoveAt(index)
            If Active Is sheet Then
                Active = If(SheetList.Count = 0, Nothing, SheetList(Math.Min(index, SheetList.Count - 1)))
            End If
        End Sub

        Friend Sub MoveSheet(ByVal sheet As Object, ByVal Before As Object, ByVal After As Object)
            If sheet Is Before Or sheet Is After Then Return
            SheetList.Remove(sheet)
            If Before IsNot Nothing Then
                SheetList.Insert(SheetList.IndexOf(Before), sheet)
            Else
                SheetList.Insert(SheetList.IndexOf(After) + 1, sheet)
            End If
        End Sub

        ''' <summary>Excel refuses a sheet name another sheet of the workbook already has (letter case aside).</summary>
        Friend Sub CheckName(ByVal sheet As Object, ByVal name As String)
            For Each s As Object In SheetList
                If s IsNot sheet AndAlso String.Equals(SheetNameOf(s), name, StringComparison.OrdinalIgnoreCase) Then
                    Throw New COMException("That name is already taken. Try a different one.", &H800A03EC)
                End If
            Next
        End Sub

        Friend Shared Function SheetNameOf(ByVal sheet As Object) As String
            If TypeOf sheet Is _Chart Then Return DirectCast(sheet, _Chart).SheetName
            Return DirectCast(sheet, _Worksheet).SheetName
        End Function
    End Class

    ''' <summary>
    ''' A workbook's sheets: all of them (Sheets), or only the worksheets (Worksheets) or chart
    ''' sheets (Charts), in tab order; items by 1-based index or by name.
    ''' </summary>
    Public Class Sheets
        Implements IEnumerable

        Private ReadOnly Book As Workbook
        Private ReadOnly Kind As Type

        Friend Sub New(ByVal book As Workbook, ByVal kind As Type)
            Me.Book = book
            Me.Kind = kind
        End Sub

        Private Function List() As List(Of Object)
            If Kind Is Nothing Then Return New List(Of Object)(Book.SheetList)
            Return Book.SheetList.FindAll(Function(s) Kind.IsInstanceOfType(s))
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Dim sheets As List(Of Object) = List()
                If TypeOf Index Is String Then
                    For Each s As Object In sheets
                        If String.Equals(Workbook.SheetNameOf(s), CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return s
                    Next
                Else
                    Dim i As Integer = CInt(Index)
                    If i >= 1 And i <= sheets.Count Then Return sheets(i - 1)
                End If
                Throw New COMException("Invalid index.", &H8002000B)
            End Get
        End Property

        ''' <summary>
        ''' A new sheet (a chart sheet in Charts) before Before, after After, or else before the
        ''' active sheet; it becomes the active sheet.
        ''' </summary>
        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing, Optional ByVal Count As Object = Nothing, Optional ByVal Type As Object = Nothing) As Object
            Dim sheet As Object
            If Kind Is GetType(_Chart) Then
                sheet = New Chart(Book)
            Else
                sheet = New Worksheet(Book)
            End If
            Dim index As Integer
            If Before IsNot Nothing Then
                index = Book.SheetList.IndexOf(Before)
            ElseIf After IsNot Nothing Then
                index = Book.SheetList.IndexOf(After) + 1
            ElseIf Book.Active IsNot Nothing Then
                index = Book.SheetList.IndexOf(Book.Active)
            Else
                index = Book.SheetList.Count
            End If
            Book.AddSheet(sheet, index)
            Book.Active = sheet
            Return sheet
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function
    End Class

    Public Class WindowList
        Implements IEnumerable

        Private ReadOnly Wins As List(Of Window)

        Friend Sub New(ByVal wins As List(Of Window))
            Me.Wins = wins
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Window
            Get
                Return Wins(CInt(Index) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Wins.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' A workbook window. Maximized, it fills the application's usable area; its own usable area
    ''' leaves out the scroll bars, sheet tabs and headings.
    ''' </summary>
    Public Class Window
        Private ReadOnly Book As Workbook
        Private _height As Double
        Private _width As Double
        Private _zoom As Object = 100.0

        Public Property WindowState As XlWindowState = XlWindowState.xlMaximized
        Public Property Top As Double
        Public Property Left As Double
        Public Property DisplayGridlines As Boolean = True

        Friend Sub New(ByVal book As Workbook)
            Me.Book = book
            _height = book.App.UsableHeight * 3 / 4
            _width = book.App.UsableWidth * 3 / 4
        End Sub

        Public Property Height As Double
            Get
                If WindowState = XlWindowState.xlMaximized Then Return Book.App.UsableHeight
                Return _height
            End Get
            Set(ByVal value As Double)
                _height = value
            End Set
        End Property

        Public Property Width As Double
            Get
                If WindowState = XlWindowState.xlMaximized Then Return Book.App.UsableWidth
                Return _width
            End Get
            Set(ByVal value As Double)
                _width = value
            End Set
        End Property

        Public ReadOnly Property UsableHeight As Double
            Get
                Return Height - 28
            End Get
        End Property

        Public ReadOnly Property UsableWidth As Double
            Get
                Return Width - 28
            End Get
        End Property

        ''' <summary>
        ''' A percentage. True fits the active chart sheet to the usable area, and reads back as
        ''' the whole percentage that does it.
        ''' </summary>
        Public Property Zoom As Object
            Get
                Return _zoom
            End Get
            Set(ByVal value As Object)
                If TypeOf value Is Boolean AndAlso CBool(value) Then
                    Dim area As ChartArea = DirectCast(Book.Active, _Chart).ChartArea
                    _zoom = Math.Max(10.0, Math.Min(400.0, Math.Floor(100 * Math.Min(UsableWidth / area.Width, UsableHeight / area.Height))))
                Else
                    _zoom = CDbl(value)
                End If
            End Set
        End Property
    End Class

End Namespace
