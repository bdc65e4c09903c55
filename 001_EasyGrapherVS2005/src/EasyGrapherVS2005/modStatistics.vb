Namespace EasyGrapherVS2005
Module modStatistics
    ''' <summary>
    ''' For each variable named in the "order_list" entry of g_Correlated_hash, this collects paired
    ''' measured (X) and simulated (Y) values across runs and computes fit statistics from the
    ''' pairs. It stores part of them in g_Statistics_hash and writes a labelled block of all of
    ''' them to the sheet, with each variable's block placed to the right of the previous one.
    ''' </summary>
    Public Sub PlaceStatsOn(ByRef objDestinationWorkSheet As Excel.Worksheet)
        Dim row As Integer
        ' Column index of the label column for the current block; the values go one column to the
        ' right.
        Dim calc_stat_xcol As Integer = 2
        ' Calculate Statistics
        Dim i As Integer
        Dim stats_row As Integer
        Try
            ' The first statistics row: two below the used range. The
            ' variable's header goes one row above it and the statistics from it down. With 10
            ' used rows, the header is on row 11, RMSE on row 12 and N on row 18. If the used
            ' range can't be read, nothing is written.
            stats_row = objDestinationWorkSheet.UsedRange.Rows.Count + 2
        Catch ex As Exception
            Exit Sub
        End Try
        Dim rngVarHeader As Excel.Range
        ' A fresh table on every call, so only the variables handled by this call are kept in it.
        g_Statistics_hash = New Hashtable
        ' The list fixes the order of the blocks; the names "compworksheet" and "order_list" are
        ' skipped if they appear in it.
        For Each var_name_str As String In CType(g_Correlated_hash("order_list"), List(Of String))
            ' Lets pending window messages run between variables so the form keeps responding
            ' during a long loop.
            System.Windows.Forms.Application.DoEvents()

            If var_name_str = "compworksheet" Then
                'do nothing ooooooooo
            ElseIf var_name_str = "order_list" Then
                'do nothing ooooooooo
            Else
                Dim row_hash As New Hashtable
                Dim dataX, dataY As New List(Of Double)

                ' On the XY graph data sheet, only checked runs are used. A run whose lists can't
                ' be read gets unchecked here, and the loop goes on over a copy of the checked runs.
                If objDestinationWorkSheet.Name = "XY-Graph-Data" Then
                    ' The copy is needed because the catch below unchecks items, and changing
                    ' CheckedItems while enumerating it directly would throw.
                    For Each orig_run_name As String In New ArrayList(frm8Select.chkRUNbox.CheckedItems)
                        ' The list holds display labels; g_inv_run_to_label turns each one back
                        ' into the run key used in g_Correlated_hash.
                        orig_run_name = g_inv_run_to_label(orig_run_name).ToString

                        Dim index_run As Integer = 0
                        Try
                            ' The measured list sets the pair count. If the simulated list is
                            ' shorter, the Y add throws before its X add, so X and Y stay the same
                            ' length, and the pairs already added are kept.
                            For index_run = 0 To CType(CType(CType(g_Correlated_hash(var_name_str), Hashtable)(orig_run_name), Hashtable)("measured_list"), List(Of Double)).Count - 1

                                dataY.Add(CType(CType(CType(g_Correlated_hash(var_name_str), Hashtable)(orig_run_name), Hashtable)("simulated_list"), List(Of Double))(index_run))
                                dataX.Add(CType(CType(CType(g_Correlated_hash(var_name_str), Hashtable)(orig_run_name), Hashtable)("measured_list"), List(Of Double))(index_run))
                            Next
                        Catch ex As Exception
                            ' The run key's text from its fifth character on is read as a 1-based
                            ' item number, so the unchecked item is that number minus one.
                            frm8Select.chkRUNbox.SetItemCheckState(CInt(orig_run_name.Substring(4)) - 1, CheckState.Unchecked)
                        End Try
                    Next
                Else
                    ' Here every run is used whether or not it is checked, and a run that fails is
                    ' skipped without any change to the list.
                    For Each orig_run_name As String In frm8Select.chkRUNbox.Items
                        orig_run_name = g_inv_run_to_label(orig_run_name).ToString

                        Dim index_run As Integer = 0
                        Try
                            For index_run = 0 To CType(CType(CType(g_Correlated_hash(var_name_str), Hashtable)(orig_run_name), Hashtable)("measured_list"), List(Of Double)).Count - 1
                                dataY.Add(CType(CType(CType(g_Correlated_hash(var_name_str), Hashtable)(orig_run_name), Hashtable)("simulated_list"), List(Of Double))(index_run))
                                dataX.Add(CType(CType(CType(g_Correlated_hash(var_name_str), Hashtable)(orig_run_name), Hashtable)("measured_list"), List(Of Double))(index_run))
                            Next
                        Catch ex As Exception
                        End Try
                    Next
                End If
                ' Num_Val is an Integer and the sums are Doubles, so with zero pairs the divisions
                ' below give NaN or Infinity instead of throwing, and those values are written
                ' out.
                Dim Num_Val As Integer = dataX.Count
                Dim sum_obs_sim As Double = 0
                For i = 0 To Num_Val - 1
                    ' Each difference is measured minus simulated; the same X - Y order is used in
                    ' every sum below.
                    sum_obs_sim = sum_obs_sim + (dataX(i) - dataY(i))
                Next

                Dim sum_obs_sim_sqs As Double = 0
                For i = 0 To Num_Val - 1
                    sum_obs_sim_sqs = sum_obs_sim_sqs + (dataX(i) - dataY(i)) ^ 2
                Next

                Dim sum_X As Double = 0
                For i = 0 To Num_Val - 1
                    sum_X = sum_X + dataX(i)
                Next

                Dim avg_diff As Double = sum_obs_sim / Num_Val
                ' SSD is the sum of squared deviations of the differences from their mean. For
                ' differences 1 and 3: 10 - 16/2 = 2, so Var_D = 2, Std_err = sqrt(2/2) = 1 and
                ' T_stat = 2/1 = 2. A single pair divides by zero in Var_D.
                Dim SSD As Double = sum_obs_sim_sqs - (sum_obs_sim ^ 2) / Num_Val
                Dim Var_D As Double = SSD / (Num_Val - 1)
                Dim Std_err As Double = Math.Sqrt(Var_D / Num_Val)
                Dim T_stat As Double = avg_diff / Std_err
                row_hash("T_stat") = T_stat
                Dim avgX As Double = sum_X / Num_Val
                Dim sum_abs_obs_sim As Double = 0
                For i = 0 To Num_Val - 1
                    sum_abs_obs_sim = sum_abs_obs_sim + Math.Abs(dataX(i) - dataY(i))
                Next

                Dim SSB As Double = 0
                For i = 0 To Num_Val - 1
                    ' SSB is the denominator of the D index: for each pair it adds the squared sum
                    ' of both points' absolute distances from the mean of X.
                    SSB = SSB + ((Math.Abs(dataY(i) - avgX) + Math.Abs(dataX(i) - avgX)) ^ 2)
                Next
                Dim sumAE As Double = sum_abs_obs_sim / Num_Val
                Dim sum_sqr_X As Double = 0
                For i = 0 To Num_Val - 1
                    sum_sqr_X = sum_sqr_X + dataX(i) ^ 2
                Next
                Dim SSC As Double = 0
                For i = 0 To Num_Val - 1
                    SSC = SSC + (dataX(i) - avgX) ^ 2
                Next

                Dim sum_abs_X As Double = 0
                For i = 0 To Num_Val - 1
                    sum_abs_X = sum_abs_X + Math.Abs(dataX(i) - avgX)
                Next

                ' This is the same value as avg_diff; it is kept separately under the key "E".
                Dim avg_err As Double = sum_obs_sim / Num_Val
                row_hash("E") = avg_err

                ' SSC is zero when all X values are equal, which makes EF infinite or NaN.
                Dim eff As Double = 1 - (sum_obs_sim_sqs / SSC)
                row_hash("EF") = eff

                ' EF1 follows the same pattern as EF but uses absolute differences and absolute
                ' deviations in place of squared ones.
                Dim eff1 As Double = 1 - (sum_abs_obs_sim / sum_abs_X)
                Dim RMSE As Double = Math.Sqrt(sum_obs_sim_sqs / Num_Val)
                row_hash("RMSE") = RMSE

                Dim d_index As Double = 1 - (sum_obs_sim_sqs / SSB)
                row_hash("D") = d_index
                ' C divides the mean absolute error by the mean of X, so a mean of zero gives
                ' Infinity or NaN.
                Dim cort As Double = sumAE / avgX

                ' Only T_stat, E, EF, RMSE and D go into the shared table; MAE, EF1, C and N
                ' appear only on the sheet.
                g_Statistics_hash(var_name_str) = row_hash
                dataX = Nothing
                dataY = Nothing

                row = stats_row
                ' The variable name is put in the value column and then merged with the label
                ' column beside it. The merge keeps that value, and the header is centered across
                ' both cells.
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol + 1) & (row - 1)).Value = var_name_str
                rngVarHeader = objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol) & (row - 1) & ":" & ToAlpha(calc_stat_xcol + 1) & (row - 1))
                With rngVarHeader
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    .MergeCells = True
                End With
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol) & row).Value = "RMSE="
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol + 1) & row).Value = RMSE

                row = row + 1
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol) & row).Value = "MAE ="
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol + 1) & row).Value = sumAE

                row = row + 1
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol) & row).Value = "E ="
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol + 1) & row).Value = avg_err

                row = row + 1
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol) & row).Value = "EF ="
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol + 1) & row).Value = eff

                row = row + 1
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol) & row).Value = "EF1 ="
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol + 1) & row).Value = eff1

                row = row + 1
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol) & row).Value = "C ="
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol + 1) & row).Value = cort

                row = row + 1
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol) & row).Value = "D ="
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol + 1) & row).Value = d_index

                row = row + 1
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol) & row).Value = "N ="
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol + 1) & row).Value = Num_Val

                ' The labels are right-aligned, and every value in the block, including N, gets
                ' the "0.00" format.
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol) & stats_row & ":" & ToAlpha(calc_stat_xcol) & row).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                objDestinationWorkSheet.Range(ToAlpha(calc_stat_xcol + 1) & stats_row & ":" & ToAlpha(calc_stat_xcol + 1) & row).NumberFormat = "0.00"

                ' Each block uses two columns, so a step of 5 leaves three empty columns before
                ' the next block.
                calc_stat_xcol = calc_stat_xcol + 5
            End If
        Next
        rngVarHeader = Nothing
        'format then
        g_objExcel.DisplayAlerts = False
        ' The range runs from B3 to the column after the last block, down to row stats_row only.
        ' Alerts are off, so the replace shows no prompt, and they are restored after.
        objDestinationWorkSheet.Range("B3:" & ToAlpha(calc_stat_xcol) & stats_row.ToString).Replace(What:="-99", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows)
        g_objExcel.DisplayAlerts = True
    End Sub

End Module
End Namespace
