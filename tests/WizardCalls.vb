Imports Kofax.Capture.AdminModule.InteropServices
Imports SyncTool

''' <summary>The user's side of the synchronization wizard: opened from the Batch Class menu, driven by its tools.</summary>
Friend Module WizardCalls

    ''' <summary>
    ''' Opens the wizard from the Batch Class menu on a batch class that points at a copy of the
    ''' sample project (its text changed by editProject where given), waits until the project is
    ''' shown, and acts on it; returns the host application.
    ''' </summary>
    Function OpenWizard(act As Action(Of frmMain2), Optional editProject As Func(Of String, String) = Nothing) As HostApplication
        Dim app = NewApplication("LCI.Mailroom", "Extraction Server", "Extraction Server 2")
        Dim setup = CreateByProgId("SyncTool_NET.MailroomServerSetup")
        setup.Application = app
        Dim project = CopySampleProject()
        If editProject IsNot Nothing Then File.WriteAllText(project, editProject(File.ReadAllText(project)))
        app.ActiveBatchClass.CustomStorageString("TM.ProjectTemp") = modXML.DoUTF7Encoding(project)
        WhileOpen(Of frmMain2)(Sub() Send(setup, 15, "Synchronize Extraction Project..."),
                               Sub(wizard)
                                   WaitFor(Function() wizard.Enabled AndAlso wizard.Tree_Classes.ListCount > 1)
                                   act(wizard)
                               End Sub)
        Return app
    End Function

    ''' <summary>Clicks the project class and creates a document class with a form type for it.</summary>
    Sub CreateDocumentClassFor(wizard As frmMain2, className As String)
        ClickRow(wizard.Tree_Classes, wizard.Tree_Classes.FindStringExact(0, 0, className))
        wizard.btnCreateDocClass.PerformClick()
    End Sub

    ''' <summary>Clicks the wizard's menu item of that caption, as the user does.</summary>
    Sub ClickTool(wizard As frmMain2, caption As String)
        Dim items = wizard.Controls.OfType(Of Control)().SelectMany(Function(c) c.Controls.OfType(Of MenuStrip)()).
            SelectMany(Function(m) m.Items.OfType(Of ToolStripMenuItem)()).SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripItem)())
        items.First(Function(i) i.Text.Replace("&", "") = caption).PerformClick()
    End Sub

    ''' <summary>Clicks the item of that caption in the wizard's open context menu.</summary>
    Sub ClickPopupItem(wizard As frmMain2, caption As String)
        Dim popups = DirectCast(wizard.utmMain.GetType().GetField("_popups", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(wizard.utmMain), IDictionary(Of String, ContextMenuStrip))
        Dim menu = popups.Values.Single(Function(m) m.Visible)
        menu.Items.OfType(Of ToolStripItem)().First(Function(i) i.Text.Replace("&", "") = caption).PerformClick()
        menu.Close()
    End Sub

    ''' <summary>Renames the document classes tree's row through the Rename tool, ending with Enter.</summary>
    Sub RenameRow(wizard As frmMain2, row As Integer, newName As String)
        ClickRow(wizard.Tree_DocClasses, row)
        ClickTool(wizard, "Rename")
        TypeIntoEditor(wizard.Tree_DocClasses, newName)
    End Sub

End Module
