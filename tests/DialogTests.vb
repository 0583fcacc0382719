Imports AscentRelease
Imports SyncTool

Public Class DialogTests

    ''' <summary>The export connector setup, with the data, of a batch class that points at a copy of the sample project.</summary>
    Private Function ReleaseSetupOnSynchronizedBatchClass(data As ReleaseSetupData) As Object
        Dim app = NewApplication("LCI.Mailroom", "Extraction Server")
        CreateByProgId("SyncTool_NET.MailroomServerSetup").Application = app
        app.ActiveBatchClass.CustomStorageString("TM.ProjectTemp") = modXML.DoUTF7Encoding(CopySampleProject())
        Dim release = CreateByProgId("SyncTool.ReleaseSetup")
        release.SetupData = data
        Return release
    End Function

    ''' <summary>
    ''' With the plug-ins set up, OpenScript must return OK before RunUI is called, and CloseScript
    ''' follows once the form has closed.
    ''' </summary>
    <Fact>
    Public Sub ExportConnectorSetupStoresTheStatisticsSettingsAndDropsSampleSettings()
        Dim data As New ReleaseSetupData()
        ' A sample setting is put in before the run so that the last assertion can show that
        ' confirming the setup removes it.
        data.CustomProperties("NewSamples.Folder") = "/old"
        Dim release = ReleaseSetupOnSynchronizedBatchClass(data)
        Dim folder = NewFolder()
        Dim result As Object = Nothing

        Assert.Equal(KfxReturnValue.kfxRetVal_OK, release.OpenScript())
        ' RunUI blocks in the modal form's message loop, so WhileOpen's timer fills and confirms
        ' the form from inside that loop, and result is set only after the form closes.
        WhileOpen(Of frmSetup)(Sub() result = release.RunUI(),
                               Sub(form)
                                   ' The index field list is filled after the form is shown, so
                                   ' the test waits for items before choosing; otherwise the
                                   ' SelectedItem assignment would find no matching entry.
                                   WaitFor(Function() form.cbIndexField.Items.Count > 0)
                                   form.rbAccess.Checked = True
                                   form.tbDBFile.Text = folder
                                   form.rbIfValue.Checked = True
                                   form.cbIndexField.SelectedItem = "InvoiceNumber"
                                   form.btnOK.PerformClick()
                               End Sub)
        release.CloseScript()

        Assert.Equal(KfxReturnValue.kfxRetVal_OK, result)
        ' The choices on the form map to these properties: rbAccess gives "Access", tbDBFile gives
        ' DatabasePath, and cbIndexField gives IndexField.
        Assert.Equal("Access", data.CustomProperties("Stats.DatabaseType"))
        Assert.Equal(folder, data.CustomProperties("Stats.DatabasePath"))
        Assert.Equal("InvoiceNumber", data.CustomProperties("Stats.IndexField"))
        Assert.False(data.CustomProperties.ContainsKey("NewSamples.Folder"))
    End Sub

    <Fact>
    Public Sub AnEmptyFolderIsRefusedAndTheFormStaysOpenForTheCorrection()
        Dim data As New ReleaseSetupData()
        Dim release = ReleaseSetupOnSynchronizedBatchClass(data)
        Dim folder = NewFolder()
        Dim refusal As List(Of String) = Nothing
        Dim openAfterRefusal As Boolean
        Dim result As Object = Nothing
        ' This timer is created outside the form action so that it can fire after the action has
        ' returned, while RunUI's modal loop runs again. It is disposed once WhileOpen returns.
        Dim correction As New Timer With {.Interval = 50}

        WhileOpen(Of frmSetup)(Sub() result = release.RunUI(),
                               Sub(form)
                                   WaitFor(Function() form.cbIndexField.Items.Count > 0)
                                   form.rbAccess.Checked = True
                                   form.tbDBFile.Text = ""
                                   ' The message box is armed before the click because the modal
                                   ' box blocks PerformClick until it is answered. refusal then
                                   ' holds the box's title at index 0 and its text at index 1.
                                   refusal = AnswerNext("OK")
                                   form.btnOK.PerformClick()
                                   ' back in the form's loop, a form that stayed open takes the folder
                                   AddHandler correction.Tick, Sub()
                                                                   correction.Stop()
                                                                   ' Visibility is read before the second OK. This
                                                                   ' shows that the refusal left the form open rather
                                                                   ' than closing it.
                                                                   openAfterRefusal = form.Visible
                                                                   form.tbDBFile.Text = folder
                                                                   form.btnOK.PerformClick()
                                                               End Sub
                                   correction.Start()
                               End Sub)
        correction.Dispose()

        Assert.Equal("Enter the folder of the statistics database.", refusal(1))
        Assert.True(openAfterRefusal)
        Assert.Equal(KfxReturnValue.kfxRetVal_OK, result)
        Assert.Equal(folder, data.CustomProperties("Stats.DatabasePath"))
    End Sub

    <Fact>
    Public Sub WithoutSynchronizedProjectTheSetupSaysSoAndCancels()
        ' Unlike ReleaseSetupOnSynchronizedBatchClass, no "TM.ProjectTemp" value is stored in the
        ' batch class, so the setup has no project to find.
        CreateByProgId("SyncTool_NET.MailroomServerSetup").Application = NewApplication("LCI.Mailroom", "Extraction Server")
        Dim release = CreateByProgId("SyncTool.ReleaseSetup")
        release.SetupData = New ReleaseSetupData()

        ' The answer is armed before RunUI because RunUI shows the box itself and returns without
        ' opening a form, so WhileOpen is not used.
        Dim message = AnswerNext("OK")
        Dim result = release.RunUI()

        Assert.Equal("The synchronized project cannot be found.", message(1))
        Assert.Equal(KfxReturnValue.kfxRetVal_CANCEL, result)
    End Sub

    <Fact>
    Public Sub FormTypeSelectionReturnsTheChosenFormType()
        Dim chosen As String = Nothing

        ' Start receives the form type names separated by semicolons. Index 1 selects the second
        ' name, "FT_Letter".
        WhileOpen(Of frmSelectFormType)(Sub() chosen = New frmSelectFormType().Start("FT_Invoice;FT_Letter", Nothing),
                                        Sub(form)
                                            form.lstFormTypes.SelectedIndex = 1
                                            form.btnOK.PerformClick()
                                        End Sub)

        Assert.Equal("FT_Letter", chosen)
    End Sub

    <Fact>
    Public Sub ProgressFillsItsTemplateAndFollowsTheStatus()
        Using progress As New frmProgress()
            ' Init places both strings into the lblInitialize template. The assertions use
            ' Contains because the template adds its own text around them.
            progress.Init("Document Extraction", "Synchronization Tool")
            ' The arguments 3 and 7 become the progress bar's Value and Maximum, and the text
            ' becomes lblStatus.
            progress.UpdateStatus("Loading class Invoice", 3, 7)

            Assert.Contains("Document Extraction", progress.lblInitialize.Text)
            Assert.Contains("Synchronization Tool", progress.lblInitialize.Text)
            Assert.Equal("Loading class Invoice", progress.lblStatus.Text)
            Assert.Equal(3, progress.prbMain.Value)
            Assert.Equal(7, progress.prbMain.Maximum)
        End Using
    End Sub

End Class
