' Holds shared admin-side state: name constants, gradient colours and brush, the admin application
' object and a batch mapping setup reference. It also has helpers that build index-suffixed names
' capped at 32 characters, check case-insensitively whether a document class or form type name
' exists anywhere in oACApp, and paint the gradient onto labels. oACApp must be assigned before
' either existence check runs. RefreshLabel paints nothing until BRUSH_GRADIENT is set.
Imports AscentCaptureAdminMod

Module modAdmin

#Region " Structs/Consts "
    Public Const sBATCHCLASS As String = "BatchClass"
    Public Const sFORMTYPE As String = "FormType"
    Public Const sDOCClASS As String = "DocumentClass"

    Public COL_BG_1 As Color
    Public COL_BG_2 As Color
    Public BRUSH_GRADIENT As Drawing2D.LinearGradientBrush

#Region " Private Struct PROJPARAM "
    Public Const PRIVATEFOLDER As String = "Transformation"
#End Region
#End Region

#Region " Vars. "
    Public oACApp As AdminApplication

#Region " Private Vars. "
    Private m_oACBatchMappingSetup As ACBatchMappingSetup
#End Region
#End Region

#Region " Methods "

    Public Property BatchMappingSetup() As ACBatchMappingSetup
        Get
            Return m_oACBatchMappingSetup
        End Get
        Set(ByVal value As ACBatchMappingSetup)
            m_oACBatchMappingSetup = value
        End Set
    End Property

    ''' <summary>
    ''' Appends the index and trims the end of the name so the result is at most 32 characters. For
    ''' example, a 30-character name with index 123 gives nLen 33, so 29 characters are kept and
    ''' "123" is appended, giving 32.
    ''' </summary>
    Friend Function GetObjectNameWithMaxLength32(ByVal sName As String, ByVal nIndex As Integer) As String
        Dim nLen As Integer
        nLen = Len(sName) + Len(nIndex.ToString)
        If nLen <= 32 Then
            Return sName & nIndex.ToString
        Else
            Return sName.Substring(0, sName.Length - (nLen - 32)) & nIndex.ToString
        End If
    End Function

    ''' <summary>
    ''' Returns on the first match; the lowercasing makes "Invoice" and "INVOICE" count as the same
    ''' class.
    ''' </summary>
    Friend Function DocClassExistsOverall(ByVal DocClassName As String) As Boolean
        Dim colDC As DocumentClasses = oACApp.DocumentClasses
        Dim X As Integer

        ' Compare the given name with the name of all known document classes
        ' (ignoring case)

        ' document class collection has a 1-based index
        For X = 1 To colDC.Count
            If colDC.Item(X).Name.ToLower = DocClassName.ToLower Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Form types belong to document classes, so every class's form type collection is searched,
    ''' and the first match in any class returns True.
    ''' </summary>
    Friend Function FormTypeExistsOverall(ByVal FormTypeName As String) As Boolean
        Dim colDC As DocumentClasses = oACApp.DocumentClasses
        Dim X As Integer
        Dim colFTs As FormTypes
        Dim oDC As DocumentClass
        Dim oFT As FormType
        Dim Z As Integer

        ' Compare the given name with the name of all known form types
        ' (ignoring case)

        ' document class collection has a 1-based index
        For X = 1 To colDC.Count
            oDC = colDC.Item(X)
            colFTs = oDC.FormTypes
            ' form type collection has a 1-based index
            For Z = 1 To colFTs.Count
                oFT = colFTs.Item(Z)
                If oFT.Name.ToLower = FormTypeName.ToLower Then
                    Return True
                End If
            Next
        Next

        Return False
    End Function

    ''' <summary>
    ''' The image is created only while the label has none, so later calls leave an existing image
    ''' as it is.
    ''' </summary>
    Friend Sub RefreshLabel(ByVal Label As Windows.Forms.Label)
        Dim oBM As System.Drawing.Bitmap
        Dim oG As System.Drawing.Graphics

        Try
            If Not BRUSH_GRADIENT Is Nothing Then
                If Label.Image Is Nothing Then
                    ' initialize label image
                    oBM = New Bitmap(5000, 20, Imaging.PixelFormat.Format32bppPArgb)
                    oG = Graphics.FromImage(oBM)
                    oG.FillRectangle(BRUSH_GRADIENT, New Rectangle(0, 0, 5000, 20))
                    ' Only the Graphics object is disposed; the bitmap stays alive as the label's
                    ' image.
                    oG.Dispose()
                    Label.Image = oBM
                End If
            End If
        Catch ex As System.Exception
        End Try
    End Sub

#End Region

End Module
