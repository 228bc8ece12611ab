' Stand-in for the host program's editor kernel (LMHypKernelWrp10): it records each call and prints it.
Namespace LMHypKernelWrp10
    Public Class CLMKernel
        Public Calls As New List(Of String)

        Private Sub Record(ByVal name As String, Optional ByVal argument As Object = "")
            Dim text As String = name & "(" & argument.ToString() & ")"
            Calls.Add(text)
            Console.WriteLine(text)
        End Sub

        Public Sub UndoPropertyMarkBegin(ByVal b As Boolean)
            Record("UndoPropertyMarkBegin", b)
        End Sub

        Public Sub UndoPropertyMarkEnd(ByVal b As Boolean)
            Record("UndoPropertyMarkEnd", b)
        End Sub

        Public Sub PushUndoModifyObject(ByVal obj As Object)
            Record("PushUndoModifyObject", obj.ObjectName)
        End Sub

        Public Sub RegenerateObjects()
            Record("RegenerateObjects")
        End Sub

        Public Sub RaiseEventPageChanged()
            Record("RaiseEventPageChanged")
        End Sub

        Public Sub InvalidateWindow()
            Record("InvalidateWindow")
        End Sub

        Public Sub ReflectPropertyChange(ByVal name As String)
            Record("ReflectPropertyChange", name)
        End Sub

        Public Sub GetRegKeyBase(ByRef name As String)
            name = "Software\LMWebCreatorPageRes10Example\"
            Record("GetRegKeyBase", name)
        End Sub
    End Class
End Namespace
