Partial Module Module1

    Public Sub Datanumstring(ByVal Dataline, ByVal datanum)

        Dim datasia, datastart, dataend, spacenum, i

        spacenum = 0
        datastart = Nothing
        For i = 1 To Len(Dataline)
            If Mid(Dataline, i, 1) = " " Then
                If Mid(Dataline, i + 1, 1) <> " " Then
                    spacenum = spacenum + 1
                End If
                If spacenum = datanum Then
                    datastart = i + 1
                    Exit For
                End If
            End If
        Next i

        If datastart = 0 Then
            If i >= Len(Dataline) Then
                PrintLine(11, "  Variable not found in Evaluate.out!")
                PrintLine(11, "  Dataline = " & Dataline)
                PrintLine(11, "  Datanum = " & datanum)
            Else
                PrintLine(11, "  Some error in reading Evaluate.out! Datastart = " & datastart)
                PrintLine(11, "  Dataline = " & Dataline)
                PrintLine(11, "  Datanum = " & datanum)
            End If
            Numstring = "-99"
            Exit Sub
        End If

        'Find the next space after the one just found!
        For i = datastart To Len(Dataline)
            If Mid(Dataline, i, 1) = " " Then
                dataend = i
                Exit For
            End If
        Next i

        Numstring = "-99"

        'Do the following only if all cases do not find dataend in the first loop
        If datastart >= (Len(Dataline) - 5) Then Exit Sub

        If dataend - datastart <= 0 Then
            PrintLine(11, "  Some error in reading Evaluate.out!")
            PrintLine(11, "  Dataend-datastart = " & dataend - datastart)
            PrintLine(11, "  Datastart = " & datastart)
            PrintLine(11, "  Dataend = " & dataend)
            PrintLine(11, "  Dataline = " & Dataline)
            PrintLine(11, "  Datanum = " & datanum)
        Else
            Numstring = Mid(Dataline, datastart, dataend - datastart)
        End If

    End Sub

End Module
