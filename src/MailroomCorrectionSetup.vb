' Validates the order of a batch class's assigned queues when the Kofax Capture administration
' wizard publishes, using module names from OEM correction resources loaded in the constructor. On
' OnPublish, CheckModuleQueue looks for queues between the server and correction modules other
' than the allowed ones, and any warning text goes to AddPublishArgs. GetPublishErrors alternates
' on the PublishErrorsGet flag: the first call only sets it, and the next call runs
' CheckQueueOrder, reports its error and clears the flag. OnCancel resets the flag, so the next
' GetPublishErrors call again only sets it.
Imports Kofax.Capture.AdminModule.InteropServices
Imports Kofax.Capture.Cascade
Imports Kofax.Capture.Cascade.Extensions
Imports Kofax.OEM
Imports System.Runtime.InteropServices


<ComVisible(True)> <ProgId("SyncTool_NET.MailroomCorrectionSetup")> <Guid("E40AE783-5206-4ECB-9208-A767B798E6C8")> Public Class MailroomCorrectionSetup
    Inherits CaptureSetupUserControl
    ''' <summary>
    ''' Supplies every module name both checks compare against; comparisons lowercase both sides, so
    ''' matching ignores case.
    ''' </summary>
    Private ReadOnly _oemCorrectionSetup As IOemCorrection
    Public Sub New()
        ' Resources are looked up in the folder holding this assembly, not in the working
        ' directory.
        Dim assemblyLocation As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim InstallPath As String = System.IO.Path.GetDirectoryName(assemblyLocation)
        Dim oemInfo As New OemInfo()
        Try
            _oemCorrectionSetup = oemInfo.InitCorrectionResources(InstallPath, False)
        Catch ex As Exception
            ' A new base Exception carrying only the original message is thrown, so callers cannot
            ' catch the original exception type.
            Throw New Exception(ex.Message)
        End Try

        Try
            ' A failure here is ignored, so construction still succeeds without culture settings.
            Call Kofax.Shared.Culture.InitializeCulture(("SOFTWARE\Kofax\Transformation\4.0"))
        Catch ex As Exception
            'ran from MailroomSetup
        End Try
    End Sub
    Public Overrides Sub ActionEvent(ByVal eventNumber As Integer, ByRef argument As Object, ByRef cancel As Integer)
        Select Case eventNumber
            Case WizardEvents.OnPublish
                Try
                    Call Kofax.Shared.Culture.InitializeCulture(("SOFTWARE\Kofax\Transformation\4.0"))
                Catch ex As Exception
                    'ran from MailroomSetup
                End Try
                Dim sErrorText As String = String.Empty
                Dim sErrorList As New List(Of String)
                ' A failing check adds its text only when the text is non-empty; AddPublishArgs is
                ' called even with an empty list.
                If Not CheckModuleQueue(AdminApplication.ActiveBatchClass, sErrorText) Then
                    If sErrorText <> String.Empty Then
                        sErrorList.Add(sErrorText)
                    End If
                End If
                AddPublishArgs(sErrorList, argument)

            Case WizardEvents.GetPublishErrors
                Dim sErrorList As New List(Of String)

                ' Only alternate calls run the check: with the flag False the call sets it and
                ' returns without touching argument.
                If Not PublishErrorsGet Then
                    PublishErrorsGet = True
                    Return
                Else
                    Try
                        Call Kofax.Shared.Culture.InitializeCulture(("SOFTWARE\Kofax\Transformation\4.0"))
                    Catch ex As Exception
                        'ran from MailroomSetup
                    End Try
                    Dim sErrorText As String = String.Empty
                    If CheckQueueOrder(AdminApplication.ActiveBatchClass, sErrorText) = False Then
                        If sErrorText <> String.Empty Then
                            sErrorList.Add(sErrorText)
                        End If
                    End If
                    AddPublishArgs(sErrorList, argument)
                    PublishErrorsGet = False
                End If

            Case WizardEvents.OnCancel
                PublishErrorsGet = False

        End Select

        ' Runs after every event, including event numbers no Case handles.
        Call GC.Collect()
    End Sub

    Private Function CheckModuleQueue(ByVal batchClass As IBatchClass, ByRef sErrorText As String) As Boolean
        Dim queueList As New List(Of String)

        'get all queues
        For i As Integer = 1 To batchClass.AssignedQueues.Count
            ' AssignedQueues is indexed from 1 and queueList from 0, so queue 1 is at list
            ' position 0.
            queueList.Add(batchClass.AssignedQueues(i).Name)
        Next

        'get index of ..
        Dim indexServerModule As Integer = -1
        Dim indexServerModule2 As Integer = -1
        Dim indexCorrectionModule As Integer = -1
        ' Each match overwrites its index, so a name listed twice keeps its last position; -1
        ' means the module is absent.
        For i As Integer = 0 To queueList.Count - 1
            If queueList(i).ToLower = _oemCorrectionSetup.ServerModule.ToLower Then
                indexServerModule = i
            End If
            If queueList(i).ToLower = _oemCorrectionSetup.ServerModule2.ToLower Then
                indexServerModule2 = i
            End If
            If queueList(i).ToLower = _oemCorrectionSetup.CorrectionModule.ToLower Then
                indexCorrectionModule = i
            End If
        Next

        'check if all other modules are beatween server and correction
        Dim sModuleExcessive As String = String.Empty
        If (indexServerModule > -1) Or (indexServerModule2 > -1) Then
            Dim indexServerModuleMax As Integer = indexServerModule
            ' ServerModule2 wins whenever present, even if earlier: with ServerModule at 4 and
            ' ServerModule2 at 2, the max is 2.
            If indexServerModule2 > -1 Then
                indexServerModuleMax = indexServerModule2
            End If
            ' Runs only when at least one queue lies between them; with the server at 1 and
            ' correction at 4, positions 2 and 3 are checked. An absent correction module (-1)
            ' gives a negative gap and skips the check.
            If indexCorrectionModule - indexServerModuleMax > 1 Then
                'check
                Dim result As Boolean = True
                For index As Integer = indexServerModuleMax + 1 To indexCorrectionModule - 1
                    ' Document review, validation and the server module may sit in between; every
                    ' other queue name is collected in the warning.
                    If (queueList(index).ToLower <> _oemCorrectionSetup.DocumentReviewModule.ToLower) And
                        (queueList(index).ToLower <> _oemCorrectionSetup.ValidationModule.ToLower) And
                        (queueList(index).ToLower <> _oemCorrectionSetup.ServerModule.ToLower) Then
                        result = False
                        If sModuleExcessive = String.Empty Then 'Jedes Modul einzeln aufzeigen
                            sModuleExcessive = queueList(index)
                        Else
                            sModuleExcessive += ", " + queueList(index)
                        End If
                    End If
                Next
                If result = False Then
                    ' Fills the resource string with the comma-separated offending queues and the
                    ' correction module name.
                    sErrorText = String.Format(My.Resources.MailroomCorrectionSetup_lng.WarningUnexpectedModules, sModuleExcessive, _oemCorrectionSetup.CorrectionModule)
                    Return False
                End If
            End If

        End If

        Return True
    End Function

    Private Function CheckQueueOrder(ByVal batchClass As IBatchClass, ByRef errorText As String) As Boolean
        Dim queueList As New List(Of String)
        For i As Integer = 1 To batchClass.AssignedQueues.Count
            queueList.Add(batchClass.AssignedQueues(i).Name)
        Next


        Dim indexServerModule As Integer = -1
        Dim indexServerModule2 As Integer = -1
        Dim indexCorrectionModule As Integer = -1
        For i As Integer = 0 To queueList.Count - 1
            If queueList(i).ToLower = _oemCorrectionSetup.ServerModule.ToLower Then
                indexServerModule = i
            End If
            If queueList(i).ToLower = _oemCorrectionSetup.ServerModule2.ToLower Then
                indexServerModule2 = i
            End If
            If queueList(i).ToLower = _oemCorrectionSetup.CorrectionModule.ToLower Then
                indexCorrectionModule = i
            End If
        Next

        ' Fails when neither server module is assigned; the message names ServerModule only.
        If (indexServerModule = -1) And (indexServerModule2 = -1) Then
            'couldn't find
            errorText = String.Format(My.Resources.MailroomCorrectionSetup_lng.ErrorNoServers, _oemCorrectionSetup.ServerModule, _oemCorrectionSetup.CorrectionModule)
            Return False
        End If

        Dim indexServerModuleMax As Integer = indexServerModule
        If indexServerModule2 > -1 Then
            indexServerModuleMax = indexServerModule2
        End If

        ' After the earlier return the first condition always holds; a missing correction module
        ' (-1) also falls below the max and reports a wrong order.
        If ((indexServerModule > -1) Or (indexServerModule2 > -1)) AndAlso (indexCorrectionModule < indexServerModuleMax) Then
            ' queues not in correct order
            errorText = String.Format(My.Resources.MailroomCorrectionSetup_lng.ErrorWrongQueueOrder, _oemCorrectionSetup.ServerModule, _oemCorrectionSetup.CorrectionModule)
            Return False
        End If

        'check if a other modules as Document Review and Validation are beatween Server and Correction
        If indexCorrectionModule - indexServerModuleMax > 1 Then
            'check
            Dim result As Boolean = True
            ' The reverse of CheckModuleQueue: a document review or validation queue between
            ' server and correction is an error here. With the server at 0, validation at 1 and
            ' correction at 2, this returns False.
            For index As Integer = indexServerModuleMax + 1 To indexCorrectionModule - 1
                If (queueList(index).ToLower = _oemCorrectionSetup.DocumentReviewModule.ToLower) Or
                    (queueList(index).ToLower = _oemCorrectionSetup.ValidationModule.ToLower) Then
                    result = False
                End If
            Next
            If result = False Then
                errorText = String.Format(My.Resources.MailroomCorrectionSetup_lng.ErrorUnexpectedModule, _oemCorrectionSetup.ProductName, _oemCorrectionSetup.CorrectionModule, _oemCorrectionSetup.ServerModule)
                Return False
            End If
        End If


        ' Reached when a server module exists, correction follows it, and no document review or
        ' validation queue lies between them.
        Return True
    End Function
End Class
