' Holds four strings naming a batch class, document class, form type and class name, read and
' replaced through matching properties with no checks or conversion.
Option Strict On

Imports Kofax.Capture.Mailroom.Common
Imports Kofax.Capture.Mailroom.Common.Classes
Imports Kofax.Cascade.Project
Imports Kofax.Shared


Public Class clsClassData
    ''' <summary>
    ''' Each field starts as an empty string, so a property read before any assignment returns ""
    ''' rather than Nothing, and callers can compare or concatenate it without a null check.
    ''' </summary>
    Private m_BatchClass As String = ""
    Private m_DocClass As String = ""
    Private m_FormType As String = ""
    Private m_ClassName As String = ""

    Public Property BatchClass() As String
        Get
            BatchClass = m_BatchClass
        End Get
        Set(ByVal Value As String)
            m_BatchClass = Value
        End Set
    End Property

    Public Property DocClass() As String
        Get
            DocClass = m_DocClass
        End Get
        Set(ByVal Value As String)
            m_DocClass = Value
        End Set
    End Property

    Public Property ClassName() As String
        Get
            ClassName = m_ClassName
        End Get
        Set(ByVal Value As String)
            m_ClassName = Value
        End Set
    End Property

    Public Property FormType() As String
        Get
            FormType = m_FormType
        End Get
        Set(ByVal Value As String)
            m_FormType = Value
        End Set
    End Property

End Class
