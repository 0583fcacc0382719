' Checks a batch class's module queues and extraction-class mappings when the admin host raises
' validation-module setup events, and hands the resulting messages to AddPublishArgs. The host
' first assigns Application, which stores the admin application and derives an instance number
' from its module ID. ActionEvent then dispatches on the event number. Starting batch data
' verification reads two custom storage settings into ACBatchMapping and runs the queue-order and
' form-type mapping checks. A save-config query runs the integration, sequence and instance-count
' checks on every second call, and EventDone resets that alternation. Only instance 1 runs the
' full checks; other instances only confirm that the first instance's queue is assigned.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Kofax.Shared
Imports Kofax.Capture.Mailroom.Common

<ComClass(MailroomKtsValidationSetup.ClassId, MailroomKtsValidationSetup.InterfaceId, MailroomKtsValidationSetup.EventsId)> _
Public Class MailroomKtsValidationSetup
    Inherits System.MarshalByRefObject
    Implements IMailroomValidationKtsSetup


    ''' <summary>
    ''' These three GUIDs are the COM identities of the class, its interface and its events, as
    ''' declared by the ComClass attribute; COM clients registered against them no longer find the
    ''' class if any of them changes.
    ''' </summary>
    Friend Const ClassId As String = "6BAB9B5B-872C-4d2f-90BD-8B56EF95A3B0"
    Friend Const InterfaceId As String = "CF3261DC-A95A-4ad8-917D-0E1D79CEC6D0"
    Friend Const EventsId As String = "6CF5647F-D972-4af8-BD3A-846098D7178E"
    ''' <summary>
    ''' Admin application handed over by the host through Application; every check reads
    ''' ActiveBatchClass from it, so Application must be set before ActionEvent is called.
    ''' </summary>
    Private m_oApp As AscentCaptureAdminMod.AdminApplication
    ' KTS-18850
    Private m_PublishErrorsGet As Boolean
    ''' <summary>
    ''' Instance number of this validation module: 1 for the base module ID, otherwise the numeric
    ''' suffix after it; it decides which checks ActionEvent runs.
    ''' </summary>
    Private m_InstanceID As Integer
    Dim eh As CustomExceptionHandler

    Public Property Application() As Object
        Get
            Application = m_oApp
        End Get
        Set(ByVal Value As Object)
            ' Any failure in the setter, including a non-numeric module ID suffix, ends in an
            ' error dialog and is not thrown back to the host.
            Try
                Try
                    ' A culture initialisation failure is discarded so that the setter still
                    ' stores the application.
                    Kofax.Shared.Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                Catch ex As Exception

                End Try

                ' Stored before the module ID is parsed, so if parsing fails m_oApp is already set
                ' while m_InstanceID keeps its previous value.
                m_oApp = Value

                'KTS-25859
                If m_oApp.ModuleID = "LCI.Validation" Then
                    m_InstanceID = 1
                Else
                    ' Example: "LCI.Validation3" loses the base text and leaves "3", giving
                    ' instance 3; a suffix that is not a number makes CInt throw into the outer
                    ' Catch.
                    m_InstanceID = CInt(Replace(m_oApp.ModuleID, "LCI.Validation", ""))
                End If

                ' KTS-18850
                m_PublishErrorsGet = False
            Catch ex As Exception
                Dim dlg As New Kofax.Shared.dlgErrorMessage
                dlg.ShowError(ex, MethodBase.GetCurrentMethod.DeclaringType.FullName, "")
                dlg.Dispose()
            End Try

        End Set
    End Property

    Public Sub ActionEvent(ByVal EventNumber As Integer, ByRef Argument As Object, ByRef Cancel As Integer) Implements IMailroomValidationKtsSetup.ActionEvent
        Select Case EventNumber

            ' The full set of checks runs only for instance 1; other instances do nothing here and
            ' publish nothing.
            Case ACEvents.EventStartOperationData          ' Called when starting Batch data verification.

                Dim oErrors As List(Of String) = New List(Of String)
                Try
                    Kofax.Shared.Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                Catch ex As Exception

                End Try
                ' KTS-23398 Should only run for instance 1
                If m_InstanceID = 1 Then
                    ' read delimiter version
                    Dim CSSDelimiterVersion As String
                    Try
                        ' A missing setting or a failed read both count as an empty string.
                        CSSDelimiterVersion = m_oApp.ActiveBatchClass.CustomStorageString("TM.DELVER")
                    Catch ex As Exception
                        CSSDelimiterVersion = ""
                    End Try
                    ' Only presence matters: any non-empty value selects delimiter version 1 and
                    ' an empty one selects 0; the value is set through the ACBatchMapping type
                    ' name, not through an instance.
                    If Len(CSSDelimiterVersion) = 0 Then
                        ACBatchMapping.CSSDelimiterVersion = 0
                    Else
                        ACBatchMapping.CSSDelimiterVersion = 1
                    End If

                    ' read value if UTF7 encoding should be used
                    Dim CSSUseUTF7Encoding As String
                    Try
                        CSSUseUTF7Encoding = m_oApp.ActiveBatchClass.CustomStorageString("TM.UseUTF7")
                    Catch ex As Exception
                        CSSUseUTF7Encoding = ""
                    End Try
                    ' Same presence rule: any non-empty value turns UTF-7 encoding on.
                    If Len(CSSUseUTF7Encoding) = 0 Then
                        ACBatchMapping.CSSUseUTF7Encoding = False
                    Else
                        ACBatchMapping.CSSUseUTF7Encoding = True
                    End If

                    ' KTS-18557
                    Dim sErrorText As String = ""
                    ' KTS-23041
                    If Not CheckModuleQueue(m_oApp.ActiveBatchClass, sErrorText) Then
                        ' A failing check that leaves the text empty adds nothing, so the list
                        ' holds only messages that can be shown.
                        If sErrorText <> String.Empty Then
                            oErrors.Add(sErrorText)
                        End If
                    End If

                    ' KTS-18943
                    sErrorText = ""
                    ' When the project is not loaded, CheckFormTypeMapping returns False with no
                    ' text, and this length test drops it.
                    If Not CheckFormTypeMapping(m_oApp.ActiveBatchClass, sErrorText) Then
                        If Len(sErrorText) > 0 Then
                            oErrors.Add(sErrorText)
                        End If
                    End If

                    ' KTS-18850
                    AddPublishArgs(oErrors, Argument)

                End If
            ' Checks run only while m_PublishErrorsGet is True, and the flag flips at the end of
            ' every query. After Application or EventDone leaves it False, the first query
            ' publishes nothing and the second one runs the checks.
            Case ACEvents.EventSaveConfigQuery  ' KTS-18850 Publish External Errors


                Dim oErrors As List(Of String) = New List(Of String)
                ' KTS-18850
                If m_PublishErrorsGet Then
                    Try
                        Kofax.Shared.Culture.InitializeCulture("SOFTWARE\Kofax\Transformation\4.0")
                    Catch ex As Exception

                    End Try
                    'KTS-25859
                    If m_InstanceID = 1 Then
                        ' One text variable serves all three checks; CheckValidationSequence
                        ' clears it at its start, so a message from the integration check is not
                        ' added a second time.
                        Dim sErrorText As String = ""
                        ' KTS-24020
                        If Not CheckIntegrationModule(m_oApp.ActiveBatchClass, sErrorText) Then
                            If sErrorText <> String.Empty Then
                                oErrors.Add(sErrorText)
                            End If
                        End If

                        ' KTS-24023
                        If Not CheckValidationSequence(m_oApp.ActiveBatchClass, sErrorText) Then
                            If sErrorText <> String.Empty Then
                                oErrors.Add(sErrorText)
                            End If
                        End If

                        ' KTS-24021
                        If Not CheckNumberOfInstances(m_oApp.ActiveBatchClass, sErrorText) Then
                            If sErrorText <> String.Empty Then
                                oErrors.Add(sErrorText)
                            End If
                        End If
                    Else
                        Dim sErrorText As String = ""

                        ' The sense is inverted here: True means the first instance's queue is
                        ' missing. The message is prefixed with the module name and this instance
                        ' number, so instance 3 gives "[<module> 3]: " followed by the text.
                        If CheckInstanceModuleOnly(m_oApp.ActiveBatchClass, sErrorText) Then
                            oErrors.Add(String.Format("[{0} {1}]: ", m_IOEMValidationSetup.ValidationModule, m_InstanceID.ToString) & sErrorText)
                        End If
                    End If

                    ' Called whether or not the list is empty.
                    AddPublishArgs(oErrors, Argument)
                End If

                m_PublishErrorsGet = Not m_PublishErrorsGet

            Case ACEvents.EventDone   ' KTS-18850
                ' Resets the alternation, so the next save query again lands on the half that
                ' publishes nothing.
                m_PublishErrorsGet = False
                ' KTS-25859
                If m_InstanceID = 1 Then ClearACBatchMappingSetup()
            Case ACEvents.EventDeleteObject
        End Select

        ' Forces a full garbage collection after every event, whichever branch ran.
        System.GC.Collect()
    End Sub


    ''' <summary>
    ''' Lists the project classes that have external extraction switched on, joined with ", ", and
    ''' returns True with a warning worded for one class or for several. It returns False when no
    ''' class qualifies or the project is not loaded.
    ''' </summary>
    Private Function CheckForExternalExtraction(ByRef sErrorText As String) As Boolean
        Dim sClassNames As String = ""
        Dim oMappingSetup As ACBatchMappingSetup = GetACBatchMappingSetup(m_oApp.ActiveBatchClass)
        If Not oMappingSetup.ProjectIsLoaded Then Return False
        Dim iDefinedExternExtraction As Integer
        For I As Integer = 0 To oMappingSetup.Project.ClassCount - 1
            Dim oCscClass As Kofax.Cascade.Project.CscClass = oMappingSetup.Project.ClassByIndex(I)
            If oCscClass.UseExternalExtraction Then
                sClassNames &= oCscClass.Name & ", "
                iDefinedExternExtraction += 1
            End If
        Next

        If Len(sClassNames) > 0 Then
            ' Cuts the trailing ", " left by the loop.
            sClassNames = sClassNames.Substring(0, sClassNames.Length - 2)
            If iDefinedExternExtraction = 1 Then
                'KTS-18983
                sErrorText = String.Format(My.Resources.clsValidationSetup_lng.WarningExternalExtractionDefinedOneClass, sClassNames, m_IOEMValidationSetup.ProductName)
            Else
                'KTS-18984
                sErrorText = String.Format(My.Resources.clsValidationSetup_lng.WarningExternalExtractionDefinedMoreClasses, sClassNames, m_IOEMValidationSetup.ProductName)
            End If
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Gathers every extraction class named by any form type's result mappings across all document
    ''' classes, then reports the project classes that no mapping names but that are shown in keying
    ''' modules. Example: classes A, B and C, only A mapped, B shown and C hidden → the text lists
    ''' "B" and the function returns False. Names come in sorted-list key order. The function
    ''' returns True when nothing is reported.
    ''' </summary>
    Private Function CheckFormTypeMapping(ByVal oACBatchClass As AscentCaptureAdminMod.BatchClass, ByRef sErrorText As String) As Boolean
        Dim oMappingSetup As ACBatchMappingSetup = GetACBatchMappingSetup(m_oApp.ActiveBatchClass)
        If Not oMappingSetup.ProjectIsLoaded Then Return False

        Dim clsFormTypeMapping As New SortedList(Of String, String)
        Dim clsClassMapping As New SortedList(Of String, String)
        Dim UnValidatedClassesString As String = ""

        For I As Integer = 0 To oMappingSetup.GetDocClassDataCount - 1
            Dim oDocClassData As clsDocClassData = oMappingSetup.GetDocClassData(I)

            For k As Integer = 0 To oDocClassData.GetFormTypeDataCount - 1
                Dim oFormTypeData As clsFormTypeData = oDocClassData.GetFormTypeData(k)
                For L As Integer = 0 To oFormTypeData.ResultMappings.Count - 1
                    ' ResultMappings is rebuilt on every access; the ContainsKey guard skips a
                    ' class that several form types map to.
                    If Not clsFormTypeMapping.ContainsKey(oFormTypeData.ResultMappings.Values(L).ExtractionClass) Then
                        clsFormTypeMapping.Add(oFormTypeData.ResultMappings.Values(L).ExtractionClass, oFormTypeData.ResultMappings.Values(L).ExtractionClass)
                    End If
                Next
            Next
        Next

        For I As Integer = 0 To oMappingSetup.Project.ClassCount - 1
            If Not clsFormTypeMapping.ContainsKey(oMappingSetup.Project.ClassByIndex(I).Name) Then
                ' Unmapped classes hidden from keying modules are not reported.
                If oMappingSetup.Project.ClassByIndex(I).ShowInKeyingModules Then
                    If Not clsClassMapping.ContainsKey(oMappingSetup.Project.ClassByIndex(I).Name) Then
                        clsClassMapping.Add(oMappingSetup.Project.ClassByIndex(I).Name, oMappingSetup.Project.ClassByIndex(I).Name)
                    End If
                End If
            End If
        Next

        If clsClassMapping.Count > 0 Then
            For I As Integer = 0 To clsClassMapping.Count - 1
                UnValidatedClassesString &= clsClassMapping.Values(I)
                If I < clsClassMapping.Count - 1 Then UnValidatedClassesString &= ", "
            Next
            'KTS-18416
            sErrorText = String.Format(My.Resources.clsValidationSetup_lng.WarningClassNotMappedButVisible, UnValidatedClassesString, m_IOEMValidationSetup.ProductName)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Warns when queues other than the correction module sit between the ServerModule2 queue and
    ''' the validation queue. Example: Scan, Integration, Correction, QC, Validation gives positions
    ''' 1 and 4, the queues in between are Correction and QC, and only "QC" is reported.
    ''' </summary>
    Private Function CheckModuleQueue(ByVal oACBatchClass As AscentCaptureAdminMod.BatchClass, ByRef sErrorText As String) As Boolean
        Dim clsQueues As List(Of String) = New List(Of String)
        ' AssignedQueues is read from index 1 up to Count and copied into a zero-based list, so
        ' positions are compared as list indices.
        For N As Integer = 1 To oACBatchClass.AssignedQueues.Count
            clsQueues.Add(oACBatchClass.AssignedQueues(N).Name)
        Next

        ' search for integration and validation module
        Dim iQueueIntegrationNumber As Integer = -1
        Dim iQueueValidationNumber As Integer = -1

        For N As Integer = 0 To clsQueues.Count - 1
            ' Both names are matched ignoring case; if a name appears twice, the later position
            ' wins.
            If clsQueues.Item(N).ToLower = m_IOEMValidationSetup.ServerModule2.ToLower Then iQueueIntegrationNumber = N
            If clsQueues.Item(N).ToLower = m_IOEMValidationSetup.ValidationModule.ToLower Then iQueueValidationNumber = N
        Next

        Dim sQueueString As String = ""
        Dim bShowWarning As Boolean = False

        ' KTS-18557
        If iQueueIntegrationNumber > -1 And iQueueValidationNumber > -1 AndAlso (iQueueValidationNumber - iQueueIntegrationNumber) > 1 Then
            For N As Integer = iQueueIntegrationNumber + 1 To iQueueValidationNumber - 1
                If clsQueues.Item(N).ToUpper <> m_IOEMValidationSetup.CorrectionModule.ToUpper Then
                    sQueueString &= clsQueues.Item(N) & ","
                    bShowWarning = True
                End If
            Next
            If bShowWarning Then
                ' Removes the trailing comma before formatting the message.
                sQueueString = sQueueString.Substring(0, sQueueString.Length - 1)

                'KTS-18557
                sErrorText = String.Format(My.Resources.clsValidationSetup_lng.WarningModuleQueue, sQueueString, m_IOEMValidationSetup.ValidationModule)
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Fails, with a message naming ServerModule and the validation module, when no assigned queue
    ''' equals ServerModule ignoring case.
    ''' </summary>
    Private Function CheckIntegrationModule(ByVal oACBatchClass As AscentCaptureAdminMod.BatchClass, ByRef sErrorText As String) As Boolean
        Dim clsQueues As List(Of String) = New List(Of String)

        Dim iQueueIntegrationNumber As Integer = -1
        For N As Integer = 1 To oACBatchClass.AssignedQueues.Count
            clsQueues.Add(oACBatchClass.AssignedQueues(N).Name)
        Next

        For N As Integer = 0 To clsQueues.Count - 1
            If clsQueues.Item(N).ToLower = m_IOEMValidationSetup.ServerModule.ToLower Then iQueueIntegrationNumber = N
        Next
        'KTS-18557
        If iQueueIntegrationNumber < 0 Then
            sErrorText = String.Format(My.Resources.clsValidationSetup_lng.ErrorNoIntegrationModuleDefined, m_IOEMValidationSetup.ServerModule, m_IOEMValidationSetup.ValidationModule)
            Return False
        End If
        Return True
    End Function

    Private Function CheckNumberOfInstances(ByVal oACBatchClass As AscentCaptureAdminMod.BatchClass, ByRef sErrorText As String) As Boolean

        Dim oMappingSetup As ACBatchMappingSetup = GetACBatchMappingSetup(m_oApp.ActiveBatchClass)
        ' Returns before sErrorText is cleared, so the caller's text stays as it was.
        If Not oMappingSetup.ProjectIsLoaded Then Return False

        ' Expected instance count from the project, converted with CInt.
        Dim iInstanceInProject As Integer = CInt(oMappingSetup.Project.ValidationInstances)
        sErrorText = ""

        Dim clsQueues As List(Of String) = New List(Of String)
        For N As Integer = 1 To oACBatchClass.AssignedQueues.Count
            clsQueues.Add(oACBatchClass.AssignedQueues(N).Name)
        Next

        Dim iValidationInstanceNumber As Integer = 0
        For N As Integer = 0 To clsQueues.Count - 1
            ' Case-sensitive substring match, so both the base queue and the numbered ones count:
            ' the base queue plus base+"2" gives 2, which passes when the project says 2.
            If clsQueues(N).Contains(m_IOEMValidationSetup.ValidationModule) = True Then
                iValidationInstanceNumber += 1
            End If
        Next
        If iInstanceInProject <> iValidationInstanceNumber Then
            sErrorText = String.Format(My.Resources.clsValidationSetup_lng.ErrorNumberOfInstancesDoNotFit, iInstanceInProject, m_IOEMValidationSetup.ValidationModule)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Walks the queues and requires the numbered validation queues to follow the base one in steps
    ''' of one. Base, 2, 3 passes. Base, 3 fails at 3 because 2 was expected. 2, base fails at 2
    ''' because the base queue has not appeared yet. Queues without the module name are ignored.
    ''' </summary>
    Private Function CheckValidationSequence(ByVal oACBatchClass As AscentCaptureAdminMod.BatchClass, ByRef sErrorText As String) As Boolean

        sErrorText = ""

        Dim clsQueues As List(Of String) = New List(Of String)
        For N As Integer = 1 To oACBatchClass.AssignedQueues.Count
            clsQueues.Add(oACBatchClass.AssignedQueues(N).Name)
        Next

        Dim iLastNumber As Integer = 0
        For N As Integer = 0 To clsQueues.Count - 1
            If clsQueues(N).ToLower() = m_IOEMValidationSetup.ValidationModule.ToLower() Then
                ' Reaching the base queue, even a second time, resets the expected next number to
                ' 2.
                iLastNumber = 1
            ElseIf clsQueues(N).Contains(m_IOEMValidationSetup.ValidationModule) Then
                If iLastNumber >= 1 Then
                    ' The module name is removed and the rest trimmed, so "X 2" and "X2" both give
                    ' 2; CInt needs the rest to be numeric.
                    Dim iInstanceNumber As Integer = CInt(Trim(Replace(clsQueues(N), m_IOEMValidationSetup.ValidationModule, "")))
                    If iInstanceNumber = iLastNumber + 1 Then
                        iLastNumber = iInstanceNumber
                    Else
                        'KTS-18418
                        sErrorText = String.Format(My.Resources.clsValidationSetup_lng.ErrorValidationModulesMustBeInTheRightOrder, m_IOEMValidationSetup.ValidationModule)
                        Return False
                    End If
                Else
                    ' A numbered queue before the base queue breaks the order.
                    sErrorText = String.Format(My.Resources.clsValidationSetup_lng.ErrorValidationModulesMustBeInTheRightOrder, m_IOEMValidationSetup.ValidationModule)
                    Return False
                End If
            End If
        Next

        Return True

    End Function

    ' KTS-25859
    Private Function CheckInstanceModuleOnly(ByVal oACBatchClass As AscentCaptureAdminMod.BatchClass, ByRef sErrorText As String) As Boolean
        ' Cleared first, so the text is empty whenever the base queue is found and the function
        ' returns False.
        sErrorText = ""
        Dim clsQueues As New List(Of String)
        For N As Integer = 1 To oACBatchClass.AssignedQueues.Count
            clsQueues.Add(oACBatchClass.AssignedQueues(N).Name)
        Next

        For N As Integer = 0 To clsQueues.Count - 1
            If clsQueues(N).ToLower() = m_IOEMValidationSetup.ValidationModule.ToLower() Then
                Return False
            End If
        Next

        sErrorText = String.Format(My.Resources.clsValidationSetup_lng.ErrorFirstInstanceMustBeAddedToQueue, m_IOEMValidationSetup.ValidationModule)
        Return True
    End Function

End Class
