''' <summary>Acts on a dialog that the program opens modally, as a user would.</summary>
Friend Module FormCalls

    ''' <summary>
    ''' Runs start; once a form of type T is shown, runs act on it (act closes it). Fails when
    ''' no such form opened or act failed; a failed act drops the answers still waiting and closes
    ''' the form, answering Yes to a question.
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
                                       For Each waiting In _waitingAnswers.ToList()
                                           waiting.Dispose()
                                       Next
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

    Private ReadOnly _waitingAnswers As New List(Of Timer)

    ''' <summary>
    ''' Answers the next message box the program shows with the button of that caption; returns
    ''' the list that then holds the box's title and text.
    ''' </summary>
    Function AnswerNext(buttonCaption As String) As List(Of String)
        Dim titles As New List(Of String)
        Dim timer As New Timer With {.Interval = 50}
        _waitingAnswers.Add(timer)
        AddHandler timer.Disposed, Sub() _waitingAnswers.Remove(timer)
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

    ''' <summary>
    ''' Chooses the file in the next file dialog the program opens, as the user types its folder and
    ''' then its name, clicking Open after each.
    ''' </summary>
    Sub ChooseFile(fileName As String)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "DialogForm")
                                   If dialog Is Nothing Then Return
                                   timer.Dispose()
                                   ' The file's folder first: the dialog refuses any name while it stands in a folder that is gone.
                                   For Each name In {IO.Path.GetDirectoryName(fileName), fileName}
                                       Descendants(dialog).OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).OrderBy(Function(c) c.Top).First().Text = name
                                       Descendants(dialog).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Types the text into the tree grid's open cell editor and presses the key there.</summary>
    Sub TypeIntoEditor(tree As Control, text As String, Optional key As Keys = Keys.Enter)
        Dim editor = FindGrid(tree).Controls.OfType(Of TextBox)().Single()
        editor.Text = text
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(editor, {New KeyEventArgs(key)})
    End Sub

    ''' <summary>The controls inside the parent, at every depth.</summary>
    Function Descendants(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Descendants(c)))
    End Function

    ''' <summary>Clicks a cell of the tree grid's row (rows expanded), as the mouse does.</summary>
    Sub ClickRow(tree As Control, row As Integer, Optional column As Integer = 0, Optional button As MouseButtons = MouseButtons.Left)
        Dim grid = FindGrid(tree)
        Application.DoEvents()
        Dim cell = grid.GetCellDisplayRectangle(column, row, False)
        Dim args As New MouseEventArgs(button, 1, If(column = 0, cell.Right - 4, cell.Left + 4), cell.Top + cell.Height \ 2, 0)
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
