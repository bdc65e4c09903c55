' Computes goodness-of-fit statistics that compare measured and simulated values for each
' variable. It writes them to an Excel worksheet as blocks of label/value pairs below the used
' rows. PlaceStatsOn reads variable names and paired lists from modData.g_Correlated_hash. It
' pools the pairs of every run that is checked in frm8Select.chkRUNbox and present in both
' g_Empirical_hash and g_Simulation_hash, so those hashes must be filled first. Each variable's
' results also go into modData.g_Statistics_hash, which is rebuilt on every call. Blocks sit side
' by side, and a final pass clears -99 cells in the data above them.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System
Imports System.Math


Namespace EasyGrapher
Module modStatistics
    ''' <summary>
    ''' Output starts two rows below the used row count, with one two-column block per variable
    ''' beginning at column 2. When no variables are listed, no block is written and temp_row stays
    ''' 0, so the closing note lands in row 1.
    ''' </summary>
    Public Sub PlaceStatsOn(ByRef objDestinationWorkSheet As Excel.Worksheet) 'Output statistics to the sheet

        Dim counter As Integer = 2
        Dim data_row As Integer
        Dim rngTest As Excel.Range

        Dim temp_row As Integer
        Try
            ' With 10 used rows, data_row is 12: the block header goes on row 11 and the values
            ' fill rows 12 to 24. If the used range cannot be read, the method logs the error and
            ' writes nothing.
            data_row = objDestinationWorkSheet.UsedRange.Rows.Count + 2
        Catch x As Exception
            Debug.WriteLine(x.Message)
            Return
        End Try
        Dim var_name As String

        Dim measured_list As List(Of Double)
        Dim simulated_list As List(Of Double)
        Dim measured_mean As Double
        Dim n As Double
        Dim RMSE As Double
        Dim nRMSE As Double
        Dim MAE As Double

        Dim EF As Double
        Dim tempMinusMeanSum As Double
        Dim EF1 As Double
        Dim D As Double
        Dim c As Double
        Dim d_1 As Double
        Dim d_1prime As Double
        Dim E As Double
        Dim d_1denom_a As Double
        Dim SS_error As Double = 0
        Dim SS_pot_error As Double = 0
        Dim devA As Double = 0
        Dim devB As Double = 0
        Dim sumA As Double = 0
        Dim sumB As Double = 0
        Dim recip As Double = 0

        Dim variance As Double = 0
        Dim standard_deviation As Double = 0
        Dim T_stat As Double = 0

        Dim statistics_dict1 As Dictionary(Of String, Double)
        ' Replaced on every call, so statistics from an earlier call are dropped rather than
        ' merged.
        modData.g_Statistics_hash = New Dictionary(Of String, Dictionary(Of String, Double))

        For Each var_name In CType(modData.g_Correlated_hash("order_list"), List(Of String))

            ' Processes pending window messages once per variable, so the form stays responsive
            ' while the loop runs.
            System.Windows.Forms.Application.DoEvents()

            ' These two names are skipped, so they never get a statistics block.
            If var_name = "compworksheet" Then Continue For
            If var_name = "order_list" Then Continue For


            statistics_dict1 = New Dictionary(Of String, Double)
            measured_list = New List(Of Double)
            simulated_list = New List(Of Double)

            ' Pairs from every checked run are pooled into one sample per var_name.
            For Each run_label As String In frm8Select.chkRUNbox.CheckedItems

                ' Translates the checked label into the key under which each hash stores that run.
                Dim run_key = modData.g_inv_run_to_label(run_label).ToString()

                ' A run contributes only when both the empirical and the simulated hash hold it,
                ' but the pairs themselves are read from the correlated hash.
                If modData.g_Empirical_hash(var_name).ContainsKey(run_key) And modData.g_Simulation_hash(var_name).Containskey(run_key) Then

                    Try

                        ' One index reads both lists, so pairs stay aligned. A simulated list
                        ' shorter than the measured one throws into the Catch before that pair's
                        ' measured value is added.
                        For q As Integer = 0 To CType(CType(CType(modData.g_Correlated_hash(var_name), Hashtable)(run_key), Hashtable)("measured_list"), List(Of Double)).Count - 1
                            simulated_list.Add(CType(CType(CType(modData.g_Correlated_hash(var_name), Hashtable)(run_key), Hashtable)("simulated_list"), List(Of Double))(q))
                            measured_list.Add(CType(CType(CType(modData.g_Correlated_hash(var_name), Hashtable)(run_key), Hashtable)("measured_list"), List(Of Double))(q))
                        Next

                    Catch x As Exception
                        ' Pairs added from this run before the failure stay in the pooled lists.
                        ' On other sheets the loop just goes on to the next checked run.
                        Debug.WriteLine(x.Message)

                        'uncheck the item so it isn't processed again
                        If objDestinationWorkSheet.Name = "XYGraphData" Then
                            ' The characters after the fourth in run_key are parsed as a 1-based
                            ' checklist position. Exit For follows at once, so no further runs are
                            ' pooled for this variable once the checked set has changed.
                            frm8Select.chkRUNbox.SetItemCheckState(CInt(run_key.Substring(4)) - 1, CheckState.Unchecked)
                            Exit For
                        End If
                    End Try

                End If

            Next

            ' Both lists grow together, so count is the number of pooled pairs. At 0 the Double
            ' divisions below yield NaN instead of throwing, and a count of 1 makes the count - 1
            ' divisor zero.
            Dim count As Integer = measured_list.Count

            ' The accumulators are declared outside the variable loop, so they must be reset for
            ' each variable.
            SS_error = 0
            SS_pot_error = 0
            recip = 0
            measured_mean = 0
            devA = 0
            devB = 0
            sumA = 0
            sumB = 0

            ' SS_error sums the signed differences simulated minus measured, and SS_pot_error sums
            ' their squares. Worked example used below: measured 2, 4 and simulated 3, 3 give
            ' SS_error 0 and SS_pot_error 2.
            For i As Integer = 0 To count - 1
                SS_error += simulated_list(i) - measured_list(i)
                SS_pot_error += ((measured_list(i) - simulated_list(i)) ^ 2)

                measured_mean += measured_list(i)
            Next i

            E = SS_error / count

            ' The sum of squares minus the squared sum over count is the sum of squared deviations
            ' of the differences from their mean. In the example this is 2 - 0/2 = 2.
            variance = SS_pot_error - (SS_error ^ 2 / count)
            ' Divides by count - 1, which gives 2 in the example. No square root is taken here,
            ' only inside T_stat.
            standard_deviation = variance / (count - 1)
            ' T_stat first holds sqrt(2 / 2) = 1, the standard error of the mean difference.
            ' Further down it becomes E divided by that value.
            T_stat = Sqrt(standard_deviation / count)

            measured_mean = measured_mean / count ' measured input
            sumA = 0
            sumB = 0
            devA = 0
            devB = 0
            sumA = 0
            sumB = 0

            EF = 0
            tempMinusMeanSum = 0
            EF1 = 0
            D = 0
            c = 0
            d_1 = 0
            d_1prime = 0
            RMSE = 0
            MAE = 0
            d_1denom_a = 0
            n = 0

            ' This pass needs measured_mean, so it cannot be merged with the first one. Here n
            ' sums absolute errors, while EF1 and d_1denom_a both sum the absolute deviations of
            ' the measured values. In the example n = 2, devB = 2, sumA = 2 and tempMinusMeanSum =
            ' 2.
            For i As Integer = 0 To count - 1
                MAE += Abs(measured_list(i) - simulated_list(i))
                tempMinusMeanSum += ((Abs(simulated_list(i) - measured_mean) + Abs(measured_list(i) - measured_mean)) ^ 2)
                sumA += (Abs(simulated_list(i) - measured_mean) + Abs(measured_list(i) - measured_mean))
                sumB += (measured_list(i) ^ 2)
                devB += ((measured_list(i) - measured_mean) ^ 2)
                EF1 += Abs(measured_list(i) - measured_mean)
                d_1denom_a += Abs(measured_list(i) - measured_mean)
                n += Abs(simulated_list(i) - measured_list(i))
            Next i

            MAE = MAE / count
            ' Example: 0 / 1 gives 0.
            T_stat = E / T_stat



            E = SS_error / count
            ' Compares squared error with the squared deviation of the measured values from their
            ' mean, giving 1 - 2/2 = 0 in the example. EF1 applies the same comparison to absolute
            ' values.
            EF = 1 - (SS_pot_error / devB)
            EF1 = 1 - (n / EF1)

            ' Example: RMSE = sqrt(2/2) = 1, and nRMSE = 1 / 3 * 100, about 33.3. A measured mean
            ' of zero makes nRMSE infinite or NaN.
            RMSE = Sqrt(SS_pot_error / count)
            nRMSE = (RMSE / measured_mean) * 100

            ' Scales the squared errors by the squared sum of both values' distances from the
            ' measured mean. Example: 1 - 2/2 = 0.
            D = 1 - (SS_pot_error / tempMinusMeanSum)
            ' The branches meet at 0 when n equals twice d_1denom_a, which keeps d_1 between -1
            ' and 1 for nonnegative sums. Example: n = 2 is not above 4, so d_1 = 1 - 2/4 = 0.5.
            If n > 2 * d_1denom_a Then
                d_1 = 2 * d_1denom_a / n - 1
            Else
                d_1 = 1 - (n / (2 * d_1denom_a))
            End If

            ' Example: d_1prime = 1 - 2/2 = 0 and c = 1/3.
            d_1prime = 1 - (n / sumA)
            c = MAE / measured_mean

            'compile into dictionary
            With statistics_dict1
                ' Only these seven values are stored for other code. MAE, EF1, c, d_1 and d_1prime
                ' reach only the sheet.
                .Item("T_stat") = T_stat
                .Item("Mean") = measured_mean
                .Item("E") = E
                .Item("EF") = EF
                .Item("RMSE") = RMSE
                .Item("nRMSE") = nRMSE
                .Item("D") = D
            End With

            modData.g_Statistics_hash(var_name) = statistics_dict1

            ' Clearing these locals leaves the dictionary intact, since g_Statistics_hash still
            ' holds it.
            measured_list = Nothing
            simulated_list = Nothing
            statistics_dict1 = Nothing


            temp_row = data_row

            ' The header row sits just above data_row, with the label in column counter and the
            ' variable name beside it.
            objDestinationWorkSheet.Range(ToAlpha(counter) & CStr(temp_row - 1)).Value = "Statistics"
            objDestinationWorkSheet.Range(ToAlpha(counter + 1) & CStr(temp_row - 1)).Value = var_name

            rngTest = objDestinationWorkSheet.Range(ToAlpha(counter) & CStr(temp_row - 1) & ":" & ToAlpha(counter + 1) & CStr(temp_row - 1))

            With rngTest
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                .MergeCells = False
            End With


            objDestinationWorkSheet.Range(ToAlpha(counter) & CStr(temp_row)).Value = "Measured mean"
            objDestinationWorkSheet.Range(ToAlpha(counter + 1) & CStr(temp_row)).Value = measured_mean
            temp_row = temp_row + 1

            objDestinationWorkSheet.Range(ToAlpha(counter) & CStr(temp_row)).Value = "RMSE"
            objDestinationWorkSheet.Range(ToAlpha(counter + 1) & CStr(temp_row)).Value = RMSE
            temp_row = temp_row + 1

            objDestinationWorkSheet.Range(ToAlpha(counter) & CStr(temp_row)).Value = "MAE"
            objDestinationWorkSheet.Range(ToAlpha(counter + 1) & CStr(temp_row)).Value = MAE
            temp_row = temp_row + 1

            objDestinationWorkSheet.Range(ToAlpha(counter) & CStr(temp_row)).Value = "E"
            objDestinationWorkSheet.Range(ToAlpha(counter + 1) & CStr(temp_row)).Value = E
            temp_row = temp_row + 1

            objDestinationWorkSheet.Range(ToAlpha(counter) & CStr(temp_row)).Value = "nRMSE"
            objDestinationWorkSheet.Range(ToAlpha(counter + 1) & CStr(temp_row)).Value = nRMSE
            temp_row = temp_row + 1

            objDestinationWorkSheet.Range(ToAlpha(counter) & CStr(temp_row)).Value = "EF"
            objDestinationWorkSheet.Range(ToAlpha(counter + 1) & CStr(temp_row)).Value = EF
            temp_row = temp_row + 1

            objDestinationWorkSheet.Range(ToAlpha(counter) & CStr(temp_row)).Value = "EF1"
            objDestinationWorkSheet.Range(ToAlpha(counter + 1) & CStr(temp_row)).Value = EF1
            temp_row = temp_row + 1

            objDestinationWorkSheet.Range(ToAlpha(counter) & CStr(temp_row)).Value = "C"
            objDestinationWorkSheet.Range(ToAlpha(counter + 1) & CStr(temp_row)).Value = c
            temp_row = temp_row + 1

            ' The row labelled d shows D, the row labelled d1 shows d_1prime, and the last row,
            ' d1', shows d_1.
            objDestinationWorkSheet.Range(ToAlpha(counter) & CStr(temp_row)).Value = "d"
            objDestinationWorkSheet.Range(ToAlpha(counter + 1) & CStr(temp_row)).Value = D
            temp_row = temp_row + 1

            objDestinationWorkSheet.Range(ToAlpha(counter) & CStr(temp_row)).Value = "Paired T Statistic"
            objDestinationWorkSheet.Range(ToAlpha(counter + 1) & CStr(temp_row)).Value = T_stat
            temp_row = temp_row + 1

            objDestinationWorkSheet.Range(ToAlpha(counter) & CStr(temp_row)).Value = "N"
            objDestinationWorkSheet.Range(ToAlpha(counter + 1) & CStr(temp_row)).Value = count
            temp_row = temp_row + 1

            objDestinationWorkSheet.Range(ToAlpha(counter) & CStr(temp_row)).Value = "d1"
            objDestinationWorkSheet.Range(ToAlpha(counter + 1) & CStr(temp_row)).Value = d_1prime
            temp_row = temp_row + 1

            objDestinationWorkSheet.Range(ToAlpha(counter) & CStr(temp_row)).Value = "d1'"
            objDestinationWorkSheet.Range(ToAlpha(counter + 1) & CStr(temp_row)).Value = d_1

            ' Labels are right-aligned and values shown with two decimals across the block's 13
            ' rows, data_row through temp_row.
            objDestinationWorkSheet.Range(ToAlpha(counter) & CStr(data_row) & ":" & ToAlpha(counter) & CStr(temp_row)).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            objDestinationWorkSheet.Range(ToAlpha(counter + 1) & CStr(data_row) & ":" & ToAlpha(counter + 1) & CStr(temp_row)).NumberFormat = "0.00"

            ' Each block uses two columns and leaves three empty before the next, so blocks start
            ' at counter values 2, 7, 12 and so on.
            counter = counter + 5

        Next

        ' temp_row is the last value row of the final block, so the note goes just below it in
        ' column 1. The note's figure uses the same 0.00 format as the values.
        objDestinationWorkSheet.Range(ToAlpha(1) & CStr(temp_row + 1)).Value = "Note: 65535.00 represents an unavailable value"

        rngTest = Nothing

        ' Alerts are switched off only around the Replace, so Excel shows no dialog while it runs.
        g_objExcel.DisplayAlerts = False

        ' Only cells that hold exactly -99 are cleared, up to the first statistics row.
        objDestinationWorkSheet.Range("B3:" & ToAlpha(counter) & data_row.ToString).Replace("-99", "", Excel.XlLookAt.xlWhole, Excel.XlSearchOrder.xlByRows)

        g_objExcel.DisplayAlerts = True

    End Sub

End Module
End Namespace
