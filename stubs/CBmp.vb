' Stand-in for the host program's image helper (LMUtilRes10): reads the image with System.Drawing.
Namespace LMUtilRes10
    Public Class CBmp
        Public Active As Boolean
        Public Width As Integer
        Public Height As Integer

        Public Sub New(ByVal file As String)
            If file = "" OrElse Not IO.File.Exists(file) Then Exit Sub
            Try
                Using img As Drawing.Image = Drawing.Image.FromFile(file)
                    Width = img.Width
                    Height = img.Height
                End Using
                Active = True
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Namespace
