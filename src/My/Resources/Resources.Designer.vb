Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Public Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SyncTool.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property NewFolderClass_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NewFolderClass_16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property TableColIndexFieldsNew() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TableColIndexFieldsNew", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property TableColumnNew() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TableColumnNew", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property TableDefNew() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TableDefNew", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Public ReadOnly Property TableNew() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TableNew", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class frmMain2_lng
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SyncTool.frmMain2_lng", GetType(frmMain2_lng).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt; Batch Class &gt;.
        '''</summary>
        Friend Shared ReadOnly Property __Batch_Class__() As String
            Get
                Return ResourceManager.GetString("< Batch Class >", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt; Folder not mapped &gt;.
        '''</summary>
        Friend Shared ReadOnly Property __Folder_not_mapped__() As String
            Get
                Return ResourceManager.GetString("< Folder not mapped >", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt; Invalid project path &gt;.
        '''</summary>
        Friend Shared ReadOnly Property __Invalid_project_path__() As String
            Get
                Return ResourceManager.GetString("< Invalid project path >", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt; No Folder Classes available &gt;.
        '''</summary>
        Friend Shared ReadOnly Property __No_Folder_Classes_available__() As String
            Get
                Return ResourceManager.GetString("< No Folder Classes available >", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt; No Index Fields available &gt;.
        '''</summary>
        Friend Shared ReadOnly Property __No_Index_Fields_available__() As String
            Get
                Return ResourceManager.GetString("< No Index Fields available >", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt; No Table Fields available &gt;.
        '''</summary>
        Friend Shared ReadOnly Property __No_Table_Fields_available__() As String
            Get
                Return ResourceManager.GetString("< No Table Fields available >", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt; none &gt;.
        '''</summary>
        Friend Shared ReadOnly Property __none__() As String
            Get
                Return ResourceManager.GetString("< none >", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Batch Fields ....
        '''</summary>
        Friend Shared ReadOnly Property Batch_Fields____() As String
            Get
                Return ResourceManager.GetString("Batch Fields ...", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Capture_Formtype.
        '''</summary>
        Friend Shared ReadOnly Property Capture_Formtype() As String
            Get
                Return ResourceManager.GetString("Capture_Formtype", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Class has subclasses.
        '''</summary>
        Friend Shared ReadOnly Property Class_has_subclasses() As String
            Get
                Return ResourceManager.GetString("Class has subclasses", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Class has subclasses. Assign FT?.
        '''</summary>
        Friend Shared ReadOnly Property Class_has_subclasses__Assign_FT_() As String
            Get
                Return ResourceManager.GetString("Class has subclasses. Assign FT?", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Class has subclasses. Create DC + FT?.
        '''</summary>
        Friend Shared ReadOnly Property Class_has_subclasses__Create_DC___FT_() As String
            Get
                Return ResourceManager.GetString("Class has subclasses. Create DC + FT?", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Class has subclasses. Create FT?.
        '''</summary>
        Friend Shared ReadOnly Property Class_has_subclasses__Create_FT_() As String
            Get
                Return ResourceManager.GetString("Class has subclasses. Create FT?", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Classification Result.
        '''</summary>
        Friend Shared ReadOnly Property Classification_Result() As String
            Get
                Return ResourceManager.GetString("Classification Result", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Folder Classes.
        '''</summary>
        Friend Shared ReadOnly Property Column_AssignedFolderClasses() As String
            Get
                Return ResourceManager.GetString("Column_AssignedFolderClasses", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Learn from this batch.
        '''</summary>
        Friend Shared ReadOnly Property CSS_AllowOnlineLearning_OLEnabled() As String
            Get
                Return ResourceManager.GetString("CSS_AllowOnlineLearning_OLEnabled", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Display fields.
        '''</summary>
        Friend Shared ReadOnly Property DisplayFields() As String
            Get
                Return ResourceManager.GetString("DisplayFields", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Document Class.
        '''</summary>
        Friend Shared ReadOnly Property Document_Class() As String
            Get
                Return ResourceManager.GetString("Document Class", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Document classes.
        '''</summary>
        Friend Shared ReadOnly Property Document_Classes() As String
            Get
                Return ResourceManager.GetString("Document Classes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Document classes ....
        '''</summary>
        Friend Shared ReadOnly Property Document_classes____() As String
            Get
                Return ResourceManager.GetString("Document classes ...", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Documents.
        '''</summary>
        Friend Shared ReadOnly Property DocumentClass() As String
            Get
                Return ResourceManager.GetString("DocumentClass", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Done.
        '''</summary>
        Friend Shared ReadOnly Property Done() As String
            Get
                Return ResourceManager.GetString("Done", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Enter folder class name:.
        '''</summary>
        Friend Shared ReadOnly Property Enter_folder_class_name_() As String
            Get
                Return ResourceManager.GetString("Enter folder class name:", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Enter index field name:.
        '''</summary>
        Friend Shared ReadOnly Property Enter_index_field_name_() As String
            Get
                Return ResourceManager.GetString("Enter index field name:", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Enter unique name.
        '''</summary>
        Friend Shared ReadOnly Property Enter_unique_name() As String
            Get
                Return ResourceManager.GetString("Enter unique name", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Enter valid name.
        '''</summary>
        Friend Shared ReadOnly Property Enter_valid_name() As String
            Get
                Return ResourceManager.GetString("Enter valid name", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Invalid name.
        '''</summary>
        Friend Shared ReadOnly Property ERROR_InvalidName() As String
            Get
                Return ResourceManager.GetString("ERROR_InvalidName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The field is already defined as non-table field!.
        '''</summary>
        Friend Shared ReadOnly Property ErrorFieldAlreadyDefinedAsNonTableField() As String
            Get
                Return ResourceManager.GetString("ErrorFieldAlreadyDefinedAsNonTableField", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The field is already defined as table field!.
        '''</summary>
        Friend Shared ReadOnly Property ErrorFieldAlreadyDefinedAsTableField() As String
            Get
                Return ResourceManager.GetString("ErrorFieldAlreadyDefinedAsTableField", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The project uses more than one table model!.
        '''</summary>
        Friend Shared ReadOnly Property ErrorMultipleTableModelsUsed() As String
            Get
                Return ResourceManager.GetString("ErrorMultipleTableModelsUsed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Extraction Field.
        '''</summary>
        Friend Shared ReadOnly Property Extraction_Field() As String
            Get
                Return ResourceManager.GetString("Extraction Field", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Fields.
        '''</summary>
        Friend Shared ReadOnly Property Fields() As String
            Get
                Return ResourceManager.GetString("Fields", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Fields of class.
        '''</summary>
        Friend Shared ReadOnly Property Fields_of_class() As String
            Get
                Return ResourceManager.GetString("Fields of class", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Fields to be used:.
        '''</summary>
        Friend Shared ReadOnly Property Fields_to_be_used() As String
            Get
                Return ResourceManager.GetString("Fields to be used", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Folder classes ....
        '''</summary>
        Friend Shared ReadOnly Property Folder_classes____() As String
            Get
                Return ResourceManager.GetString("Folder classes ...", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Folder Index Fields of Folder Class.
        '''</summary>
        Friend Shared ReadOnly Property Folder_Index_Fields_of_Folder_Class() As String
            Get
                Return ResourceManager.GetString("Folder Index Fields of Folder Class", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Folder Index Field.
        '''</summary>
        Friend Shared ReadOnly Property FolderIndexField() As String
            Get
                Return ResourceManager.GetString("FolderIndexField", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Form types and index fields ....
        '''</summary>
        Friend Shared ReadOnly Property Form_types_and_index_fields____() As String
            Get
                Return ResourceManager.GetString("Form types and index fields ...", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Index Field.
        '''</summary>
        Friend Shared ReadOnly Property Index_Field() As String
            Get
                Return ResourceManager.GetString("Index Field", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Index fields.
        '''</summary>
        Friend Shared ReadOnly Property Index_Fields() As String
            Get
                Return ResourceManager.GetString("Index Fields", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Index Fields of Document Class.
        '''</summary>
        Friend Shared ReadOnly Property Index_Fields_of_Document_Class() As String
            Get
                Return ResourceManager.GetString("Index Fields of Document Class", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Batch class &apos;{0}&apos; imported ..
        '''</summary>
        Friend Shared ReadOnly Property Info_BatchClassImported() As String
            Get
                Return ResourceManager.GetString("Info_BatchClassImported", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Project has been synchronized..
        '''</summary>
        Friend Shared ReadOnly Property InfoClosingSynchronization() As String
            Get
                Return ResourceManager.GetString("InfoClosingSynchronization", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to invalid classification_Result.
        '''</summary>
        Friend Shared ReadOnly Property invalid_classification_Result() As String
            Get
                Return ResourceManager.GetString("invalid_classification_Result", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to - Document classes:.
        '''</summary>
        Friend Shared ReadOnly Property Label_DocClasses() As String
            Get
                Return ResourceManager.GetString("Label_DocClasses", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to - Folder classes:.
        '''</summary>
        Friend Shared ReadOnly Property Label_FolderClasses() As String
            Get
                Return ResourceManager.GetString("Label_FolderClasses", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The new class will be added with its batch fields.
        '''</summary>
        Friend Shared ReadOnly Property Label_Step1() As String
            Get
                Return ResourceManager.GetString("Label_Step1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Assign form types and index fields to the document classes..
        '''</summary>
        Friend Shared ReadOnly Property Label_Step2() As String
            Get
                Return ResourceManager.GetString("Label_Step2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Edit classification, folder classifications and properties of form types and document classes..
        '''</summary>
        Friend Shared ReadOnly Property Label_Step3() As String
            Get
                Return ResourceManager.GetString("Label_Step3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Manage folder classifications, folder types, and folder index fields..
        '''</summary>
        Friend Shared ReadOnly Property Label_Step3a() As String
            Get
                Return ResourceManager.GetString("Label_Step3a", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Choose document classes as display fields..
        '''</summary>
        Friend Shared ReadOnly Property Label_Step4() As String
            Get
                Return ResourceManager.GetString("Label_Step4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to -.
        '''</summary>
        Friend Shared ReadOnly Property Label_Step5() As String
            Get
                Return ResourceManager.GetString("Label_Step5", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Message.
        '''</summary>
        Friend Shared ReadOnly Property Label_SyncMessage() As String
            Get
                Return ResourceManager.GetString("Label_SyncMessage", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Loading class.
        '''</summary>
        Friend Shared ReadOnly Property Loading_class() As String
            Get
                Return ResourceManager.GetString("Loading class", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Loading Classification Project ....
        '''</summary>
        Friend Shared ReadOnly Property Loading_Classification_Project____() As String
            Get
                Return ResourceManager.GetString("Loading Classification Project ...", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Loading document class.
        '''</summary>
        Friend Shared ReadOnly Property Loading_document_class() As String
            Get
                Return ResourceManager.GetString("Loading document class", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Loading Document Classes....
        '''</summary>
        Friend Shared ReadOnly Property Loading_Document_Classes___() As String
            Get
                Return ResourceManager.GetString("Loading Document Classes...", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Loading Folder Classes....
        '''</summary>
        Friend Shared ReadOnly Property Loading_Folder_Classes___() As String
            Get
                Return ResourceManager.GetString("Loading Folder Classes...", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &amp;About ....
        '''</summary>
        Friend Shared ReadOnly Property MenuAbout() As String
            Get
                Return ResourceManager.GetString("MenuAbout", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &amp;Batch Class ....
        '''</summary>
        Friend Shared ReadOnly Property MenuAddDocumentClass() As String
            Get
                Return ResourceManager.GetString("MenuAddDocumentClass", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &amp;Form Type ....
        '''</summary>
        Friend Shared ReadOnly Property MenuAddFormType() As String
            Get
                Return ResourceManager.GetString("MenuAddFormType", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &amp;Assign Selected Classes.
        '''</summary>
        Friend Shared ReadOnly Property MenuAssignSelectedClasses() As String
            Get
                Return ResourceManager.GetString("MenuAssignSelectedClasses", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unassig&amp;n Document Classes.
        '''</summary>
        Friend Shared ReadOnly Property MenuDelete() As String
            Get
                Return ResourceManager.GetString("MenuDelete", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &amp;Edit.
        '''</summary>
        Friend Shared ReadOnly Property MenuEdit() As String
            Get
                Return ResourceManager.GetString("MenuEdit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to E&amp;xit ....
        '''</summary>
        Friend Shared ReadOnly Property MenuExit() As String
            Get
                Return ResourceManager.GetString("MenuExit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &amp;Expand All.
        '''</summary>
        Friend Shared ReadOnly Property MenuExpandAll() As String
            Get
                Return ResourceManager.GetString("MenuExpandAll", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &amp;File.
        '''</summary>
        Friend Shared ReadOnly Property MenuFile() As String
            Get
                Return ResourceManager.GetString("MenuFile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &amp;Help.
        '''</summary>
        Friend Shared ReadOnly Property MenuHelp() As String
            Get
                Return ResourceManager.GetString("MenuHelp", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &amp;Index Fields.
        '''</summary>
        Friend Shared ReadOnly Property MenuIndex() As String
            Get
                Return ResourceManager.GetString("MenuIndex", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &amp;Load Project....
        '''</summary>
        Friend Shared ReadOnly Property MenuLoadProject() As String
            Get
                Return ResourceManager.GetString("MenuLoadProject", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &amp;Properties.
        '''</summary>
        Friend Shared ReadOnly Property MenuProperties() As String
            Get
                Return ResourceManager.GetString("MenuProperties", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &amp;Rename.
        '''</summary>
        Friend Shared ReadOnly Property MenuRename() As String
            Get
                Return ResourceManager.GetString("MenuRename", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unas&amp;sign Form Type.
        '''</summary>
        Friend Shared ReadOnly Property MenuUnassignFormType() As String
            Get
                Return ResourceManager.GetString("MenuUnassignFormType", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Synchronize the loaded project in the online Capture batch class when you are ready to deploy the batch class..
        '''</summary>
        Friend Shared ReadOnly Property MessageLabel_ClickSynchronizingProject() As String
            Get
                Return ResourceManager.GetString("MessageLabel_ClickSynchronizingProject", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Project is synchronized with the online Capture batch class.
        '''</summary>
        Friend Shared ReadOnly Property MessageLabel_SynchronizingProject() As String
            Get
                Return ResourceManager.GetString("MessageLabel_SynchronizingProject", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Missing index fields.
        '''</summary>
        Friend Shared ReadOnly Property Missing_Fields() As String
            Get
                Return ResourceManager.GetString("Missing Fields", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Load this project?.
        '''</summary>
        Friend Shared ReadOnly Property Msg_Question_LoadProject() As String
            Get
                Return ResourceManager.GetString("Msg_Question_LoadProject", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Do you want to load this project?.
        '''</summary>
        Friend Shared ReadOnly Property Msg_Question_LoadProject_Recover() As String
            Get
                Return ResourceManager.GetString("Msg_Question_LoadProject_Recover", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Field name already exists.
        '''</summary>
        Friend Shared ReadOnly Property MsgInfo_FieldnameAlreadyExists() As String
            Get
                Return ResourceManager.GetString("MsgInfo_FieldnameAlreadyExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Folder name already exists.
        '''</summary>
        Friend Shared ReadOnly Property MsgInfo_FoldernameAlreadyExists() As String
            Get
                Return ResourceManager.GetString("MsgInfo_FoldernameAlreadyExists", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to It is not allowed to create a document class with an empty name..
        '''</summary>
        Friend Shared ReadOnly Property MsgInfo_NoEmptyDocClassNameAllowed() As String
            Get
                Return ResourceManager.GetString("MsgInfo_NoEmptyDocClassNameAllowed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to It is not allowed to create a form type with an empty name..
        '''</summary>
        Friend Shared ReadOnly Property MsgInfo_NoEmptyFormTypeNameAllowed() As String
            Get
                Return ResourceManager.GetString("MsgInfo_NoEmptyFormTypeNameAllowed", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Name.
        '''</summary>
        Friend Shared ReadOnly Property Name() As String
            Get
                Return ResourceManager.GetString("Name", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Name too long.
        '''</summary>
        Friend Shared ReadOnly Property Name_too_long() As String
            Get
                Return ResourceManager.GetString("Name too long", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to New Form Type.
        '''</summary>
        Friend Shared ReadOnly Property NewFormType() As String
            Get
                Return ResourceManager.GetString("NewFormType", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No classes selected!.
        '''</summary>
        Friend Shared ReadOnly Property No_classes_selected_() As String
            Get
                Return ResourceManager.GetString("No classes selected!", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Load SyncTool Project.
        '''</summary>
        Friend Shared ReadOnly Property OpenProjectDlgTitle() As String
            Get
                Return ResourceManager.GetString("OpenProjectDlgTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Loading projects and synchronizing fields, class and folder classes.
        '''This might take some time ....
        '''</summary>
        Friend Shared ReadOnly Property ProgressInfo() As String
            Get
                Return ResourceManager.GetString("ProgressInfo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Project.
        '''</summary>
        Friend Shared ReadOnly Property Project() As String
            Get
                Return ResourceManager.GetString("Project", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Project Folder Classes.
        '''</summary>
        Friend Shared ReadOnly Property Project_Folder_Classes() As String
            Get
                Return ResourceManager.GetString("Project Folder Classes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Project has tables.
        '''</summary>
        Friend Shared ReadOnly Property Project_has_tables() As String
            Get
                Return ResourceManager.GetString("Project has tables", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Synchronizing.
        '''</summary>
        Friend Shared ReadOnly Property Synchronizing() As String
            Get
                Return ResourceManager.GetString("Synchronizing", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &amp;Classes.
        '''</summary>
        Friend Shared ReadOnly Property TAB_Classes() As String
            Get
                Return ResourceManager.GetString("TAB_Classes", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to F&amp;ields.
        '''</summary>
        Friend Shared ReadOnly Property TAB_Fields() As String
            Get
                Return ResourceManager.GetString("TAB_Fields", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &amp;Fol&amp;ders.
        '''</summary>
        Friend Shared ReadOnly Property TAB_Folder() As String
            Get
                Return ResourceManager.GetString("TAB_Folder", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Fol&amp;der Fi&amp;elds.
        '''</summary>
        Friend Shared ReadOnly Property TAB_FolderFields() As String
            Get
                Return ResourceManager.GetString("TAB_FolderFields", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to S&amp;ynchronize batch class.
        '''</summary>
        Friend Shared ReadOnly Property TAB_Synchronize() As String
            Get
                Return ResourceManager.GetString("TAB_Synchronize", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Adds a document type to the batch class like Kofax Capture would do..
        '''</summary>
        Friend Shared ReadOnly Property ToolTipAddDocumentClass() As String
            Get
                Return ResourceManager.GetString("ToolTipAddDocumentClass", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Display fields to add for the checked folder classes.
        '''</summary>
        Friend Shared ReadOnly Property UseAsDisplayField() As String
            Get
                Return ResourceManager.GetString("UseAsDisplayField", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to WARNING: Loading projects cannot be undone !.
        '''</summary>
        Friend Shared ReadOnly Property WARNING_LoadingProjectCannotBeUndone() As String
            Get
                Return ResourceManager.GetString("WARNING_LoadingProjectCannotBeUndone", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You need a doc class to move to the next step..
        '''</summary>
        Friend Shared ReadOnly Property You_need_a_doc_class_to_move_to_the_next_step_() As String
            Get
                Return ResourceManager.GetString("You need a doc class to move to the next step.", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
