' Stand-in for the host program's translated category (LMWebCreatorKernelRes10): with no translation table here it shows the key.
Namespace LMWebCreatorKernelRes10
    Public Class GlobalizedCategoryAttribute
        Inherits CategoryAttribute

        Public Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub
    End Class
End Namespace
