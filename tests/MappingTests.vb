Imports Kofax.Capture.Mailroom.Common
Imports SyncTool

Public Class MappingTests

    <Fact>
    Public Sub SynchronizedBatchClassOpensAgainWithItsMapping()
        ' The backend's server path is pointed at a new empty folder, so the synchronized objects
        ' are written where no earlier test left any.
        NewServer()
        Dim app = NewApplication("LCI.Mailroom", "Extraction Server")
        Dim fieldType = app.CreateFieldType("ExtractionFieldType")
        CreateByProgId("SyncTool_NET.MailroomServerSetup").Application = app
        Dim errors As String = ""
        Dim setup As New BatchMappingSetup(app.ActiveBatchClass)
        setup.ResetProject([Global].LoadProject(CopySampleProject(), errors), False)
        setup.AscentDfltFieldType = fieldType

        Dim invoices As New DocClassData(False, "Invoices", setup)
        setup.AddDocClassData(invoices)
        invoices.AddFormTypeData(New FormTypeData(setup, False, "FT_Invoice", "Invoices"))
        setup.AddResultMappingForClass("FT_Invoice", "DomesticInvoice", "")
        invoices.AssignField("InvoiceNumber", "Number")
        ' Customers is mapped to folder level 1 in three places: the folder mapping, the folder
        ' class data, and the assigned class for level 1.
        setup.BatchMapping.FolderMappings.Add("customers", New ACFolderMapping("Customers") With {.AssignedFolderLevel = 1})
        setup.AddFolderClassData(New FolderClassData(setup, False, "Customers"))
        setup.BatchMapping.AssignedACFolderClass(1) = "Customers"
        ' CreateAscentObjects must succeed before Synchronize, and the setup is disposed before a
        ' second one is opened on the same batch class.
        Assert.True(setup.CreateAscentObjects())
        setup.BatchMapping.Synchronize()
        setup.Dispose()

        ' The reopened setup is given no project, so ProjectIsLoaded being true shows that the
        ' project location was stored with the batch class.
        Dim reopened As New BatchMappingSetup(app.ActiveBatchClass)
        Assert.True(reopened.ProjectIsLoaded)
        Dim docClass = reopened.GetDocClassData("Invoices")
        Assert.True(docClass.ExistsInCapture)
        Assert.True(docClass.GetFormTypeData("FT_Invoice").ExistsInCapture)
        Assert.True(docClass.GetFormTypeData("FT_Invoice").ResultMappingExists("DomesticInvoice"))
        ' The field mapping assigned earlier, from InvoiceNumber to Number, must be read back
        ' together with its capture field.
        Assert.Equal("Number", docClass.GetFieldMapping("InvoiceNumber").ACFieldName)
        Assert.True(docClass.GetFieldMapping("InvoiceNumber").ExistsInAC)
        Assert.True(reopened.GetFolderClassData("Customers").ExistsInCapture)
        Assert.Equal("Customers", reopened.BatchMapping.AssignedACFolderClass(1))
    End Sub

End Class
