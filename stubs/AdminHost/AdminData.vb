' Host stand-in: the administration data file. It stands in for the host's database: modules with
' their queue names and setup ProgIds, field types, and batch classes with their queue, custom
' storage strings and contents. Paths in it are relative to the file.
'
' <Administration title="..." serverPath="server" dataFolder="data" configurationSet="Default" helpPath="">
'   <Module id="LCI.Mailroom" queue="Extraction Server" progId="SyncTool_NET.MailroomServerSetup" />
'   <FieldType name="ExtractionFieldType" sqlType="12" length="255" />
'   <BatchClass name="Invoices" active="true">
'     <Queue name="Scan" />
'     <CustomStorage name="TM.GUID" value="..." />
'     <DocumentClass name="Letter"> <FormType name="FT_Letter" /> <IndexField name="Sender" type="ExtractionFieldType" /> </DocumentClass>
'     <FolderClass name="Customer"> <IndexField name="Number" type="ExtractionFieldType" /> </FolderClass>
'     <BatchField name="Batch Number" type="ExtractionFieldType" />
'   </BatchClass>
' </Administration>
Imports Kofax.Capture.AdminModule.InteropServices

Public Class ModuleInfo
    Public Property ID As String
    Public Property Queue As String
    Public Property ProgId As String
End Class

Public Module AdminData

    ''' <summary>Reads the file into the application and the host's settings; returns the modules.</summary>
    Public Function Load(file As String, app As HostApplication) As List(Of ModuleInfo)
        Dim root = XDocument.Load(file).Root
        Dim folder = Path.GetDirectoryName(Path.GetFullPath(file))
        Dim info = Kofax.Capture.Backend.CaptureBackend.Default.CaptureInfo
        info.AppTitle = If(root.@title, info.AppTitle)
        info.ServerPath = Path.Combine(folder, If(root.@serverPath, "server"))
        HostApplication.DataFolder = Path.Combine(folder, If(root.@dataFolder, "data"))
        Dim configuration = Kofax.Capture.Backend.CaptureBackend.Default.Configuration
        configuration.ActiveConfigurationSet = If(root.@configurationSet, configuration.ActiveConfigurationSet)
        If root.@helpPath IsNot Nothing Then configuration.HelpPath = root.@helpPath
        For Each t In root.<FieldType>
            Dim fieldType = app.CreateFieldType(t.@name)
            fieldType.SqlType = CInt(If(t.@sqlType, "12"))
            fieldType.Length = CInt(If(t.@length, "255"))
        Next
        For Each b In root.<BatchClass>
            Dim batchClass = ReadBatchClass(b, app)
            If b.@active = "true" Then app.ActiveBatchClass = batchClass
        Next
        Return root.<Module>.Select(Function(m) New ModuleInfo With {.ID = m.@id, .Queue = m.@queue, .ProgId = m.@progId}).ToList()
    End Function

    ''' <summary>Creates the batch class of the element in the application, under a new name when the name is taken.</summary>
    Public Function ReadBatchClass(b As XElement, app As HostApplication) As HostBatchClass
        Dim name = b.@name, n = 1
        While DirectCast(app.BatchClasses, HostBatchClasses).Find(name) IsNot Nothing
            n += 1
            name = b.@name & " " & n
        End While
        Dim batchClass = app.CreateBatchClass(name)
        For Each q In b.<Queue>
            batchClass.AddQueue(q.@name)
        Next
        For Each c In b.<CustomStorage>
            batchClass.CustomStorageString(c.@name) = c.@value
        Next
        For Each d In b.<DocumentClass>
            Dim docClass = If(DirectCast(app.DocumentClasses, HostDocumentClasses).Find(d.@name), app.CreateDocumentClass(d.@name))
            If docClass.FormTypes.Count = 0 Then
                For Each f In d.<FormType>
                    docClass.CreateFormType(f.@name)
                Next
                For Each f In d.<IndexField>
                    docClass.CreateIndexField(f.@name, app.FieldTypes(f.@type))
                Next
            End If
            batchClass.InsertDocumentClass(docClass)
        Next
        For Each d In b.<FolderClass>
            Dim folderClass = If(DirectCast(app.FolderClasses, HostFolderClasses).Find(d.@name), app.CreateFolderClass(d.@name))
            If folderClass.IndexFields.Count = 0 Then
                For Each f In d.<IndexField>
                    folderClass.CreateIndexField(f.@name, app.FieldTypes(f.@type))
                Next
            End If
            batchClass.InsertFolderClass(folderClass)
        Next
        For Each f In b.<BatchField>
            batchClass.CreateBatchField(f.@name, app.FieldTypes(f.@type))
        Next
        Return batchClass
    End Function

    ''' <summary>The batch class as an element that ReadBatchClass reads back.</summary>
    Public Function WriteBatchClass(batchClass As HostBatchClass) As XElement
        Return <BatchClass name=<%= batchClass.Name %>>
                   <%= From q As IQueue In batchClass.AssignedQueues Select <Queue name=<%= q.Name %>/> %>
                   <%= From c In batchClass.CustomStorage Select <CustomStorage name=<%= c.Key %> value=<%= c.Value %>/> %>
                   <%= From d As IDocumentClass In batchClass.DocumentClasses Select
                       <DocumentClass name=<%= d.Name %>>
                           <%= From f As IFormType In d.FormTypes Select <FormType name=<%= f.Name %>/> %>
                           <%= From f As IIndexField In d.IndexFields Select <IndexField name=<%= f.Name %> type=<%= DirectCast(f.FieldType, IHostNamed).Name %>/> %>
                       </DocumentClass> %>
                   <%= From d As IFolderClass In batchClass.FolderClasses Select
                       <FolderClass name=<%= d.Name %>>
                           <%= From f As IIndexField In d.IndexFields Select <IndexField name=<%= f.Name %> type=<%= DirectCast(f.FieldType, IHostNamed).Name %>/> %>
                       </FolderClass> %>
                   <%= From f As IBatchField In batchClass.BatchFields Select <BatchField name=<%= f.Name %> type=<%= DirectCast(f.FieldType, IHostNamed).Name %>/> %>
               </BatchClass>
    End Function

End Module
