' Decides per property whether the wrapped page is editable: PageLogin, PagePassword, TimeSession
' and PasswordPageError lock while IsPassword is false, and Metatags follows UseProjectMeta.
Imports System.ComponentModel
Imports LMHypPageWRP10
Public Class ObjectPropertyDescriptor
    Inherits LMWebCreatorKernelRes10.GlobalizedBaseObjectPropertyDescriptor

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            ' CType throws InvalidCastException if m_object is not a CLMPage.
            Dim l_objPage As CLMPage = CType(m_object, CLMPage)
            Select Case basePropertyDescriptor.Name
                Case "PageLogin"
                    ' When IsPassword is true these cases fall through to the base result.
                    If Not (l_objPage.IsPassword) Then Return (True)
                Case "PagePassword"
                    If Not (l_objPage.IsPassword) Then Return (True)
                Case "TimeSession"
                    If Not (l_objPage.IsPassword) Then Return (True)
                Case "PasswordPageError"
                    If Not (l_objPage.IsPassword) Then Return (True)
                Case "Metatags"
                    ' Metatags never reaches the base check.
                    Return (l_objPage.UseProjectMeta)
            End Select
            Return MyBase.IsReadOnly
        End Get
    End Property

End Class
