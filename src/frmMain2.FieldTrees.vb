' Fills the two mapping grids of the form: one lists the fields of the selected folder level and
' the other lists the extraction fields of the selected document class. Each row shows the target
' index field the source field is mapped to, with icons for whether that target already exists and
' whether it is used as display field. The icon properties turn picture-box images into OLE
' pictures once and cache them in backing fields, so the grid cell setters can reuse them on every
' refill. Fill_Tree_FolderFields is driven by the row selected in Tree_FC, and Fill_Tree_Fields by
' the row selected in Tree_DC. Fill_Tree_Fields uses DocClassHasClasses to decide on a
' classification-result row, then walks every form type's result mappings and the fields of each
' extraction class. Both methods end by enabling the assign buttons and widening the grid's
' scrollable extent.
Imports System.Collections.Generic
Imports Kofax.Capture.Mailroom.Core.Common
Imports Kofax.Capture.Mailroom.Common
Imports Kofax.Capture.Mailroom.Core.Customization
Imports Kofax.Capture.Mailroom.Core.Setup
Imports Kofax.Capture.Mailroom.NewSamples.Setup.ServerSetup
Imports Kofax.Shared
Imports Kofax.Capture.BatchDef
Imports Kofax.Cascade.Project
Imports System.Xml.Serialization
Imports System.Linq
Imports Kofax.Capture.Backend.Interfaces
Imports Kofax.Mailroom.Common
Imports Kofax.Capture.Statistic.Release.Ui
Imports Kofax.Capture.AdminModule.DB
Imports System.Windows.Forms
Imports Infragistics.Win
Imports System.Drawing
Imports lng = SyncTool.My.Resources.frmMain2_lng
Partial Public Class frmMain2
  Inherits Form


#Region "Icons"
  ''' <summary>
  ''' Every icon property follows the same lazy pattern: the first read converts the picture box
  ''' image with OLECvt and stores it in the backing field, and later reads return the cached
  ''' object. If the conversion yields Nothing, the next read tries again.
  ''' </summary>
  Private ReadOnly Property IconUncheckedDeactivated() As Object
    Get

      If _imgUncheckedDeactivated Is Nothing Then
        _imgUncheckedDeactivated = OLECvt.ToOLE_IPictureDisp(picUncheckedDeactivated.Image)

      End If
      Return _imgUncheckedDeactivated
    End Get
  End Property

  ''' <summary>
  ''' Plain index-field icon, used for source rows and for target cells whose mapped field already
  ''' exists.
  ''' </summary>
  Private ReadOnly Property IconIndexField() As Object
    Get

      If _imgIndexField Is Nothing Then
        _imgIndexField = OLECvt.ToOLE_IPictureDisp(picIndexField.Image)
      End If
      Return _imgIndexField


    End Get
  End Property

  ''' <summary>
  ''' Marks a target index field that is mapped but does not yet exist on the target side.
  ''' </summary>
  Private ReadOnly Property IconIndexFieldNew() As Object
    Get

      If _imgIndexFieldNew Is Nothing Then
        _imgIndexFieldNew = OLECvt.ToOLE_IPictureDisp(picIndexFieldNew.Image)
      End If

      Return _imgIndexFieldNew
    End Get
  End Property

  Private ReadOnly Property IconChecked() As Object
    Get

      If _imgChecked Is Nothing Then
        _imgChecked = OLECvt.ToOLE_IPictureDisp(picChecked.Image)
      End If
      Return _imgChecked

    End Get
  End Property

  Private ReadOnly Property IconUnchecked() As Object
    Get
      If _imgUnchecked Is Nothing Then
        _imgUnchecked = OLECvt.ToOLE_IPictureDisp(picUnchecked.Image)
      End If
      Return _imgUnchecked
    End Get
  End Property

