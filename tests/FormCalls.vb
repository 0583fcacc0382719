''' <summary>Acts on a dialog that the program opens modally, as a user would.</summary>
Friend Module FormCalls

    ''' <summary>
    ''' Runs start; once a form of type T is shown, runs act on it (act closes it). Fails when
    ''' no such form opened or act failed; a failed act closes the form, answering Yes to a question.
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
                                       AnswerNext("Yes")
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

    ''' <summary>
    ''' Answers the next message box the program shows with the button of that caption; returns
    ''' the list that then holds the box's title and text.
    ''' </summary>
    Function AnswerNext(buttonCaption As String) As List(Of String)
        Dim titles As New List(Of String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm")
                                   If box Is Nothing Then Return
                                   timer.Dispose()
                                   titles.Add(box.Text)
                                   titles.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                                   box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = buttonCaption).PerformClick()
                               End Sub
        timer.Start()
        Return titles
    End Function

    ''' <summary>Clicks a cell of the tree grid's row (rows expanded), as the mouse does.</summary>
    Sub ClickRow(tree As Control, row As Integer, Optional column As Integer = 0)
        Dim grid = FindGrid(tree)
        Dim cell = grid.GetCellDisplayRectangle(column, row, False)
        Dim args As New MouseEventArgs(MouseButtons.Left, 1, If(column = 0, cell.Right - 4, cell.Left + 4), cell.Top + cell.Height \ 2, 0)
        For Each name In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {args})
        Next
    End Sub

    Private Function FindGrid(parent As Control) As DataGridView
        For Each child As Control In parent.Controls
            Dim grid = If(TryCast(child, DataGridView), FindGrid(child))
            If grid IsNot Nothing Then Return grid
        Next
        Return Nothing
    End Function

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
