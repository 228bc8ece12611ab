' Stand-in for the host program's file chooser (LMWebCreatorKernelRes10): a plain OpenFileDialog.
Namespace LMWebCreatorKernelRes10
    Public Class ClassOpenFile
        Public Overridable Function GetImageFile(ByVal owner As IWin32Window, ByVal current As String, ByVal fromDisk As Boolean) As String
            Return Ask(owner, current, fromDisk, "Images|*.png;*.jpg;*.jpeg;*.gif;*.bmp|All files|*.*")
        End Function

        Public Overridable Function GetImageFaviconFile(ByVal owner As IWin32Window, ByVal current As String, ByVal fromDisk As Boolean) As String
            Return Ask(owner, current, fromDisk, "Icons and images|*.ico;*.png;*.gif;*.jpg;*.bmp|All files|*.*")
        End Function

        ' From disk the dialog starts in the folder of the current file; else in the image library beside the program.
        Private Function Ask(ByVal owner As IWin32Window, ByVal current As String, ByVal fromDisk As Boolean, ByVal filter As String) As String
            Using dlg As New OpenFileDialog()
                dlg.Filter = filter
                If Not fromDisk Then
                    dlg.InitialDirectory = IO.Path.Combine(Application.StartupPath, "ImageLibrary")
                ElseIf current <> "" Then
                    dlg.InitialDirectory = IO.Path.GetDirectoryName(IO.Path.GetFullPath(current))
                End If
                If dlg.ShowDialog(owner) <> DialogResult.OK Then Return ""
                Return dlg.FileName
            End Using
        End Function
    End Class
End Namespace
