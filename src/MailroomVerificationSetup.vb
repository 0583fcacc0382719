Imports Kofax.Capture.AdminModule.InteropServices
Imports System.ComponentModel
Imports Kofax.Cascade.Project
Imports Kofax.Mailroom.Common
Imports Kofax.OEM
Imports Kofax.Capture.Mailroom.Common

<System.Runtime.InteropServices.ComVisible(True)>
<System.Runtime.InteropServices.ProgId("SyncTool_NET.MailroomVerificationSetup")>
<System.Runtime.InteropServices.Guid("3F910E4B-F494-469C-90D7-8570783B76FF")>
Public Class MailroomVerificationSetup
    Inherits CaptureSetupUserControl

#Region "_Kofax_Mailroom_Modules Region Macro Wizard Modules::1"
'Wizard Modules::changeable

    Private ReadOnly _oemVerificationSetup As IOemVerification
    ''' <summary>
    ''' Validation resources are needed for the validation module name and for finding its last
    ''' instance.
    ''' </summary>
    Private ReadOnly _oemValidationSetup As IOemValidation
#End Region

#Region "_Kofax_Mailroom_Modules Region Macro Constructors::1"

    Public Sub New()

        Dim sAssembly As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        'remove assembly name
        Dim sAssemblyPath As String = System.IO.Path.GetDirectoryName(sAssembly)
        Dim oemInfo As New OemInfo
        Try
            _oemVerificationSetup = oemInfo.InitVerificationResources(sAssemblyPath, False)
            _oemValidationSetup = oemInfo.InitValidationResources(sAssemblyPath, False)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        'This part under the macro constructor is required to read the registry key and to set the language accordingly
        Try
            kofax.Shared.Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
        Catch ex As Exception
            ' Skip error (registry keys where not updated during installation)
        End Try

    End Sub

#End Region