#End Region


  ''' <summary>
  ''' Target-cell icon for a mapped table whose target already exists.
  ''' </summary>
  Private ReadOnly Property IconTableIndexField() As Object
    Get

      If _imgTableIndexField Is Nothing Then
        _imgTableIndexField = OLECvt.ToOLE_IPictureDisp(picTableIndexField.Image)
      End If
      Return _imgTableIndexField

    End Get
  End Property

  ''' <summary>
  ''' Target-cell icon for a mapped table that does not yet exist.
  ''' </summary>
  Private ReadOnly Property IconTableDefNew() As Object
    Get

      If _imgTableDefNew Is Nothing Then
        _imgTableDefNew = OLECvt.ToOLE_IPictureDisp(picTableDefNew.Image)

      End If
      Return _imgTableDefNew
    End Get
  End Property

  ''' <summary>
  ''' Target-cell icon for a mapped table column that does not yet exist.
  ''' </summary>
  Private ReadOnly Property IconTableIndexColumnNew() As Object
    Get

      If _imgTableIndexColumnNew Is Nothing Then
        _imgTableIndexColumnNew = OLECvt.ToOLE_IPictureDisp(picTableIndexColumnNew.Image)
      End If
      Return _imgTableIndexColumnNew

    End Get
  End Property

  ''' <summary>
  ''' Target-cell icon for a mapped table column that already exists.
  ''' </summary>
  Private ReadOnly Property IconTableColumnIndexField() As Object
    Get
      If _imgTableColumnIndexField Is Nothing Then
        _imgTableColumnIndexField = OLECvt.ToOLE_IPictureDisp(picTableColumnIndexField.Image)

      End If
      Return _imgTableColumnIndexField
    End Get
  End Property

  ''' <summary>
  ''' Row icon for the synthetic classification-result entry.
  ''' </summary>
  Private ReadOnly Property IconSpecialField() As Object
    Get
      If _imgSpecialField Is Nothing Then
        _imgSpecialField = OLECvt.ToOLE_IPictureDisp(picSpecialField.Image)

      End If
      Return _imgSpecialField
    End Get
  End Property

  ''' <summary>
  ''' Row icon for a table model column shown as a child row under a table field.
  ''' </summary>
  Private ReadOnly Property IconTableColumn() As Object
    Get

      If _imgTableColumn Is Nothing Then

        _imgTableColumn = OLECvt.ToOLE_IPictureDisp(picTableColumn.Image)
      End If
      Return _imgTableColumn
    End Get
  End Property

  ''' <summary>
  ''' Row icon for a table-type extraction field.
  ''' </summary>
  Private ReadOnly Property IconTable() As Object
    Get

      If _imgTable Is Nothing Then
        _imgTable = OLECvt.ToOLE_IPictureDisp(picTable.Image)
      End If
      Return _imgTable

    End Get
  End Property

  ''' <summary>
  ''' Row icon for a plain, non-table extraction field.
  ''' </summary>
  Private ReadOnly Property IconField() As Object
    Get
      If _imgField Is Nothing Then
        _imgField = OLECvt.ToOLE_IPictureDisp(picField.Image)

      End If

      Return _imgField
    End Get
  End Property

  ''' <summary>
  ''' Rebuilds Tree_FolderFields for the folder level selected in Tree_FC. Column 1 holds the mapped
  ''' target field name or a placeholder text, and column 2 holds the display-field checkbox icon.
  ''' The three folder-field buttons are enabled only when rows exist and a mapping source is
  ''' available.
  ''' </summary>
  Private Sub Fill_Tree_FolderFields()
    Dim newRow As Integer
    Dim fieldMapping As ACFolderFieldMapping
    Dim assignedClass As String
    Dim folderData As FolderClassData
    Dim folderField As CscFolderFieldDef
    Dim assignEnable As Boolean
    Dim hasFields As Boolean
    Dim folderdef As CscFolderDef
    Dim horzExtend As Single
    Dim iColumn As Short
    Tree_FolderFields.Clear()
    ' When no folder exists for the selected level, the method leaves right after clearing the
    ' grid, so the button states set by an earlier call stay unchanged.
    folderdef = GetFolderByLevel(Tree_FC.ListIndex)
    If folderdef Is Nothing Then
      Exit Sub
    End If
    ' Level 0 is mapped through the batch-level field mapping and always counts as having fields.
    ' Every folder field is listed, derived ones included. Other levels go through the folder
    ' class assigned to that level.
    If Tree_FC.ListIndex = 0 Then
      hasFields = True
      For i As Integer = 0 To folderdef.FolderFields.Count - 1
        folderField = folderdef.FolderFields.Item(i)
        newRow = Tree_FolderFields.AddItem(folderField.Name)
        SetItemPictureIDispatch(Tree_FolderFields, newRow, IconIndexField)

        ' The lookup is by the source field name. Nothing means the field has no target yet.
        fieldMapping = BatchMappingSetup.BatchMapping.BatchFieldMapping(folderField.Name)
        ' At level 0 the verification tag is set on every row. At other levels it is set only when
        ' the level has a folder class.
        Tree_FolderFields.ItemDataTag(newRow) = CInt(Not (folderField.VerificationMode = CscVerificationMode.CscNone Or folderField.VerificationMode = CscVerificationMode.csVrMethodUnknown))
        If fieldMapping Is Nothing Then
          ' The placeholder tells apart two cases: the batch mapping holds no fields at all, or
          ' this particular field is simply unmapped.
          If BatchMappingSetup.BatchMapping.GetBatchFieldCount = 0 Then
            Tree_FolderFields.CellText(newRow, 1) = lng.__No_Index_Fields_available__
          Else
            Tree_FolderFields.CellText(newRow, 1) = lng.__none__
          End If
          ' An unmapped row gets the deactivated checkbox, because the display-field flag only
          ' applies to a mapped target.
          SetCellPictureIDispatch(Tree_FolderFields, 2, newRow, IconUncheckedDeactivated)
        Else
          Tree_FolderFields.CellText(newRow, 1) = fieldMapping.ACFolderFieldName
          If fieldMapping.ExistsInAC Then
            SetCellPictureIDispatch(Tree_FolderFields, 1, newRow, IconIndexField)
          Else
            SetCellPictureIDispatch(Tree_FolderFields, 1, newRow, IconIndexFieldNew)
          End If
          If Not fieldMapping.UseAsDisplayField Then
            SetCellPictureIDispatch(Tree_FolderFields, 2, newRow, IconUnchecked)
          Else
            SetCellPictureIDispatch(Tree_FolderFields, 2, newRow, IconChecked)
          End If
        End If
      Next i

    Else
      ' The assigned class name is looked up by the level index, and the folder class data is then
      ' fetched with the name in lower case.
      assignedClass = BatchMappingSetup.BatchMapping.AssignedACFolderClass(Tree_FC.ListIndex)
      folderData = Nothing
      ' Len of Nothing is 0 in VB, so an unassigned class (Nothing or empty) leaves folderData as
      ' Nothing and every row shows "folder not mapped".
      If Len(assignedClass) > 0 Then
        folderData = BatchMappingSetup.GetFolderClassData(assignedClass.ToLower)
        hasFields = True
      End If

      For i As Integer = 0 To folderdef.FolderFields.Count - 1
        folderField = folderdef.FolderFields.Item(i)
        ' Derived folder fields are left out on non-zero levels, so those levels can show fewer
        ' rows than FolderFields.Count.
        If Not folderField.Derived Then
          newRow = Tree_FolderFields.AddItem(folderField.Name)
          SetItemPictureIDispatch(Tree_FolderFields, newRow, IconIndexField)
          If folderData Is Nothing Then
            Tree_FolderFields.CellText(newRow, 1) = lng.__Folder_not_mapped__
            SetCellPictureIDispatch(Tree_FolderFields, 2, newRow, IconUncheckedDeactivated)
          Else
            ' Mapped fields are found by the source folder field name inside the assigned class's
            ' folder mapping.
            fieldMapping = folderData.FolderMapping.GetFieldMappingByXFolderField(folderField.Name)
            If fieldMapping Is Nothing Then
              If folderData.FolderMapping.FieldMappings.Count = 0 Then
                Tree_FolderFields.CellText(newRow, 1) = lng.__No_Index_Fields_available__
              Else
                Tree_FolderFields.CellText(newRow, 1) = lng.__none__
              End If
              SetCellPictureIDispatch(Tree_FolderFields, 2, newRow, IconUncheckedDeactivated)
            Else
              Tree_FolderFields.CellText(newRow, 1) = fieldMapping.ACFolderFieldName
              If fieldMapping.ExistsInAC Then
                SetCellPictureIDispatch(Tree_FolderFields, 1, newRow, IconIndexField)
              Else
                SetCellPictureIDispatch(Tree_FolderFields, 1, newRow, IconIndexFieldNew)
              End If
              If Not fieldMapping.UseAsDisplayField Then
                SetCellPictureIDispatch(Tree_FolderFields, 2, newRow, IconUnchecked)
              Else
                SetCellPictureIDispatch(Tree_FolderFields, 2, newRow, IconChecked)
              End If

            End If
            Tree_FolderFields.ItemDataTag(newRow) = CInt(Not (folderField.VerificationMode = CscVerificationMode.CscNone Or folderField.VerificationMode = CscVerificationMode.csVrMethodUnknown))
          End If
        End If
      Next i

    End If

    ' The first row is selected so that a later assign action has a current row to work on.
    If Tree_FolderFields.ListCount > 0 Then
      Tree_FolderFields.ListIndex = 0
      Tree_FolderFields.Selected(Tree_FolderFields.ListIndex) = True
    End If


    ' For example, a level with three fields and no assigned class shows three "folder not mapped"
    ' rows, hasFields stays False, and all three buttons are disabled.
    If Tree_FolderFields.ListCount = 0 OrElse Not hasFields Then
      assignEnable = False
    Else
      assignEnable = True
    End If

    ' The scrollable width is the sum of all column widths plus a 200-unit margin. Columns of 150,
    ' 150 and 60 give an extent of 560.
    horzExtend = 0
    For iColumn = 0 To Tree_FolderFields.Columns - 1
      horzExtend += Tree_FolderFields.ColumnWidth(iColumn)
    Next
    Tree_FolderFields.HorizontalExtent = horzExtend + 200

    btnAllFieldsToFolderFields.Enabled = assignEnable
    btnFieldToFolderField.Enabled = assignEnable
    btnNewFolderField.Enabled = assignEnable

  End Sub

  ''' <summary>
  ''' Rebuilds Tree_Fields for the document class selected in Tree_DC. An optional
  ''' classification-result row comes first, then one row per distinct extraction field across every
  ''' form type and result mapping. Table fields get child rows for their model columns. ItemData
  ''' stores the row kind (field, table or column), which the assign actions and the caret handler
  ''' can read back.
  ''' </summary>
  Private Sub Fill_Tree_Fields()
    Dim colinfo As ColInfo
    Dim row As Integer
    Dim classdef As CscClass
    Dim classfield As CscFieldDef
    Dim resultMappings As SortedList(Of String, ACResultMapping)
    Dim fieldmap As ACFieldMapping
    Dim hasClasses As Boolean
    Dim newEntry As String
    Dim resultMapping As ACResultMapping
    Dim mapping As ACTableMapping
    Dim tblmodel As CscTableModel
    Dim tblcol As CscModelColumn
    Dim docClassName As String
    Dim docClassFieldMapping As ACDocClassFieldMapping
    Dim classData As DocClassData
    Dim addedFields As List(Of String)
    Dim addedFieldNames As String = ""
    Dim horzExtend As Single
    Dim iColumn As Short

    Tree_Fields.Clear()

    ' The class name comes from column 0 of the current Tree_DC row, so a document class row must
    ' be selected before this is called.
    docClassName = Tree_DC.CellText(Tree_DC.ListIndex, 0)
    docClassFieldMapping = Me.BatchMappingSetup.BatchMapping.GetDocClassFieldMapping(docClassName)

    ' A classification-result row only makes sense when some form type of the class has result
    ' mappings.
    hasClasses = DocClassHasClasses(docClassName)

    If hasClasses Then
      row = Tree_Fields.AddItem(lng.Classification_Result)
      SetItemPictureIDispatch(Tree_Fields, row, IconSpecialField)
      Tree_Fields.MakeColumnOptimal(0)
      ' An empty ClsResultField means the classification result is unmapped. Otherwise its mapping
      ' is fetched from FieldMappings with the lower-cased name as key.
      If Len(docClassFieldMapping.ClsResultField) = 0 Then
        If docClassFieldMapping.FieldMappings.Count = 0 Then
          Tree_Fields.CellText(row, 1) = lng.__No_Index_Fields_available__
        Else
          Tree_Fields.CellText(row, 1) = lng.__none__
        End If
        SetCellPictureIDispatch(Tree_Fields, 2, row, IconUncheckedDeactivated)
      Else
        fieldmap = docClassFieldMapping.FieldMappings.Item(docClassFieldMapping.ClsResultField.ToLower)

        Tree_Fields.CellText(row, 1) = fieldmap.ACFieldName
        If fieldmap.ExistsInAC Then
          SetCellPictureIDispatch(Tree_Fields, 1, row, IconIndexField)
        Else
          SetCellPictureIDispatch(Tree_Fields, 1, row, IconIndexFieldNew)
        End If
        If Not fieldmap.UseAsDisplayField Then
          SetCellPictureIDispatch(Tree_Fields, 2, row, IconUnchecked)
        Else
          SetCellPictureIDispatch(Tree_Fields, 2, row, IconChecked)
        End If
      End If
      ' The classification-result row is tagged as a plain field, so it is assigned like any other
      ' index field.
      Tree_Fields.ItemData(row) = FieldType.eftField
    End If


    classData = Me.BatchMappingSetup.GetDocClassData(docClassName)
    ' addedFields holds every field name already placed in the grid across all form types and
    ' extraction classes. A name used by several classes appears once, and the first class to
    ' define it supplies its row.
    addedFields = New List(Of String)
    For iType As Integer = 0 To classData.GetFormTypeDataCount - 1
      resultMappings = classData.GetFormTypeData(iType).ResultMappings
      For i As Integer = 0 To resultMappings.Count - 1
        resultMapping = resultMappings.Values.Item(i)

        classdef = Me.BatchMappingSetup.Project.ClassByName(resultMapping.ExtractionClass)
        If classdef IsNot Nothing Then

          For iField As Integer = 0 To classdef.Fields.Count - 1
            classfield = classdef.Fields.Item(iField)
            newEntry = classfield.Name
            ' A repeated name is not added again; it is only checked against the existing row.
            ' That row's ItemDataString holds a table model name for table fields and stays
            ' Nothing for plain fields, and this is how a type clash is detected.
            If addedFields.Contains(newEntry) Then
              If classfield.FieldType = CscExtractionFieldType.CscTabField Then


                ' For a repeated table field, a warning is shown when the existing row uses a
                ' different table model, or when the existing row is a plain field.
                Dim existingTableModel As String
                row = Tree_Fields.FindStringExact(0, 0, classfield.Name)
                If row > -1 Then
                  existingTableModel = Tree_Fields.ItemDataString(row)
                  If existingTableModel IsNot Nothing Then
                    If existingTableModel <> classfield.TableModelName Then
                      MessageBox.Show(String.Format(lng.ErrorMultipleTableModelsUsed, classfield.Name, resultMapping.ExtractionClass, classfield.TableModelName, existingTableModel, MailroomServerSetup.CaptureAppTitle), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                  Else
                    MessageBox.Show(String.Format(lng.ErrorFieldAlreadyDefinedAsNonTableField, classfield.Name, classdef.Name), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                  End If
                End If
              ElseIf classfield.FieldType = CscExtractionFieldType.CscField Then


                ' For a repeated plain field, a warning is shown when the existing row is a table.
                ' The existing row's verification tag is then overwritten, so the last class that
                ' defines the field decides the tag.
                Dim existingTableModel As String
                row = Tree_Fields.FindStringExact(0, 0, classfield.Name)
                If row > -1 Then
                  existingTableModel = Tree_Fields.ItemDataString(row)
                  If existingTableModel IsNot Nothing Then
                    MessageBox.Show(String.Format(lng.ErrorFieldAlreadyDefinedAsTableField, classfield.Name, classdef.Name), MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                  End If
                End If
                row = Tree_Fields.FindStringExact(0, 0, newEntry)
                ' CInt of a VB Boolean gives -1 for True and 0 for False. The tag is -1 when a
                ' verification mode is set and 0 when it is CscNone or csVrMethodUnknown.
                Tree_Fields.ItemDataTag(row) = CInt(Not (classfield.VerificationMode = CscVerificationMode.CscNone Or classfield.VerificationMode = CscVerificationMode.csVrMethodUnknown))
              End If
              Continue For

            End If
            ' The name is recorded before the row is built, so later classes that reuse it take
            ' the duplicate branch above.
            addedFields.Add(newEntry)


            row = -1
            If classfield.FieldType = CscExtractionFieldType.CscTabField Then
              If Len(classfield.TableModelName) > 0 Then
                row = Tree_Fields.AddItem(newEntry)
              Else
                row = Tree_Fields.AddItem(newEntry)
              End If
            Else
              row = Tree_Fields.AddItem(newEntry)
            End If
            If row > -1 Then
              If classfield.FieldType = CscExtractionFieldType.CscTabField Then
                SetItemPictureIDispatch(Tree_Fields, row, IconTable)
                ' The table model name is stored on the row so that the duplicate check above can
                ' compare models when another class defines the same table field.
                Tree_Fields.ItemDataString(row) = classfield.TableModelName
                fieldmap = classData.GetFieldMapping(newEntry)
                If fieldmap Is Nothing Then
                  ' As with index fields, the placeholder tells apart the case of no table fields
                  ' at all from this field being unmapped.
                  If docClassFieldMapping.GetTableFieldCount = 0 Then
                    Tree_Fields.CellText(row, 1) = lng.__No_Table_Fields_available__
                  Else
                    Tree_Fields.CellText(row, 1) = lng.__none__
                  End If
                Else

                  Tree_Fields.CellText(row, 1) = fieldmap.ACFieldName
                  If fieldmap.ExistsInAC Then
                    SetCellPictureIDispatch(Tree_Fields, 1, row, IconTableIndexField)
                  Else
                    SetCellPictureIDispatch(Tree_Fields, 1, row, IconTableDefNew)
                  End If
                End If
                Tree_Fields.ItemData(row) = FieldType.eftTable


                ' Column child rows are added only when the field names a table model and the
                ' project holds that model. Otherwise the table row has no children.
                If Len(classfield.TableModelName) > 0 AndAlso Me.BatchMappingSetup.Project.TableModels.ItemExists(classfield.TableModelName) Then

                  tblmodel = Me.BatchMappingSetup.Project.TableModels.Item(classfield.TableModelName)

                  mapping = Nothing


                  ' The table mapping is taken from the field mapping when there is one. Its model
                  ' name is then set to the class field's model, which changes the mapping object
                  ' itself.
                  If fieldmap IsNot Nothing Then
                    mapping = fieldmap.GetTableMapping()
                  End If
                  If mapping IsNot Nothing Then
                    mapping.TableModelName = classfield.TableModelName
                  End If
                  For iModelColumn As Integer = 0 To tblmodel.ModelColumns.Count() - 1
                    tblcol = tblmodel.ModelColumns.ItemByIndex(iModelColumn)
                    ' A column row is named by its global column name, found by the column's
                    ' GlobalColumnID rather than by its position in the model.
                    newEntry = Me.BatchMappingSetup.GetGlobalColName(tblcol.GlobalColumnID)
                    row = Tree_Fields.AddItem(newEntry)
                    ' Level 1 nests the column row under the table row added just before it.
                    Tree_Fields.ItemLevel(row) = 1
                    SetItemPictureIDispatch(Tree_Fields, row, IconTableColumn)

                    If mapping IsNot Nothing Then
                      ' Column mappings are also matched by GlobalColumnID. When a match exists,
                      ' its CscColumnName is overwritten with the display name shown in the grid.
                      colinfo = mapping.GetColumnFieldByGlobalColumnID(tblcol.GlobalColumnID)
                      If colinfo Is Nothing Then
                        If docClassFieldMapping.GetTableFieldCount = 0 Then
                          Tree_Fields.CellText(row, 1) = lng.__No_Table_Fields_available__
                        Else
                          Tree_Fields.CellText(row, 1) = lng.__none__
                        End If
                      Else
                        colinfo.CscColumnName = newEntry
                        Tree_Fields.CellText(row, 1) = colinfo.ACColName
                        If colinfo.ExistsInAC Then
                          SetCellPictureIDispatch(Tree_Fields, 1, row, IconTableColumnIndexField)
                        Else
                          SetCellPictureIDispatch(Tree_Fields, 1, row, IconTableIndexColumnNew)
                        End If
                      End If
                    Else
                      If docClassFieldMapping.GetTableFieldCount = 0 Then
                        Tree_Fields.CellText(row, 1) = lng.__No_Table_Fields_available__
                      Else
                        Tree_Fields.CellText(row, 1) = lng.__none__
                      End If
                    End If
                    Tree_Fields.ItemData(row) = FieldType.eftColumn
                  Next iModelColumn
                End If
              Else
                SetItemPictureIDispatch(Tree_Fields, row, IconField)

                fieldmap = classData.GetFieldMapping(newEntry)
                ' The tag becomes -1 when the field has a verification mode and 0 otherwise. This
                ' happens for new plain-field rows whether or not they are mapped.
                Tree_Fields.ItemDataTag(row) = CInt(Not (classfield.VerificationMode = CscVerificationMode.CscNone Or classfield.VerificationMode = CscVerificationMode.csVrMethodUnknown))

                If fieldmap Is Nothing Then
                  If docClassFieldMapping.FieldMappings.Count = 0 Then
                    Tree_Fields.CellText(row, 1) = lng.__No_Index_Fields_available__
                  Else
                    Tree_Fields.CellText(row, 1) = lng.__none__
                  End If
                  ' Unmapped plain fields get the deactivated display checkbox, as in the folder
                  ' grid.
                  SetCellPictureIDispatch(Tree_Fields, 2, row, IconUncheckedDeactivated)
                Else

                  Tree_Fields.CellText(row, 1) = fieldmap.ACFieldName

                  If fieldmap.ExistsInAC Then
                    SetCellPictureIDispatch(Tree_Fields, 1, row, IconIndexField)
                  Else
                    SetCellPictureIDispatch(Tree_Fields, 1, row, IconIndexFieldNew)
                  End If
                  If Not fieldmap.UseAsDisplayField Then
                    SetCellPictureIDispatch(Tree_Fields, 2, row, IconUnchecked)
                  Else
                    SetCellPictureIDispatch(Tree_Fields, 2, row, IconChecked)
                  End If
                End If

                Tree_Fields.ItemData(row) = FieldType.eftField

              End If
            End If
          Next iField
        End If

      Next i
    Next iType

    ' The three assign buttons depend only on whether any row exists, not on whether any row is
    ' mapped.
    If Tree_Fields.ListCount = 0 Then
      btnFieldToIndexField.Enabled = False
      btnAllFieldsToIndexFields.Enabled = False
      btnAllFieldsToIndexFieldsAllClasses.Enabled = False
    Else
      btnFieldToIndexField.Enabled = True
      btnAllFieldsToIndexFields.Enabled = True
      btnAllFieldsToIndexFieldsAllClasses.Enabled = True
    End If

    ' When a row is current, it is re-selected and the caret-change handler is called directly, so
    ' controls that depend on the current row are refreshed without waiting for a real caret move.
    If Tree_Fields.ListIndex > -1 Then
      Tree_Fields.Selected(Tree_Fields.ListIndex) = True
      Tree_Fields_CaretChange(Tree_Fields, New Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_CaretChangeEvent(Tree_Fields.ListIndex))
    End If

    ' The horizontal extent is computed the same way as for the folder grid: the sum of the column
    ' widths plus 200.
    horzExtend = 0
    For iColumn = 0 To Tree_Fields.Columns - 1
      horzExtend += Tree_Fields.ColumnWidth(iColumn)
    Next
    Tree_Fields.HorizontalExtent = horzExtend + 200

  End Sub
  ''' <summary>
  ''' Returns True as soon as any form type of the class has at least one result mapping, and False
  ''' when there are none, including when the class has no form types. Fill_Tree_Fields uses it to
  ''' decide whether to show the classification-result row.
  ''' </summary>
  Private Function DocClassHasClasses(docClassName As String) As Boolean
    Dim docclassdata As DocClassData = Me.BatchMappingSetup.GetDocClassData(docClassName)
    For i As Integer = 0 To docclassdata.GetFormTypeDataCount - 1
      If Me.BatchMappingSetup.GetDocClassData(docClassName).GetFormTypeData(i).ResultMappings.Count > 0 Then Return True
    Next
    Return False

  End Function

End Class
