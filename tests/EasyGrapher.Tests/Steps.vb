Imports System.Windows.Forms
Imports G = EasyGrapherVS2005

''' <summary>
''' Steps the job tests share: copying data files, picking a file in the start window, answering
''' modal boxes, and reading the stand-in workbook. Call them inside UiThread.Run.
''' </summary>
Module Steps
    ReadOnly Property Splash As G.frm5Splash
        Get
            Return Global.My.MyProject.Forms.EasyGrapherVS2005_frm5Splash
        End Get
    End Property

    ''' <summary>Copies the named files of data/ into a new folder; returns the first one's path.</summary>
    Function Data(ByVal ParamArray names As String()) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        For Each n As String In names
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", n), Path.Combine(dir, n))
        Next
        Return Path.Combine(dir, names(0))
    End Function

    ''' <summary>
    ''' Picks file with the start window's Next in its batch mode, as frm7InputFile's Next does,
    ''' and runs onSelect (if any) once frm8Select, shown modally inside Next, is up.
    ''' </summary>
    Sub PickFile(ByVal file As String, ByVal onSelect As Action(Of G.frm8Select))
        Splash.Show()
        ' The program takes the shipped example label file only after a modal "not found" box,
        ' which a test cannot answer; the label file is set here as that fallback sets it.
        G.modData.str_CDEDir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Example") & "\Example_DATA.CDE"
        If onSelect IsNot Nothing Then WhenSelectShown(onSelect)
        Splash.ofdDataSelect.FileName = file
        Splash.testPressed = True
        Splash.btnNext.PerformClick()
    End Sub

    ''' <summary>Runs onSelect the next time frm8Select is shown.</summary>
    Sub WhenSelectShown(ByVal onSelect As Action(Of G.frm8Select))
        Dim sel As G.frm8Select = Global.My.MyProject.Forms.EasyGrapherVS2005_frm8Select
        Dim h As EventHandler = Nothing
        h = Sub(s, e)
                RemoveHandler sel.Shown, h
                onSelect(sel)
            End Sub
        AddHandler sel.Shown, h
    End Sub

    ''' <summary>Checks the items whose text, trimmed, is one of texts.</summary>
    Sub Check(ByVal box As CheckedListBox, ByVal ParamArray texts As String())
        For i As Integer = 0 To box.Items.Count - 1
            If Array.IndexOf(texts, box.Items(i).ToString.Trim) >= 0 Then box.SetItemChecked(i, True)
        Next
    End Sub

    ''' <summary>
    ''' Runs steps while a timer answers every modal box: a message box is closed and its text
    ''' added to seen (read from Mono's MessageBoxForm), a file dialog is cancelled and "(dialog)"
    ''' added.
    ''' </summary>
    Sub Answering(ByVal seen As List(Of String), ByVal steps As Action)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.GetType.Name = "MessageBoxForm" Then
                                       seen.Add(CStr(f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                       f.Close()
                                   ElseIf f.Modal And f.GetType.Namespace = "System.Windows.Forms" Then
                                       seen.Add("(dialog)")
                                       f.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            steps()
        Finally
            t.Dispose()
        End Try
    End Sub

    Function SheetNames() As String()
        Dim names As New List(Of String)
        For Each s As Object In G.modData.g_objWorkBook.Sheets
            names.Add(s.Name)
        Next
        Return names.ToArray()
    End Function

    Function Cell(ByVal sheet As String, ByVal address As String) As Object
        Return G.modData.g_objWorkBook.Sheets(sheet).Range(address).Value
    End Function

    ''' <summary>
    ''' A series' values (or x values). They come as a 1-based array, which Mono's LINQ cannot
    ''' enumerate without crashing, hence the loop.
    ''' </summary>
    Function Items(ByVal series As Microsoft.Office.Interop.Excel.Series, Optional ByVal x As Boolean = False) As Object()
        Dim list As New List(Of Object)
        For Each v As Object In CType(If(x, series.XValues, series.Values), Array)
            list.Add(v)
        Next
        Return list.ToArray()
    End Function

    Function Numbers(ByVal series As Microsoft.Office.Interop.Excel.Series, Optional ByVal x As Boolean = False) As Double()
        Return Items(series, x).Select(Function(v) CDbl(v)).ToArray()
    End Function
End Module
