Imports Kofax.Capture.AdminModule.InteropServices
Imports SyncTool

Public Class ServerSetupTests

    ''' <summary>
    ''' The setup is returned late-bound so tests can call Send and ActionEvent on it; attaching the
    ''' application is the only step taken before its menus are checked.
    ''' </summary>
    Private Function AttachServerSetup(app As HostApplication) As Object
        Dim setup = CreateByProgId("SyncTool_NET.MailroomServerSetup")
        setup.Application = app
        Return setup
    End Function

    <Fact>
    Public Sub AttachAddsTheTwoBatchClassMenus()
        Dim app = NewApplication("LCI.Mailroom", "Scan", "Extraction Server")
        AttachServerSetup(app)

        ' Attaching alone adds exactly these two menu items, in this order, both under the
        ' BatchClass parent menu.
        Assert.Equal({"Synchronize Extraction Project...", "Extended Synchronization Settings..."}, app.Menus.Select(Function(m) m.Text))
        Assert.All(app.Menus, Sub(m) Assert.Equal("BatchClass", m.ParentMenu))
    End Sub

    <Fact>
    Public Sub CancelRestartsTheEverySecondCallRuleOfPublishErrors()
        Dim setup = AttachServerSetup(NewApplication("LCI.Mailroom", "Scan", "Extraction Server"))

        ' Even with no project stored, the first 1001 reports nothing; only the next call returns
        ' the missing-project message, and event 7 in between makes the following 1001 empty
        ' again.
        Assert.Empty(Send(setup, 1001))
        Send(setup, 7)
        Assert.Empty(Send(setup, 1001))
        Assert.Contains("No extraction project is synchronized", CStr(Send(setup, 1001)(1)))
    End Sub

    <Fact>
    Public Sub ExportCopiesTheProjectFolderAndRefusesWithoutProject()
        Dim app = NewApplication("LCI.Mailroom", "Extraction Server")
        Dim setup = AttachServerSetup(app)
        Dim project = CopySampleProject()
        ' A nested folder holding a file checks that export copies the project's whole folder
        ' tree, not only the .fpr file.
        Directory.CreateDirectory(Path.Combine(Path.GetDirectoryName(project), "Classifiers"))
        File.WriteAllText(Path.Combine(Path.GetDirectoryName(project), "Classifiers", "layout.bin"), "x")
        Dim target = NewFolder()
        Dim cancel As Integer

        ' No project path is stored yet, so the export sets cancel to a non-zero value.
        setup.ActionEvent(1017, New ExportEventArgs(app.ActiveBatchClass, target), cancel)
        Assert.NotEqual(0, cancel)

        app.ActiveBatchClass.CustomStorageString("TM.ProjectTemp") = modXML.DoUTF7Encoding(project)
        ' cancel is passed by reference and still holds the refused call's value, so it is cleared
        ' before the retry.
        cancel = 0
        setup.ActionEvent(1017, New ExportEventArgs(app.ActiveBatchClass, target), cancel)
        Assert.Equal(0, cancel)
        Assert.True(File.Exists(Path.Combine(target, "Sample.fpr")))
        Assert.True(File.Exists(Path.Combine(target, "Classifiers", "layout.bin")))
    End Sub

    <Fact>
    Public Sub ImportCopiesTheProjectIntoTheServerAndPointsTheBatchClassAtIt()
        NewServer()
        Dim app = NewApplication("LCI.Mailroom", "Extraction Server")
        Dim setup = AttachServerSetup(app)
        Dim exported = Path.GetDirectoryName(CopySampleProject())
        ' The stored path points somewhere else; after import it must be replaced with the path of
        ' the copy inside the server folder.
        app.ActiveBatchClass.CustomStorageString("TM.ProjectTemp") = modXML.DoUTF7Encoding("/elsewhere/Sample.fpr")

        setup.ActionEvent(1016, New ImportEventArgs(app.ActiveBatchClass, exported), 0)

        ' The copy lands under the server path in TransformationDB\ImportedProjects, in a folder
        ' named after the project plus an eight-digit counter, 00000001 for the first import on
        ' the fresh server made by NewServer.
        Dim imported = Path.Combine(Kofax.Capture.Backend.CaptureBackend.Default.CaptureInfo.ServerPath, "TransformationDB", "ImportedProjects", "Sample_00000001", "Sample.fpr")
        Assert.True(File.Exists(imported))
        Assert.Equal(imported, modXML.DoUTF7Decoding(app.ActiveBatchClass.CustomStorageString("TM.ProjectTemp")))
        ' Import also sets TM.ProjectImported to "1".
        Assert.Equal("1", app.ActiveBatchClass.CustomStorageString("TM.ProjectImported"))
    End Sub

    <Fact>
    Public Sub ProjectPathCallbackAnswersTheActiveBatchClassProject()
        Dim app = NewApplication("LCI.Mailroom", "Extraction Server")
        AttachServerSetup(app)
        ' Non-ASCII characters go through the UTF-7 storage encoding and must come back unchanged
        ' from the static path handler, which reads the active batch class.
        app.ActiveBatchClass.CustomStorageString("TM.ProjectTemp") = modXML.DoUTF7Encoding("/projects/Ünïcode Sample.fpr")

        Assert.Equal("/projects/Ünïcode Sample.fpr", Kofax.Capture.Statistic.Release.Ui.ProjectPathHandler.RequestPath())
    End Sub

    <Fact>
    Public Sub BatchFolderNamesCountUpInTheDatabaseFolder()
        NewServer()
        Dim setup As MailroomServerSetup = AttachServerSetup(NewApplication("LCI.Mailroom", "Extraction Server"))

        ' Successive calls count up from 00000001 on a fresh server, zero-padded to eight digits.
        Assert.Equal("00000001", setup.GetNextUniqueBatchFolderName())
        Assert.Equal("00000002", setup.GetNextUniqueBatchFolderName())
    End Sub

    <Fact>
    Public Sub AppDomainStarterHandsOutTheServerSetup()
        Dim starter = CreateByProgId("SyncTool.AppDomainStarter")

        ' Creating the sync object also leaves the shared server module name set to "Extraction
        ' Server".
        Assert.IsType(Of MailroomServerSetup)(starter.CreateSyncObject())
        Assert.Equal("Extraction Server", m_IOEMSyncTool.ServerModule)
    End Sub

    ''' <summary>Points the batch class at the project, as synchronizing it does.</summary>
    Private Sub PointAtSynchronizedProject(app As HostApplication, project As String)
        ' The checksum comes from loading the project and the last-saved value is the file's write
        ' time as a UTC file time, so any later edit of the file no longer matches what is stored
        ' here.
        Dim loaded As New Kofax.Cascade.Project.CscProject()
        loaded.Load(project)
        With app.ActiveBatchClass
            .CustomStorageString("TM.ProjectTemp") = modXML.DoUTF7Encoding(project)
            .CustomStorageString("TM.ProjectLastSaved") = CStr(File.GetLastWriteTimeUtc(project).ToFileTimeUtc())
            .CustomStorageString("TM.ProjectCheckSum") = CStr(loaded.ProjectCheckSum)
            .CustomStorageString("TM.GUID") = Guid.NewGuid().ToString()
        End With
    End Sub

    <Fact>
    Public Sub PublishCopiesTheProjectIntoTheCustomDataFolderUnderItsFileName()
        NewServer()
        Dim app = NewApplication("LCI.Mailroom", "Extraction Server", "Extraction Server 2")
        Dim setup = AttachServerSetup(app)
        Dim project = CopySampleProject()
        ' Foldering is turned off in the project text before its markers are recorded, so the
        ' stored checksum and time describe the edited file.
        File.WriteAllText(project, File.ReadAllText(project).Replace("<Foldering enabled=""true"">", "<Foldering enabled=""false"">"))
        PointAtSynchronizedProject(app, project)
        ' TM.COPYPROJECT set to "1" makes the second 1001 copy the project into the batch class's
        ' custom data folder.
        app.ActiveBatchClass.CustomStorageString("TM.COPYPROJECT") = "1"

        Send(setup, 1001)
        Dim errors = Send(setup, 1001)

        ' The error list is the assertion message, so a failed copy shows what the setup reported.
        Assert.True(File.Exists(Path.Combine(app.ActiveBatchClass.CustomDataFolder("LCI.Mailroom"), "Sample.fpr")), String.Join(vbLf, errors))
        ' After the copy TM.Project holds only the file name, not the full path.
        Assert.Equal("Sample.fpr", modXML.DoUTF7Decoding(app.ActiveBatchClass.CustomStorageString("TM.Project")))
    End Sub

    <Fact>
    Public Sub PublishErrorsReportAProjectChangedSinceSynchronization()
        NewServer()
        Dim app = NewApplication("LCI.Mailroom", "Extraction Server", "Extraction Server 2")
        Dim setup = AttachServerSetup(app)
        Dim project = CopySampleProject()
        PointAtSynchronizedProject(app, project)
        Send(setup, 1001)
        ' Right after the markers are recorded nothing reports a change; event 7 then resets the
        ' pair for the second round.
        Assert.DoesNotContain(Send(setup, 1001), Function(e) CStr(e).Contains("has changed"))
        Send(setup, 7)

        ' Editing the text makes the file differ from the recorded checksum and write time.
        File.WriteAllText(project, File.ReadAllText(project).Replace("Sample project", "Changed project"))

        Send(setup, 1001)
        Assert.Contains(Send(setup, 1001), Function(e) CStr(e).Contains("The project has changed since it was synchronized."))
    End Sub

    <Fact>
    Public Sub PublishWarnsOfFieldsWhoseModulesAreMissing()
        Dim app = NewApplication("LCI.Mailroom", "Extraction Server")
        Dim setup = AttachServerSetup(app)
        app.ActiveBatchClass.CustomStorageString("TM.ProjectTemp") = modXML.DoUTF7Encoding(CopySampleProject())

        ' With a project stored but no correction or verification module in the queue, event 1000
        ' returns one warning per missing module after the leading entry that Skip(1) drops.
        Dim warnings = Send(setup, 1000)

        Assert.Equal({"The project has fields to correct, but the module ""Extraction Correction"" is not in the queue. Change the fields in Project Builder or add the module.",
                      "The project has fields to verify, but the module ""Extraction Verification"" is not in the queue. Change the fields in Project Builder or add the module."}, warnings.Skip(1))
    End Sub

    <Fact>
    Public Sub ExtendedSettingsAreStoredInTheBatchClassOnOK()
        Dim app = NewApplication("LCI.Mailroom", "Extraction Server")
        Dim setup = AttachServerSetup(app)
        app.ActiveBatchClass.CustomStorageString("TM.ProjectTemp") = modXML.DoUTF7Encoding(CopySampleProject())
        app.ActiveBatchClass.CustomStorageString("TM.COPYPROJECT") = "1"

        ' WhileOpen runs the first action, which opens the modal dialog, and hands the dialog to
        ' the second; the check box starts checked from the stored "1".
        WhileOpen(Of dlgProperties)(Sub() Send(setup, 15, "Extended Synchronization Settings..."),
                                    Sub(dialog)
                                        Assert.True(dialog.chkCopyProject.Checked)
                                        dialog.chkCopyProject.Checked = False
                                        dialog.btnOK.PerformClick()
                                    End Sub)

        ' OK writes the unchecked box back to the batch class as "0".
        Assert.Equal("0", app.ActiveBatchClass.CustomStorageString("TM.COPYPROJECT"))
    End Sub

End Class
