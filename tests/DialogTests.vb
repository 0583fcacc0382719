Imports AscentRelease
Imports SyncTool

Public Class DialogTests

    <Fact>
    Public Sub R1_ExportConnectorSetupStoresTheStatisticsSettingsAndDropsSampleSettings()
        Dim app = NewApplication("LCI.Mailroom", "Extraction Server")
        CreateByProgId("SyncTool_NET.MailroomServerSetup").Application = app
        app.ActiveBatchClass.CustomStorageString("TM.ProjectTemp") = modXML.DoUTF7Encoding(CopySampleProject())
        Dim data As New ReleaseSetupData()
        data.CustomProperties("NewSamples.Folder") = "/old"
        Dim release = CreateByProgId("SyncTool.ReleaseSetup")
        release.SetupData = data
        Dim folder = NewFolder()
        Dim result As Object = Nothing

        Assert.Equal(KfxReturnValue.kfxRetVal_OK, release.OpenScript())
        WhileOpen(Of frmSetup)(Sub() result = release.RunUI(),
                               Sub(form)
                                   WaitFor(Function() form.cbIndexField.Items.Count > 0)
                                   form.rbAccess.Checked = True
                                   form.tbDBFile.Text = folder
                                   form.rbIfValue.Checked = True
                                   form.cbIndexField.SelectedItem = "InvoiceNumber"
                                   form.btnOK.PerformClick()
                               End Sub)
        release.CloseScript()

        Assert.Equal(KfxReturnValue.kfxRetVal_OK, result)
        Assert.Equal("Access", data.CustomProperties("Stats.DatabaseType"))
        Assert.Equal(folder, data.CustomProperties("Stats.DatabasePath"))
        Assert.Equal("InvoiceNumber", data.CustomProperties("Stats.IndexField"))
        Assert.False(data.CustomProperties.ContainsKey("NewSamples.Folder"))
    End Sub

    <Fact>
    Public Sub D2_FormTypeSelectionReturnsTheChosenFormType()
        Dim chosen As String = Nothing

        WhileOpen(Of frmSelectFormType)(Sub() chosen = New frmSelectFormType().Start("FT_Invoice;FT_Letter", Nothing),
                                        Sub(form)
                                            form.lstFormTypes.SelectedIndex = 1
                                            form.btnOK.PerformClick()
                                        End Sub)

        Assert.Equal("FT_Letter", chosen)
    End Sub

    <Fact>
    Public Sub D3_ProgressFillsItsTemplateAndFollowsTheStatus()
        Using progress As New frmProgress()
            progress.Init("Document Extraction", "Synchronization Tool")
            progress.UpdateStatus("Loading class Invoice", 3, 7)

            Assert.Contains("Document Extraction", progress.lblInitialize.Text)
            Assert.Contains("Synchronization Tool", progress.lblInitialize.Text)
            Assert.Equal("Loading class Invoice", progress.lblStatus.Text)
            Assert.Equal(3, progress.prbMain.Value)
            Assert.Equal(7, progress.prbMain.Maximum)
        End Using
    End Sub

End Class
