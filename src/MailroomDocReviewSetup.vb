Imports Kofax.OEM
Imports Kofax.Mailroom.Common
Imports Kofax.Capture.Mailroom.Common
<System.Runtime.InteropServices.ComVisible(True)>
<System.Runtime.InteropServices.ProgId("SyncTool_NET.MailroomDocReviewSetup")>
<System.Runtime.InteropServices.Guid("E44BFA17-B53A-4B3F-A757-A2174D32DB0C")>
Public Class MailroomDocReviewSetup
    Inherits CaptureSetupUserControl

#Region "_Kofax_Mailroom_Modules Region Macro Wizard Modules::1"
'Wizard Modules::changeable
    Private ReadOnly _oemDocumentReviewSetup As IOemDocumentReview

#End Region

#Region "_Kofax_Mailroom_Modules Region Macro Constructors::1"

    Public Sub New()

        ' Cuts the file name off the assembly path. For example, "C:\X\a.dll" becomes "C:\X".
        Dim sAssembly As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        'remove assembly name
        Dim sAssemblyPath As String = System.IO.Path.GetDirectoryName(sAssembly)
        Dim oemInfo As New OemInfo
        Try
            _oemDocumentReviewSetup = oemInfo.InitDocumentReviewResources(sAssemblyPath, False)
        Catch ex As Exception
            ' Only the message is carried over. The original exception type and stack trace are
            ' not kept.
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
        Try
            Select Case eventNumber
                Case WizardEvents.OnPublish
                    Dim wizardWarnings As New List(Of String)

                    'This part under the macro event part is required to read the registry key and to set the language accordingly
                    Try
                        kofax.Shared.Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                    Catch ex As Exception
                        ' Skip error (registry keys where not updated during installation)
                    End Try

                    Dim delimiterVersion As String
                    Try
                        delimiterVersion = AdminApplication.ActiveBatchClass.CustomStorageString("TM.DELVER")
                    Catch ex As Exception
                        delimiterVersion = ""
                    End Try

                    ' Len returns 0 for both Nothing and "", so a missing, unreadable or empty
                    ' TM.DELVER value all give version 0.
                    If Len(delimiterVersion) = 0 Then
                        'CSS not exists or cannot be read --> TM Delimiter Version=0
                        ACBatchMapping.CSSDelimiterVersion = 0
                    Else
                        'CSS exists --> The CSS may be filled with a value or the CSS may be empty
                        ACBatchMapping.CSSDelimiterVersion = 1
                    End If

                    AddPublishArgs(wizardWarnings, argument)

                Case WizardEvents.GetPublishErrors
                    ' The first GetPublishErrors call only arms the flag and returns. Errors are
                    ' collected on the next call, which then clears the flag. OnCancel also clears
                    ' it, so the next publish starts over.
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

                    Dim sRes As String = ""
                    ' A failed check adds its text only when a message was actually set.
                    If CheckServerAndDocReviewModules(AdminApplication.ActiveBatchClass, sRes) = False Then
                        If sRes <> String.Empty Then wizardErrors.Add(sRes)
                    End If

                    AddPublishArgs(wizardErrors, argument)

                    Me.PublishErrorsGet = False

                Case WizardEvents.OnCancel
                    Me.PublishErrorsGet = False

            End Select

            GC.Collect()

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Queue names are compared case-insensitively. With duplicate names, the last occurrence wins.
    ''' The result is False when the server module is missing, or when it comes after the document
    ''' review module. A missing document review module passes.
    ''' </summary>
    Private Function CheckServerAndDocReviewModules(ByVal batchClass As Kofax.Capture.AdminModule.InteropServices.IBatchClass, ByRef sErrorText As String) As Boolean
        Dim sQueues As New List(Of String)

        ' AssignedQueues is 1-based. It is copied into a 0-based list, so the indices below
        ' compare queue positions.
        For i As Integer = 1 To batchClass.AssignedQueues.Count
            sQueues.Add(batchClass.AssignedQueues.Item(i).Name)
        Next

        Dim docReviewIndex As Integer = -1
        Dim serverIndex As Integer = -1
        For i As Integer = 0 To sQueues.Count - 1
            If sQueues(i).ToLower() = _oemDocumentReviewSetup.ServerModule.ToLower() Then
                serverIndex = i
            End If
            If sQueues(i).ToLower() = _oemDocumentReviewSetup.DocumentReviewModule.ToLower() Then
                docReviewIndex = i
            End If
        Next
        If serverIndex < 0 Then
            sErrorText = String.Format(My.Resources.MailroomDocReviewSetup_lng.ErrorNoIntegrationModuleDefined, _oemDocumentReviewSetup.ServerModule, _oemDocumentReviewSetup.DocumentReviewModule)
            Return False
        ElseIf (docReviewIndex >= 0 And serverIndex >= 0) Then
            If (serverIndex > docReviewIndex) Then
                sErrorText = String.Format(My.Resources.MailroomDocReviewSetup_lng.ErrorNoIntegrationModuleDefined, _oemDocumentReviewSetup.ServerModule, _oemDocumentReviewSetup.DocumentReviewModule)
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function

#End Region

End Class
