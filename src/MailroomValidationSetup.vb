Imports Kofax.Memphis.NewSamples
Imports System.ComponentModel
Imports Kofax.Capture.AdminModule.InteropServices
Imports Kofax.Cascade.Project
Imports Kofax.OEM
Imports Kofax.Mailroom.Common
Imports Kofax.Capture.Backend.Interfaces
Imports Kofax.Capture.Mailroom.Common

<System.Runtime.InteropServices.ComVisible(True)>
<System.Runtime.InteropServices.ProgId("SyncTool_NET.MailroomValidationSetup")>
<System.Runtime.InteropServices.Guid("FE77DE31-76F5-4697-8135-B147989C23D5")>
Public Class MailroomValidationSetup
    Inherits CaptureSetupUserControl

#Region "_Kofax_Mailroom_Modules Region Macro Wizard Modules::1"
    ''' <summary>
    ''' Defaults to 1, so first-instance behaviour applies until Application is set.
    ''' </summary>
    Private _instanceId As Integer = 1
    Private ReadOnly _oemValidationSetup As IOemValidation
#End Region

    Public Sub New()
        Dim sAssembly As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        'remove assembly name
        Dim sAssemblyPath As String = System.IO.Path.GetDirectoryName(sAssembly)

        Dim oemInfo As New OemInfo
        Try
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

    ''' <summary>
    ''' Sets the admin application and determines the instance number of this Validation module from its module ID.
    ''' </summary>
    Public Overrides WriteOnly Property Application As Kofax.Capture.AdminModule.InteropServices.AdminApplication
        Set(value As Kofax.Capture.AdminModule.InteropServices.AdminApplication)
            MyBase.Application = value
            Try
                ' "LCI.Validation" is instance 1. Any other ID is parsed from its suffix, for
                ' example "LCI.Validation2" gives 2. A non-numeric suffix makes CInt throw; that
                ' error is shown and _instanceId keeps its previous value.
                If AdminApplication.ModuleID = "LCI.Validation" Then
                    _instanceId = 1
                Else
                    ' Start 1 and count -1 replace every occurrence. CompareMethod.Binary makes
                    ' the match case-sensitive.
                    _instanceId = CInt(Replace(AdminApplication.ModuleID, "LCI.Validation", "", 1, -1, CompareMethod.Binary))
                End If
            Catch ex As Exception
                kofax.Shared.dlgErrorMessage.ShowErrorEx(ex, "", "")
            End Try
        End Set
    End Property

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
                    ' Only instance 1 builds publish warnings, so a batch class with several
                    ' validation instances reports them once.
                    If (_instanceId = 1) Then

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

                        If Len(delimiterVersion) = 0 Then
                            'CSS not exists or cannot be read --> TM Delimiter Version=0
                            ACBatchMapping.CSSDelimiterVersion = 0
                        Else
                            'CSS exists --> The CSS may be filled with a value or the CSS may be empty
                            ACBatchMapping.CSSDelimiterVersion = 1
                        End If

                        Dim sRes As String = ""

                        If CheckModuleQueue(AdminApplication.ActiveBatchClass, sRes) = False Then
                            If sRes <> String.Empty Then wizardWarnings.Add(sRes)
                        End If

                        ' sRes is reused from the previous check. Its text is added only when
                        ' CheckFormTypeMapping itself returns False.
                        If CheckFormTypeMapping(sRes) = False Then
                            If Len(sRes) > 0 Then wizardWarnings.Add(sRes)
                        End If

                        AddPublishArgs(wizardWarnings, argument)
                    End If

                Case WizardEvents.GetPublishErrors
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
                    ' The full queue checks run only for instance 1. Any other instance only
                    ' checks that instance 1 is present in the queue.
                    If (_instanceId = 1) Then
                        Dim sRes As String = ""

                        If CheckIntegrationModule(AdminApplication.ActiveBatchClass, sRes) = False Then
                            If sRes <> String.Empty Then wizardErrors.Add(sRes)
                        End If

                        If CheckValidationSequence(AdminApplication.ActiveBatchClass, sRes) = False Then
                            If sRes <> String.Empty Then wizardErrors.Add(sRes)
                        End If

                        sRes = ""
                        If CheckNumberOfInstances(AdminApplication.ActiveBatchClass, sRes) = False Then
                            If sRes <> String.Empty Then wizardErrors.Add(sRes)
                        End If
                    Else
                        Dim sRes As String = ""
                        ' True here means a problem was found. The message is prefixed with the
                        ' module and instance, for example "[<module> 2]: ...".
                        If CheckInstanceModuleOnly(AdminApplication.ActiveBatchClass, sRes) Then
                            wizardErrors.Add($"[{_oemValidationSetup.ValidationModule} {_instanceId.ToString()}]: " & sRes)
                        End If
                    End If

                    AddPublishArgs(wizardErrors, argument)
                    Me.PublishErrorsGet = False

                Case WizardEvents.OnCancel
                    Me.PublishErrorsGet = False
                    ' Only instance 1 clears the batch mapping setup on cancel.
                    If _instanceId = 1 Then
                        ClearBatchMappingSetup()
                    End If

            End Select

            GC.Collect()

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Checks if the Form Types are not mapped to something else
    ''' Check each Doc Class: Form Type, result Mapping Extraction Class should be a document class prefix in the project or should exist as a separate class in the project.
    ''' </summary>
    ''' <param name="sErrorText">Error message.</param>
    ''' <returns>
    ''' True, if the check returns with success.
    ''' False in case of error
    ''' </returns>
    ''' <remarks></remarks>
    Private Function CheckFormTypeMapping(ByRef sErrorText As String) As Boolean

        ' No loaded project means nothing to compare, and the check passes.
        Dim bmSetup As BatchMappingSetup = GetBatchMappingSetup(AdminApplication.ActiveBatchClass)

        If bmSetup.ProjectIsLoaded Then

            ' Collects every extraction class named by any result mapping of any form type of any
            ' document class. The sorted list also removes duplicates.
            Dim soExtractionClasses = New SortedList(Of String, String)

            For j As Integer = 0 To bmSetup.GetDocClassDataCount - 1
                Dim dc As DocClassData = bmSetup.GetDocClassData(j)
                For k As Integer = 0 To dc.GetFormTypeDataCount - 1
                    Dim ft As FormTypeData = dc.GetFormTypeData(k)
                    For l As Integer = 0 To ft.ResultMappings.Count - 1
                        If soExtractionClasses.ContainsKey(ft.ResultMappings.Values(l).ExtractionClass) = False Then
                            soExtractionClasses.Add(ft.ResultMappings.Values(l).ExtractionClass, ft.ResultMappings.Values(l).ExtractionClass)
                        End If
                    Next
                Next
            Next
            Dim soPrjClasses = New SortedList(Of String, String)

            ' Keeps the project classes shown in keying modules that no mapping targets. For
            ' example, visible classes A and B with mappings only to A leave B.
            For l As Integer = 0 To bmSetup.Project.ClassCount - 1
                If soExtractionClasses.ContainsKey(bmSetup.Project.ClassByIndex(l).Name) = False _
                    AndAlso bmSetup.Project.ClassByIndex(l).ShowInKeyingModules _
                    AndAlso (Not soPrjClasses.ContainsKey(bmSetup.Project.ClassByIndex(l).Name)) Then
                    soPrjClasses.Add(bmSetup.Project.ClassByIndex(l).Name, bmSetup.Project.ClassByIndex(l).Name)
                End If
            Next

            Dim sClasses As String = ""
            If soPrjClasses.Count > 0 Then
                For k As Integer = 0 To soPrjClasses.Count - 1
                    ' Names are joined with ", " and no trailing separator.
                    sClasses += soPrjClasses.Values(k)
                    If k < soPrjClasses.Count - 1 Then sClasses &= ", "
                Next
                sErrorText = String.Format(My.Resources.MailroomValidationSetup_lng.WARNINGCLASSNOTMAPPEDBUTVISIBLE, sClasses, _oemValidationSetup.ProductName)
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks if in the current queue the modules are entered in right order
    ''' </summary>
    ''' <param name="batchClass">Batch Class object.</param>
    ''' <param name="sErrorText">Error message.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckModuleQueue(ByVal batchClass As Kofax.Capture.AdminModule.InteropServices.IBatchClass, ByRef sErrorText As String) As Boolean
        ' Warns when a module other than the correction module sits between ServerModule2 and the
        ' validation module. For example, [S2, X, Correction, Validation] reports "X". The last
        ' occurrence of each name is used.
        Dim sQueues As New List(Of String)
        Dim iServerModule2Index As Integer = -1, iValidationIndex As Integer = -1

        For i As Integer = 1 To batchClass.AssignedQueues.Count
            sQueues.Add(batchClass.AssignedQueues.Item(i).Name)
        Next

        For i As Integer = 0 To sQueues.Count - 1
            If sQueues.Item(i).ToLower() = _oemValidationSetup.ServerModule2.ToLower() Then
                iServerModule2Index = i
            End If
            If sQueues.Item(i).ToLower() = _oemValidationSetup.ValidationModule.ToLower() Then
                iValidationIndex = i
            End If
        Next

        Dim sErr As String = ""
        Dim bErr As Boolean = False
        ' With either module missing, or with the validation module not after ServerModule2,
        ' nothing is checked.
        If iServerModule2Index > -1 And iValidationIndex > -1 Then
            If iValidationIndex - iServerModule2Index > 1 Then
                For i As Integer = iServerModule2Index + 1 To iValidationIndex - 1
                    If Not sQueues.Item(i).ToUpper() = _oemValidationSetup.CorrectionModule.ToUpper() Then
                        sErr = sErr & sQueues.Item(i) & ","
                        bErr = True
                    End If
                Next
                If bErr Then
                    ' Drops the trailing comma added in the loop.
                    sErr = sErr.Substring(0, sErr.Length - 1)
                    sErrorText = String.Format(My.Resources.MailroomValidationSetup_lng.WarningModuleQueue, sErr, _oemValidationSetup.ValidationModule)
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks if the Integration Module is present in the Module Queue before the Validation Instances.
    ''' </summary>
    ''' <param name="batchClass">Batch Class object.</param>
    ''' <param name="errorText">Error message.</param>
    ''' <returns>
    ''' True - if the Integration Module is present in the Module Queue before the Validation Instances.
    ''' False - if the Integration Module is missing or is not located properly in Module Queue.
    ''' </returns>
    ''' <remarks></remarks>
    Private Function CheckIntegrationModule(ByVal batchClass As Kofax.Capture.AdminModule.InteropServices.IBatchClass, ByRef errorText As String) As Boolean
        ' Only the presence of the server module is tested, not its position.
        Dim sQueues As New List(Of String)

        For i As Integer = 1 To batchClass.AssignedQueues.Count
            sQueues.Add(batchClass.AssignedQueues.Item(i).Name)
        Next

        Dim iServerInd As Integer = -1
        For i As Integer = 0 To sQueues.Count - 1
            If sQueues.Item(i).ToLower() = _oemValidationSetup.ServerModule.ToLower() Then
                iServerInd = i
            End If
        Next

        If iServerInd < 0 Then
            errorText = String.Format(My.Resources.MailroomValidationSetup_lng.ErrorNoIntegrationModuleDefined, _oemValidationSetup.ServerModule, _oemValidationSetup.ValidationModule)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Checks if the Number Of Instances added more than added Validation modules in Module Queue.
    ''' </summary>
    ''' <param name="batchClass">Batch Class object.</param>
    ''' <param name="errorText">Error message.</param>
    ''' <returns>
    ''' True - if the Number of instances is equals with added modules in Module Queue
    ''' False - if the Number of instances differs from the added Validation modules in Module Queue
    ''' or the project is not loaded.
    ''' </returns>
    ''' <remarks></remarks>
    Private Function CheckNumberOfInstances(ByVal batchClass As Kofax.Capture.AdminModule.InteropServices.IBatchClass, ByRef errorText As String) As Boolean

        ' If no project is loaded, the result is False and errorText is left as it was.
        Dim bmSetup As BatchMappingSetup = GetBatchMappingSetup(AdminApplication.ActiveBatchClass)

        If bmSetup.ProjectIsLoaded Then
            Dim NumberOfInstances As Integer = bmSetup.Project.ValidationInstances
            errorText = ""
            Dim sQueues As New List(Of String)

            For i As Integer = 1 To batchClass.AssignedQueues.Count
                sQueues.Add(batchClass.AssignedQueues.Item(i).Name)
            Next

            Dim NumberOfValidations As Integer = 0

            For i As Integer = 0 To sQueues.Count - 1
                ' Contains is case-sensitive. It counts the base module and numbered instances
                ' such as "<module> 2", and must match the project's ValidationInstances.
                If sQueues.Item(i).Contains(_oemValidationSetup.ValidationModule) Then
                    NumberOfValidations += 1
                End If
            Next

            If Not NumberOfInstances = NumberOfValidations Then
                errorText = String.Format(My.Resources.MailroomValidationSetup_lng.ErrorNumberOfInstancesDoNotFit, NumberOfInstances, _oemValidationSetup.ValidationModule)
                Return False
            End If

            Return True
        Else

            Return False

        End If


    End Function

    ''' <summary>
    ''' Check if the Validation instances added one by one and without empty space between instances.
    ''' </summary>
    ''' <param name="batchClass">Batch Class object.</param>
    ''' <param name="errorText">Error message.</param>
    ''' <returns>
    ''' True - if the Validation instances added one by one in Module Queue
    ''' False - if the Validation instances mixed or is not added one by one in Module Queue
    ''' </returns>
    ''' <remarks></remarks>
    Private Function CheckValidationSequence(ByVal batchClass As Kofax.Capture.AdminModule.InteropServices.IBatchClass, ByRef errorText As String) As Boolean
        ' Cleared first, so a True result always leaves an empty message.
        errorText = ""

        Dim sQueues As New List(Of String)

        For i As Integer = 1 To batchClass.AssignedQueues.Count
            sQueues.Add(batchClass.AssignedQueues.Item(i).Name)
        Next

        Dim NumberInst As Integer = 0

        ' The base name (case-insensitive) resets the counter to 1. Each numbered instance must
        ' come after it and be the previous number plus 1. For example, <module>, <module> 2,
        ' <module> 3 passes, while <module>, <module> 3 fails. Queues without the name are
        ' skipped, so other modules may sit between instances.
        For i As Integer = 0 To sQueues.Count - 1
            If sQueues.Item(i).ToLower() = _oemValidationSetup.ValidationModule.ToLower() Then
                NumberInst = 1
            Else
                If sQueues.Item(i).Contains(_oemValidationSetup.ValidationModule) Then
                    If NumberInst >= 1 Then
                        ' A non-numeric suffix makes CInt throw. ActionEvent rethrows that
                        ' exception.
                        Dim instNumber As Integer = CInt(Trim(Replace(sQueues.Item(i), _oemValidationSetup.ValidationModule, "", 1, -1, CompareMethod.Binary)))
                        If instNumber = NumberInst + 1 Then
                            NumberInst = instNumber
                        Else
                            errorText = String.Format(My.Resources.MailroomValidationSetup_lng.ErrorValidationModulesMustBeInTheRightOrder, _oemValidationSetup.ValidationModule)
                            Return False
                        End If
                    Else
                        errorText = String.Format(My.Resources.MailroomValidationSetup_lng.ErrorValidationModulesMustBeInTheRightOrder, _oemValidationSetup.ValidationModule)
                        Return False
                    End If
                End If
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Checks if the first Validation instance is missing from the Module Queue.
    ''' </summary>
    ''' <param name="batchClass">Batch Class object.</param>
    ''' <param name="errorText">Error message.</param>
    ''' <returns>
    ''' True - if the first Validation instance is not in the Module Queue.
    ''' False - if the first Validation instance is in the Module Queue.
    ''' </returns>
    ''' <remarks></remarks>
    Private Function CheckInstanceModuleOnly(ByVal batchClass As Kofax.Capture.AdminModule.InteropServices.IBatchClass, ByRef errorText As String) As Boolean
        ' The result is inverted: True means the base validation module is missing from the queue.
        errorText = ""

        Dim sQueues As New List(Of String)

        For i As Integer = 1 To batchClass.AssignedQueues.Count
            sQueues.Add(batchClass.AssignedQueues.Item(i).Name)
        Next

        For i As Integer = 0 To sQueues.Count - 1
            If sQueues.Item(i).ToLower() = _oemValidationSetup.ValidationModule.ToLower() Then
                Return False
            End If
        Next

        errorText = String.Format(My.Resources.MailroomValidationSetup_lng.ErrorFirstInstanceMustBeAddedToQueue, _oemValidationSetup.ValidationModule)

        Return True

    End Function

End Class
