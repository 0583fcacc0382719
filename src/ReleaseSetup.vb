Option Strict Off
Option Explicit On
Imports Kofax.Capture.AdminModule.InteropServices
Imports AscentRelease
Imports Kofax.Shared
Imports Kofax.Capture.Mailroom.Common

''' <summary>
''' Exposes the class to COM under the three IDs below, so the installer can create it by
''' registration.
''' </summary>
<Microsoft.VisualBasic.ComClass(ReleaseSetup.ClassId, ReleaseSetup.InterfaceId, ReleaseSetup.EventsId)>
Public Class ReleaseSetup
    ''' <summary>
    ''' These IDs must stay stable. Changing any of them gives the class a different COM
    ''' identity and stops existing registrations from resolving to it.
    ''' </summary>
    Friend Const ClassId As String = "88451B8C-F4D3-4f90-A628-B6E821C16977"
    Friend Const InterfaceId As String = "C081B218-962B-4ea6-9EA7-A221743626F1"
    Friend Const EventsId As String = "07A1A500-1C21-439e-832F-DE5C486AB482"

    ''' <summary>
    ''' Registry key passed to Culture.InitializeCulture in RunUI.
    ''' </summary>
    Private Const REG_ROOT_TRANSFORMATION As String = "SOFTWARE\Kofax\Transformation\4.0"

    ' This is the collection of objects used by the
    ' setup script methods.  These objects are persisted
    ' by Ascent Install.
    Private m_ReleaseSetupData As AscentRelease.ReleaseSetupData

    '
    '*****************************************************************************
    ' Property Name: SetupData
    '
    ' Abstract:
    '   This is the method Ascent Install uses to give and retrieve the setup data.
    '
    ' Parameters:
    '   none
    '
    ' Returns:
    '   ReleaseSetupData
    '*****************************************************************************

    Public Property SetupData() As Object
        Get
            SetupData = m_ReleaseSetupData
        End Get
        Set(ByVal Value As Object)
            ' Nothing is stored as Nothing. Any other object that is not a ReleaseSetupData
            ' throws an InvalidCastException here.
            m_ReleaseSetupData = CType(Value, AscentRelease.ReleaseSetupData)
        End Set
    End Property

    '
    '*****************************************************************************
    ' Function Name: CloseScript
    '
    ' Abstract:
    '   This is called by Ascent Install to tell the script that setup is complete.
    '   It should release all resources.
    '
    ' Parameters:
    '   none
    '
    ' Returns:
    '   KfxReturnValue
    '*****************************************************************************

    Public Function CloseScript() As AscentRelease.KfxReturnValue
        Try
            ' If this throws, the Catch block still clears SetupData and reports
            ' CUSTOMACTIONFAILED.
            Culture.UninitializeCulture()
            SetupData = Nothing
            CloseScript = KfxReturnValue.kfxRetVal_OK
            Exit Function
        Catch excError As Exception
            SetupData = Nothing
            CloseScript = KfxReturnValue.kfxRetVal_CUSTOMACTIONFAILED
        End Try
    End Function

    '
    '*****************************************************************************
    '  Function Name: ActionEvent
    '
    '  Arguments: 
    '      ActionID  - [in] Identifies the Service action to be taken
    '      strData1  - [in] Additional information passed by Ascent Install to the script
    '      strData2  - [in] Additional information passed by Ascent Install to the script
    '
    '  Result:
    '      KfxReturnValue
    '
    '  Description:
    '     This function is called by Ascent Install to perform an action during the 
    '     installation process.
    '*****************************************************************************

    Public Function ActionEvent(ByVal ActionID As KfxActionValue, ByVal strData1 As String, ByVal strData2 As String) As KfxReturnValue
        Try

            ' No action is handled, so every ActionID and data pair returns OK.
            ActionEvent = KfxReturnValue.kfxRetVal_OK
            Exit Function
        Catch excError As Exception

            ActionEvent = KfxReturnValue.kfxRetVal_CUSTOMACTIONFAILED
        End Try
    End Function

    '
    '*****************************************************************************
    ' Function Name: OpenScript
    '
    ' Abstract:
    '   This is called by Ascent Install to tell the script that installation is about
    '   to begin.  It should initialize the script.
    '
    ' Parameters:
    '   none
    '
    ' Returns:
    '   KfxReturnValue
    '*****************************************************************************

    Public Function OpenScript() As AscentRelease.KfxReturnValue
        Try
            Dim strCSS As String

            Try
                ' If the setting cannot be read, it is treated as empty, which leaves UTF-7
                ' off.
                strCSS = MailroomServerSetup.SharedAdminApplication.ActiveBatchClass.CustomStorageString("TM.UseUTF7")
            Catch excError As Exception
                strCSS = ""
            End Try

            ' Only the length of the decoded value matters. An empty value turns UTF-7 off,
            ' and any non-empty value turns it on, whatever its content.
            strCSS = DecodeCSS(strCSS)
            If Len(strCSS) = 0 Then
                ACBatchMapping.CSSUseUTF7Encoding = False
            Else
                ACBatchMapping.CSSUseUTF7Encoding = True
            End If

            OpenScript = KfxReturnValue.kfxRetVal_OK
            Exit Function

        Catch excError As Exception
            OpenScript = KfxReturnValue.kfxRetVal_CUSTOMACTIONFAILED
        End Try
    End Function
    '
    '*****************************************************************************
    ' Function Name: RunUI
    '
    ' Abstract:
    '   This is called by Ascent Install to allow an application to display a user
    '   interface to customize the installation.  Note that including this function
    '   is sufficient to put a UI on the screen.  You do not need to specify a
    '   custom action or add controls to the Ascent Setup dialog box.  Depending on
    '   your needs, however, they may serve a useful purpose (for example, you might
    '   want to use the destination path as the default path used by your UI.
    '
    ' Parameters:
    '   none
    '
    ' Returns:
    '   kfx_OK - If the settings should be accepted.
    '   kfx_CANCEL - If setup should be aborted.
    '   kfx_CUSTOMACTIONFAILED - On an error.
    '*****************************************************************************

    Public Function RunUI() As AscentRelease.KfxReturnValue
        Try
            Try
                ' A culture failure is ignored so the dialog still opens, even if its language
                ' was not set up.
                Culture.InitializeCulture(REG_ROOT_TRANSFORMATION)
            Catch excError As Exception
            End Try
            Dim frmSetup As SyncTool.frmSetup

            frmSetup = New SyncTool.frmSetup

            ' True from ShowForm accepts the settings and False aborts setup. An exception
            ' from the form returns CUSTOMACTIONFAILED.
            If frmSetup.ShowForm(CType(SetupData, AscentRelease.ReleaseSetupData)) Then
                RunUI = KfxReturnValue.kfxRetVal_OK
            Else
                RunUI = KfxReturnValue.kfxRetVal_CANCEL
            End If

            Exit Function
        Catch excError As Exception

            RunUI = KfxReturnValue.kfxRetVal_CUSTOMACTIONFAILED
        End Try
    End Function
End Class