#Region "_Kofax_Mailroom_Modules Region Macro Events::1"

    ''' <summary>
    ''' Handles the ActionEvent for this user control.
    ''' The actions to take are based on the eventNumber.
    ''' OnPublish (1000), GetPublishErrors (1001), OnCancel (7)
    ''' </summary>
    ''' <param name="eventNumber">The number of the calling event.</param>
    ''' <param name="argument">An argument that may be passed by reference and returned to the calling module.</param>
    ''' <param name="cancel">A integer, when set to zero will not show the module. This is not used in this module.</param>
    ''' <remarks>This method is called from AdminWizard application.</remarks>
    Public Overrides Sub ActionEvent(ByVal eventNumber As Integer, ByRef argument As Object, ByRef cancel As Integer)
        ' There is no Try here, so exceptions from the checks propagate directly to the caller.
        Select Case eventNumber
            Case WizardEvents.OnPublish
                Dim wizardWarnings As New List(Of String)

                'This part under the macro event part is required to read the registry key and to set the language accordingly
                Try
                    kofax.Shared.Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                Catch ex As Exception
                    ' Skip error (registry keys where not updated during installation)
                End Try


                Dim sRes As String = String.Empty
                If CheckModuleQueue(AdminApplication.ActiveBatchClass, sRes) = False Then
                    If sRes <> String.Empty Then wizardWarnings.Add(sRes)
                End If

                AddPublishArgs(wizardWarnings, argument)

            Case WizardEvents.GetPublishErrors
                ' The first GetPublishErrors call only arms the flag. Errors are gathered on the
                ' next call, and OnCancel clears the flag.
                If Not Me.PublishErrorsGet Then
                    Me.PublishErrorsGet = True
                    Return
                End If

                'This part under the macro event part is required to read the registry key and to set the language accordingly
                Try
                    kofax.Shared.Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                Catch ex As Exception
                    ' Skip error (registry keys where not updated during installation)
                End Try

                Dim wizardErrors As New List(Of String)
                Dim sRes As String = String.Empty
                If CheckIfValidationIsInQueue(AdminApplication.ActiveBatchClass, sRes) = False Then
                    If sRes <> String.Empty Then wizardErrors.Add(sRes)
                End If

                AddPublishArgs(wizardErrors, argument)

                Me.PublishErrorsGet = False

            Case WizardEvents.OnCancel
                Me.PublishErrorsGet = False
                ClearBatchMappingSetup()

        End Select

        GC.Collect()

    End Sub

    ''' <summary>
    ''' Checks if in the current queue the modules are entered in right order
    ''' </summary>
    ''' <param name="batchClass">Batch Class object.</param>
    ''' <param name="sWarningText">Warning message.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckModuleQueue(ByVal batchClass As Kofax.Capture.AdminModule.InteropServices.IBatchClass, ByRef sWarningText As String) As Boolean
        Dim sQueues As New List(Of String)

        For i As Integer = 1 To batchClass.AssignedQueues.Count
            sQueues.Add(batchClass.AssignedQueues.Item(i).Name)
        Next

        'Check if Mailroom is used at all
        Dim bmSetup As BatchMappingSetup = GetBatchMappingSetup(AdminApplication.ActiveBatchClass)
        ' Without a project, the order check is skipped and the check passes.
        Dim project As cscproject = bmSetup.Project
        If project Is Nothing Then
            Return True
        End If

        ' The expected name is the last validation instance, lowercased. For 0 or 1 instances it
        ' is the base name; for 3 it is "<module> 3".
        Dim validationInstances As Integer = project.ValidationInstances
        Dim sValidationModule As String = _oemValidationSetup.ValidationModule.ToLower()
        If validationInstances > 1 Then
            sValidationModule = sValidationModule & " " & CStr(validationInstances)
        End If

        Dim sVerificationModule As String = _oemVerificationSetup.VerificationModule.ToLower()

        Dim validationIndex As Integer = -1
        Dim verificationModuleIndex As Integer = -1

        For i As Integer = 0 To sQueues.Count - 1
            If sQueues(i).ToLower() = sValidationModule Then
                validationIndex = i
            End If
            If sQueues(i).ToLower() = sVerificationModule Then
                verificationModuleIndex = i
            End If
        Next

        Dim sWarningModules As String = String.Empty

        If validationIndex > -1 Then
            ' Every queue between the last validation instance and the verification module is
            ' reported; none is allowed there. If verification is missing, its index is -1, the
            ' difference is negative, and no warning is given.
            If verificationModuleIndex - validationIndex > 1 Then
                ' Whenever this loop runs, it clears the flag, because the difference above
                ' guarantees at least one iteration.
                Dim noModulesBetween As Boolean = True
                For j = validationIndex + 1 To verificationModuleIndex - 1
                    noModulesBetween = False
                    If sWarningModules = String.Empty Then
                        sWarningModules = sQueues(j)
                    Else
                        sWarningModules = sWarningModules & ", " & sQueues(j)
                    End If
                Next
                If Not noModulesBetween Then
                    sWarningText = String.Format(My.Resources.MailroomVerificationSetup_lng.WarningUnexpectedModules, sWarningModules, _oemVerificationSetup.VerificationModule)
                    Return False
                End If
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Checks if the Validation module is present in the Module Queue before the Verification Validation module.
    ''' </summary>
    ''' <param name="batchClass">Batch Class object.</param>
    ''' <param name="sErrorText">Error message.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckIfValidationIsInQueue(ByVal batchClass As Kofax.Capture.AdminModule.InteropServices.IBatchClass, ByRef sErrorText As String) As Boolean
        Dim sQueues As New List(Of String)

        For i As Integer = 1 To batchClass.AssignedQueues.Count
            sQueues.Add(batchClass.AssignedQueues.Item(i).Name)
        Next

        Dim bmSetup As BatchMappingSetup = GetBatchMappingSetup(AdminApplication.ActiveBatchClass)
        Dim project As cscproject = bmSetup.Project
        If project Is Nothing Then
            ' Without a project, any queue whose name contains the validation name passes. The
            ' match is case-sensitive.
            If sQueues.Find(Function(x) x.Contains(_oemValidationSetup.ValidationModule)) Is Nothing Then
                sErrorText = String.Format(My.Resources.MailroomVerificationSetup_lng.ErrorNoValidationModule, _oemValidationSetup.ValidationModule)
                Return False
            Else
                Return True
            End If
        Else
            ' With a project, an exact case-insensitive match of the last instance name is
            ' required. For example, with 2 instances only "<module> 2" counts.
            Dim sLoweredName As String = _oemValidationSetup.ValidationModule.ToLower()
            Dim validationInstances As Integer = project.ValidationInstances
            If validationInstances > 1 Then
                sLoweredName = sLoweredName & " " & CStr(validationInstances)
            End If
            Dim valModuleIndex As Integer = -1

            For i As Integer = 0 To sQueues.Count - 1
                If sQueues.Item(i).ToLower() = sLoweredName Then
                    valModuleIndex = i
                End If
            Next

            If valModuleIndex = -1 Then
                sErrorText = String.Format(My.Resources.MailroomVerificationSetup_lng.ErrorNoValidationModule, _oemValidationSetup.ValidationModule)
                Return False
            Else
                Return True
            End If
        End If
    End Function


#End Region

End Class
