''' <summary>Acts on a dialog that the program opens modally, as a user would.</summary>
Friend Module FormCalls

    ''' <summary>
    ''' Runs start; once a form of type T is shown, runs act on it (act closes it). Fails when
    ''' no such form opened or act failed.
    ''' </summary>
    Sub WhileOpen(Of T As Form)(start As Action, act As Action(Of T))
        Dim acted As Boolean = False
        Dim failure As Exception = Nothing
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim form = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                                   If form Is Nothing Then Return
                                   timer.Stop()
                                   acted = True
                                   Try
                                       act(form)
                                   Catch ex As Exception
                                       failure = ex
                                       form.Close()
                                   End Try
                               End Sub
        timer.Start()
        Try
            start()
        Finally
            timer.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New Exception("Acting on " & GetType(T).Name & " failed", failure)
        Assert.True(acted, GetType(T).Name & " did not open")
    End Sub

    ''' <summary>Lets the form's own timers and events run until the condition holds (at most 10 s).</summary>
    Sub WaitFor(condition As Func(Of Boolean))
        Dim until = DateTime.Now.AddSeconds(10)
        While Not condition()
            If DateTime.Now > until Then Throw New TimeoutException("The form did not get there.")
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

End Module
