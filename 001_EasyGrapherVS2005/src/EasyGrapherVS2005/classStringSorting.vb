' Compares two values for sorting by their leading letters and the number that follows them.
' Numeric inputs are first rewritten as plain number strings. Each string is split by one regex
' into a letter group and a number group. Values are ordered by that number, and by the letters
' only when the numbers tie. Input that is neither numeric nor a string throws instead of being
' ordered.
Namespace EasyGrapherVS2005
Public Class classStringSorting : Implements System.Collections.IComparer

    ''' <summary>
    ''' Forwards to MyFunc so an instance can be handed to sorts that take an IComparer.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
      Implements IComparer.Compare
        Compare = MyFunc(x, y)
    End Function

    Public Function MyFunc(ByVal x As Object, ByVal y As Object) As Integer

        ' A numeric value becomes a string with no letters; the letter group may be empty, so the
        ' number still lands in the num group.
        If IsNumeric(x) Then
            ' Going through Double makes "5.0" and 5 both become "5".
            Dim qx As Double = CDbl(x)
            x = qx.ToString
        End If
        If IsNumeric(y) Then
            Dim qy As Double = CDbl(y)
            y = qy.ToString
        End If

        If TypeOf (x) Is System.String And TypeOf (y) Is System.String Then

            ' Every group may match empty, so the match always starts at the first character: "Run
            ' 10" gives alpha "Run", num "10".
            Dim rxAlphaNum As New Text.RegularExpressions.Regex("(?<alpha>[a-zA-Z]*)([_ -.]*)(?<num>[0-9.]*)", Text.RegularExpressions.RegexOptions.Compiled)
            Dim m1 As Text.RegularExpressions.Match = rxAlphaNum.Match(CType(x, String))
            Dim alpha1 As Text.RegularExpressions.Group = m1.Groups("alpha")
            Dim n1 As Text.RegularExpressions.Group = m1.Groups("num")
            Dim m2 As Text.RegularExpressions.Match = rxAlphaNum.Match(CType(y, String))
            Dim alpha2 As Text.RegularExpressions.Group = m2.Groups("alpha")
            Dim n2 As Text.RegularExpressions.Group = m2.Groups("num")
            Dim a As String = n1.Value
            Dim b As String = n2.Value
            Dim result As Integer

            ' A value with a number sorts after one without.
            If (a <> "" And b = "") Then
                result = 1
            ElseIf (a = "" And b <> "") Then
                result = -1
            ElseIf (a = b) Then
                result = 0
            Else
                ' Numeric rather than text order: "Run 10" vs "Run 9" compares 10 > 9, giving 1.
                Dim iValA As Double = Val(a)
                Dim iValB As Double = Val(b)
                If iValA > iValB Then result = 1
                If iValA < iValB Then result = -1
                If iValA = iValB Then result = 0
            End If
            ' Equal numbers, such as "007" and "7", fall back to a case-sensitive letter
            ' comparison.
            If result = 0 Then
                result = String.Compare(alpha1.Value, alpha2.Value, False)

            End If
            Return result

        Else
            Throw New ArgumentException("MyFunc(x,y): fault in comparer.")
        End If
    End Function

End Class
End Namespace
