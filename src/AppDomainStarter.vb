Option Strict On
Option Explicit

Imports System.Runtime.InteropServices
Imports Kofax.OEM

''' <summary>
''' COM-creatable entry point. The host calls CreateSyncObject to get the sync object.
''' </summary>
<ComClass(AppDomainStarter.ClassId, AppDomainStarter.InterfaceId, AppDomainStarter.EventsId)>
    Public Class AppDomainStarter
    Implements AxAppDomainStarter

#Region "GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Friend Const ClassId As String = "06EBD8EC-E447-465a-9C29-674515984C0D"
    Friend Const InterfaceId As String = "5E5F512C-9800-4eaa-962B-90FF2EBA6863"
    Friend Const EventsId As String = "BDE44B99-29E4-4927-ACC9-F1F3CF5F9675"
#End Region

    Private NewDomain As System.AppDomain

    ' A creatable COM class must have no constructors with parameters,
    ' otherwise, the COM registration function (RegisterClass) will 
    ' not be able to create an instance of the class.
    Public Sub New()
        MyBase.New()
    End Sub

    Public Function CreateSyncObject() As Object Implements AxAppDomainStarter.CreateSyncObject
        Dim strAssemblyLocation As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        ' Folder of this assembly without the trailing backslash, for example
        ' "C:\Apps\SyncTool.dll" gives "C:\Apps".
        Dim strAssemblyLocalDir As String = System.IO.Path.GetDirectoryName(strAssemblyLocation)

        Dim ACObj As Object
        Try
            ' Failures reach the COM caller as a plain Exception carrying only the original
            ' message.
            ACObj = New SyncTool.MailroomServerSetup()
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try

        ' Retrieve standard OEM Info object
        Dim OEMInfo As New OEMInfo

        ' Call Init function to retrieve additonal resource information
        Try
            ' The assembly's own folder is passed for both resource locations.
            m_IOEMSyncTool = OEMInfo.InitSyncToolResources(strAssemblyLocalDir, strAssemblyLocalDir)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try

        m_sCaptureAppTitle = Kofax.Capture.BatchDef.AscentInfo.AppTitleWithoutVersion

        Return ACObj
    End Function

End Class
