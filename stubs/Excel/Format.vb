' Stand-in for Excel's formatting objects (Microsoft.Office.Interop.Excel): Font, Border,
' Borders, Interior, and Characters, the part of a title's or label's text from Start for Length
' characters.
Namespace Microsoft.Office.Interop.Excel

    Public Class Font
        Public Property Name As String
        Public Property Size As Object
        Public Property FontStyle As String
        Public Property Bold As Object
        Public Property ColorIndex As Object
    End Class

    Public Class Border
        Public Property ColorIndex As Object
        Public Property LineStyle As Object
        Public Property Weight As Object
        Public Property Color As Object
    End Class

    ''' <summary>The borders of a range: all of them at once, or one by XlBordersIndex.</summary>
    Public Class Borders
        Private ReadOnly ByIndex As New Dictionary(Of XlBordersIndex, Border)

        Public Property Weight As Object

        Default Public ReadOnly Property Item(ByVal Index As XlBordersIndex) As Border
            Get
                If Not ByIndex.ContainsKey(Index) Then ByIndex(Index) = New Border()
                Return ByIndex(Index)
            End Get
        End Property
    End Class

    Public Class Interior
        Public Property ColorIndex As Object
        Public Property Color As Object
    End Class

    ''' <summary>
    ''' Characters(Start, Length) of a text: 1-based Start, both optional (the whole text). Text
    ''' reads that part and writing it replaces that part of the owner's text.
    ''' </summary>
    Public Class Characters
        Private ReadOnly GetText As Func(Of String)
        Private ReadOnly SetText As Action(Of String)
        Private ReadOnly Start As Object
        Private ReadOnly Length As Object
        Private _font As Font

        Friend Sub New(ByVal getText As Func(Of String), ByVal setText As Action(Of String), ByVal start As Object, ByVal length As Object)
            Me.GetText = getText
            Me.SetText = setText
            Me.Start = start
            Me.Length = length
        End Sub

        Private Sub Span(ByVal whole As String, ByRef first As Integer, ByRef count As Integer)
            first = If(Start Is Nothing, 0, Math.Max(0, Math.Min(whole.Length, CInt(Start) - 1)))
            count = If(Length Is Nothing, whole.Length - first, Math.Max(0, Math.Min(whole.Length - first, CInt(Length))))
        End Sub

        Public Property Text As String
            Get
                Dim whole As String = GetText(), first, count As Integer
                Span(whole, first, count)
                Return whole.Substring(first, count)
            End Get
            Set(ByVal value As String)
                Dim whole As String = GetText(), first, count As Integer
                Span(whole, first, count)
                SetText(whole.Substring(0, first) & value & whole.Substring(first + count))
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                If _font Is Nothing Then _font = New Font()
                Return _font
            End Get
        End Property
    End Class

End Namespace
