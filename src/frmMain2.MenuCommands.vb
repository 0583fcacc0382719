' Handles the main form's menu commands. Toolbar clicks are dispatched by tool key to handlers
' that load an extraction project, show properties, rename, delete or add document classes. The
' handlers work on the shared BatchMappingSetup and on two tree grids: Tree_DocClasses lists
' document classes with their form types as children, and Tree_Classes lists classes with their
' assigned form type in column 1. Each change sets SyncNeeded so the new state is later
' synchronized, and most handlers end with UpdateTools(eSteps.esClasses) to refresh which tools
' are enabled.
#Region "Option Statements"

Option Explicit

#End Region

#Region "Imports"

Imports Infragistics.Win.Misc
Imports Kofax.Cascade.Project
Imports Kofax.Capture.Backend
Imports Kofax.Capture.Backend.Interfaces
Imports Kofax.OEM
Imports Kofax.Capture.Mailroom.Common
Imports Kofax.Mailroom.Common
Imports Infragistics.Win.UltraWinToolbars

#End Region


Partial Public Class frmMain2
	Inherits System.Windows.Forms.Form

	Public Property BatchMappingSetup() As BatchMappingSetup
		Get
			Return _batchMappingSetup
		End Get
		Set(ByVal value As BatchMappingSetup)
			_batchMappingSetup = value
		End Set
	End Property
	
	''' <summary>
	''' Backing field for the BatchMappingSetup property, declared WithEvents so the form can handle
	''' its events.
	''' </summary>
	Private WithEvents _batchMappingSetup As BatchMappingSetup


	''' <summary>
	''' Method to perform Tool Click events.
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	Private Sub utmMain_ToolClick(ByVal sender As Object, ByVal e As ToolClickEventArgs) Handles utmMain.ToolClick
		' A key not listed here is ignored, so the click does nothing.
		Select Case e.Tool.Key
			Case "Index"
				InternalShowHelp()
			Case "Exit"
				Me.Close()
			Case "LoadProject"
				InternalLoadProject()
			Case "About"
				MailroomServerSetup.OemSyncTool.ShowAbout(Me)
			Case "AssignSelectedClasses"
				AssignClassesToDocClass()
			Case "ExpandAll"
				ExpandAllSubClasses()
			Case "AddDocumentClass"
				AddDocumentClass()
			Case "Rename"
				Rename()
			Case "Delete"
				Delete()
			Case "AddFormType"
				CreateUnAssignedFormType()
			Case "UnassignFormType"
				UnassignDocumentClasses()  '#2520
			Case "Properties"
				ShowProperties()
		End Select
	End Sub

	''' <summary>
	''' The .fpr entry comes first, so FilterIndex 1 selects it by default.
	''' </summary>
	Private Const ProjectFileFilter As String = "Extraction projects (*.fpr)|*.fpr|All files (*.*)|*.*"

	Private Sub InternalLoadProject()
		Dim loadingDlg As New OpenFileDialog()
		' True only when the user answers Yes to the recovery prompt; it is passed on to
		' ResetProject.
		Dim recover As Boolean = False
		Dim errorText = ""
		With loadingDlg
			.CheckFileExists = True
			.DefaultExt = "fpr"
			.Filter = ProjectFileFilter
			.FilterIndex = 1
			.Multiselect = False
			.Title = My.Resources.frmMain2_lng.OpenProjectDlgTitle
			If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
				Dim projectFile = .FileName
				Dim result = DialogResult.Yes
				'if something is already loaded then ask for recovery
				If (BatchMappingSetup.ProjectIsLoaded OrElse BatchMappingSetup.AlreadySynchronized) Then 'MFl#746
					' Yes loads with recovery, No loads without it (after a further warning), and
					' Cancel aborts.
					result = MessageBox.Show(My.Resources.frmMain2_lng.Msg_Question_LoadProject_Recover, MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
					recover = (result = DialogResult.Yes)
					' Cancel leaves the wizard as it was.
					If result = DialogResult.Cancel Then Exit Sub
				End If
				' Cancel skips loading. If nothing was loaded, result stays Yes from its default,
				' so the load runs with no prompt and recover stays False.
				If result <> DialogResult.Cancel Then
					' Shown only when recovery was declined while a project was loaded or already
					' synchronized; the user must confirm, because the load cannot be undone.
					If (Not recover) And (BatchMappingSetup.ProjectIsLoaded OrElse BatchMappingSetup.AlreadySynchronized) Then 'Mfl#746
						result = MessageBox.Show(My.Resources.frmMain2_lng.WARNING_LoadingProjectCannotBeUndone, MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.YesNo)
						'if no not recover
						If result = Windows.Forms.DialogResult.No Then Exit Sub
					End If
					Dim project As CscProject
					Try
						project = New CscProjectClass
						project.LoadOptions = CType(0, CscLoadOptions)
						'MFL#10642
						project.LoadConfiguration(projectFile, CaptureBackend.Default.Configuration.ActiveConfigurationSet)
					Catch ex As Exception
						errorText = ex.Message
						project = Nothing
					End Try
					BatchMappingSetup.ResetProject(project, recover)
					If Len(errorText) > 0 Then MessageBox.Show(errorText, MailroomServerSetup.OemSyncTool.MsgBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
				End If
				' Tests the state left by ResetProject; a project loaded earlier can still pass
				' this check when the user chose the file but then cancelled.
				If BatchMappingSetup.ProjectIsLoaded Then
					ShowProject()
					SyncProjectWithBatchClass()
					UltraStatusBar2.Panels(0).Text = BatchMappingSetup.Project.FileName
					UltraStatusBar2.Panels(1).Text = BatchMappingSetup.AscentBatchClassName
					' Each tooltip repeats its panel text so the full value can be read even if
					' the panel cuts it off.
					UltraStatusBar2.Panels(0).ToolTipText = UltraStatusBar2.Panels(0).Text
					UltraStatusBar2.Panels(1).ToolTipText = UltraStatusBar2.Panels(1).Text
					BatchMappingSetup.SyncNeeded = True
					BatchMappingSetup.RemoveCreatedObjects()
					UpdateAllData()
					UpdateTools(eSteps.esClasses)
				Else
					UpdateTools(eSteps.esClasses)
				End If
			End If
		End With
	End Sub

	Private Sub ShowProperties()
		Dim frm As New dlgProperties
		frm.ShowSyncProperties(BatchMappingSetup, _backend, Me)
		' The dialog is disposed once ShowSyncProperties returns.
		frm.Dispose()
	End Sub
	
	Private Sub Rename()
		' Rename runs through the same handler as a second left click on the selected row, column
		' 0.
		Tree_DocClasses_ItemClickAgain(Tree_DocClasses, _
		New Kofax.Memphis.TreeGrid._IMpsTreeGridEvents_ItemClickAgainEvent( _
		Tree_DocClasses.ListIndex, 0, Kofax.Memphis.TreeGrid.ButtonConstants.mpsLeftButton))
	End Sub
	
	Private Sub Delete()
		Dim i As Integer
		Dim ii As Integer
		Dim k As Integer
		Dim formTypeName As String
		Dim docClassName As String
		
		' Level 1 rows are form types under a document class. Any other level is handled as a
		' document class together with its dependent rows.
		If Tree_DocClasses.ItemLevel(Tree_DocClasses.ListIndex) = 1 Then
			formTypeName = Tree_DocClasses.CellText(Tree_DocClasses.ListIndex, 0)
			docClassName = Tree_DocClasses.CellText(Tree_DocClasses.ParentItem(Tree_DocClasses.ListIndex), 0)
			BatchMappingSetup.GetDocClassData(docClassName).RemoveMapping(formTypeName)
			Tree_DocClasses.RemoveItem(Tree_DocClasses.ListIndex)
			
			' Row 0 is skipped. Each class whose column 1 holds the deleted form type loses its
			' ResultMappings entry (keyed by lower-case class name), its cell text and its
			' picture, and its row goes back to white.
			For i = 1 To Tree_Classes.ListCount - 1
				If Tree_Classes.CellText(i, 1) = formTypeName Then
					Dim className As String = Tree_Classes.CellText(i, 0)
					BatchMappingSetup.BatchMapping.ResultMappings.Remove(className.ToLower())
					Tree_Classes.CellText(i, 1) = ""
					Tree_Classes.CellPicture(i, 1) = Nothing
					' Rows flagged "invalid" keep the invalid icon; all other rows get the
					' unassigned icon.
					If Tree_Classes.ItemDataString(i) = "invalid" Then
						Tree_Classes.ItemPicture(i) = picInvalid.Image
					Else
						Tree_Classes.ItemPicture(i) = picNo.Image
					End If
					Tree_Classes.CellBackColor(i, 0) = Convert.ToUInt32(RGB(255, 255, 255))
					Tree_Classes.CellBackColor(i, 1) = Convert.ToUInt32(RGB(255, 255, 255))
				End If
			Next i
		Else
			docClassName = Tree_DocClasses.CellText(Tree_DocClasses.ListIndex, 0)
			BatchMappingSetup.RemoveDocClassData(docClassName)
			' Walks from the last dependent back up to the document class itself, so removing rows
			' never shifts rows still to be visited. Example: ListIndex 3 with 2 dependents visits
			' 5, 4, then 3.
			For ii = Tree_DocClasses.ListIndex + Tree_DocClasses.DependentCount( _
			Tree_DocClasses.ListIndex, 0) To Tree_DocClasses.ListIndex Step -1
				For k = 1 To Tree_Classes.ListCount - 1
					
					' The ListIndex check leaves Tree_Classes untouched for the document class row
					' itself; only its form type children clear matching classes.
					If Tree_Classes.CellText(k, 1) = Tree_DocClasses.CellText(ii, 0) And _
					ii <> Tree_DocClasses.ListIndex Then
						Tree_Classes.CellText(k, 1) = ""
						Tree_Classes.CellPicture(k, 1) = Nothing
						If Tree_Classes.ItemDataString(k) = "invalid" Then
							Tree_Classes.ItemPicture(k) = picInvalid.Image
						Else
							Tree_Classes.ItemPicture(k) = picNo.Image
						End If
						Tree_Classes.CellBackColor(k, 0) = Convert.ToUInt32(RGB(255, 255, 255))
						Tree_Classes.CellBackColor(k, 1) = Convert.ToUInt32(RGB(255, 255, 255))
					End If
				Next k
				Tree_DocClasses.RemoveItem(ii)
			Next ii
		End If
		
		UpdateTools(eSteps.esClasses)
		BatchMappingSetup.SyncNeeded = True
		
		' Re-runs the selection handler with no event args, so selection-dependent state follows
		' the removed rows.
		Tree_DocClasses_SelectionChanged(Tree_DocClasses, Nothing)
	End Sub
	
	Private Sub AddDocumentClass()
		Const existsInCapture As Boolean = False
		Dim docClassName = GetUniqueDocClassName()
		'Mail#967
		
		Dim docClass As New DocClassData(existsInCapture, docClassName, BatchMappingSetup)
		BatchMappingSetup.SyncNeeded = True
		' The tree row is added and sized before the data is registered with BatchMappingSetup.
		Dim itemIndex As Integer = Tree_DocClasses.AddItem(docClassName)
		Tree_DocClasses.ItemPicture(itemIndex) = picNewDocClass.Image
		Tree_DocClasses.MakeColumnOptimal(0) 'MFL#263
		BatchMappingSetup.AddDocClassData(docClass)
		UpdateTools(eSteps.esClasses)
		
		
	End Sub

	''' <summary>
	''' Method to get the next valid Document Class name based on the batch class name.
	''' </summary>
	''' <param name="docClassName"></param>
	''' <returns>
	''' Valid Document Class name
	''' </returns>
	Private Function GetNextValidDocClassName(ByVal docClassName As String) As String
		GetNextValidDocClassName = ""
		Dim i As Integer = 1
		' MFl#1994 remove trailing spaces
		If docClassName.Length > 32 Then docClassName = docClassName.Substring(0, 32).Trim
		' A name counts as taken if it matches an Administration document class (case-insensitive)
		' or an existing row in Tree_DocClasses. Candidates built with i = 1, 2, … are then tried
		' until one is free.
		If DocClassExistsOverall(docClassName) Or Tree_DocClasses.FindStringExact(0, 0, docClassName) > -1 Then
			Dim docClassNameToCheck As String = BatchMappingSetup.GetObjectNameWithMaxLength32(docClassName, i)
			
			'the name is already used in AC mailroom, C1 or C2 
			While DocClassExistsOverall(docClassNameToCheck) Or Tree_DocClasses.FindStringExact(0, 0, docClassNameToCheck) > -1
				i = i + 1
				docClassNameToCheck = BatchMappingSetup.GetObjectNameWithMaxLength32(docClassName, i)
			End While
			Return docClassNameToCheck
		End If
		Return docClassName
	End Function
	''' <summary>
	''' Method to check if the Document Class exist already.
	''' </summary>
	''' <param name="docClassName"></param>
	''' <returns>
	''' True, if the Document Class exist.
	''' </returns>
	Private Function DocClassExistsOverall(ByVal docClassName As String) As Boolean
		Dim docClasses = MailroomServerSetup.SharedAdminApplication.DocumentClasses
		' The DocumentClasses collection is indexed from 1 to Count.
		For i = 1 To docClasses.Count
			' Both names are lower-cased, so "Invoice" and "INVOICE" count as the same class.
			If docClasses.Item(i).Name.ToLower = docClassName.ToLower Then
				Return True
			End If
		Next
		Return False
	End Function


End Class
