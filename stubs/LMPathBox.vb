' Stand-in for the host program's path box (LMUtilRes10): a plain TextBox.
Namespace LMUtilRes10
    Public Class LMPathBox
        Inherits TextBox
    End Class
End Namespace
