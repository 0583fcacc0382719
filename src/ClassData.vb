''' <summary>
''' Plain holder for four related strings (a batch class, a document class, a class name and a form
''' type), each exposed as a read/write property over its own private field with no checks on the
''' values assigned.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ClassData
  ''= all members =============================================================
  Public Property BatchClass() As String
    Set(value As String)
      _BatchClass = value
    End Set
    Get
      Return _BatchClass
    End Get
  End Property
  Public Property DocClass() As String
    Set(value As String)
      _DocClass = value
    End Set
    Get
      Return _DocClass
    End Get
  End Property
  Public Property ClassName() As String
    Set(value As String)
      _ClassName = value
    End Set
    Get
      Return _ClassName
    End Get
  End Property
  Public Property FormType() As String
    Set(value As String)
      _FormType = value
    End Set
    Get
      Return _FormType
    End Get
  End Property

  ''' <summary>
  ''' Starts every property at an empty string instead of Nothing, so reads made before any
  ''' assignment return "".
  ''' </summary>
  Public Sub New()
    BatchClass = ""
    DocClass = ""
    ClassName = ""
    FormType = ""
  End Sub

  ''= member variables ========================================================
  Private _BatchClass As String
  Private _DocClass As String
  Private _ClassName As String
  Private _FormType As String
End Class
