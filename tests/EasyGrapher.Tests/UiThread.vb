Imports System.Collections.Concurrent
Imports System.Threading

''' <summary>
''' Runs each test's steps on one lasting STA thread, as the program's own UI thread would, so the
''' forms' default instances and modal dialogs live on the same thread from test to test.
''' </summary>
Module UiThread
    Private ReadOnly queue As New BlockingCollection(Of Action)
    Private worker As Thread

    Sub Run(ByVal steps As Action)
        If worker Is Nothing Then
            worker = New Thread(Sub()
                                    For Each a As Action In queue.GetConsumingEnumerable()
                                        a()
                                    Next
                                End Sub)
            worker.SetApartmentState(ApartmentState.STA)
            worker.IsBackground = True
            worker.Start()
        End If
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim
        queue.Add(Sub()
                      Try
                          steps()
                      Catch ex As Exception
                          failure = ex
                      End Try
                      done.Set()
                  End Sub)
        If Not done.Wait(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("UI thread blocked (a modal box?)")
        If failure IsNot Nothing Then Throw New Exception(failure.ToString(), failure)
    End Sub
End Module
