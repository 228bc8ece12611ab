Imports System.Reflection
Imports LMWebCreatorKernelRes10

' Windows Forms under Mono: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Answers the file dialogs as a person would, and remembers where they were asked to start.</summary>
Friend Class FakeOpenFile
    Inherits ClassOpenFile
    Public Answer As String = ""
    Public FromDisk As New List(Of Boolean)

    Public Overrides Function GetImageFile(owner As IWin32Window, current As String, fromDisk As Boolean) As String
        Me.FromDisk.Add(fromDisk)
        Return Answer
    End Function

    Public Overrides Function GetImageFaviconFile(owner As IWin32Window, current As String, fromDisk As Boolean) As String
        Me.FromDisk.Add(fromDisk)
        Return Answer
    End Function
End Class

''' <summary>Does the host program's part: a shown window with the page tab, the kernel and one page.</summary>
Friend Class PageHost
    Implements IDisposable
    Public Kernel As New LMHypKernelWrp10.CLMKernel()
    Public Page As New LMHypPageWRP10.CLMPage()
    Public Tab As New TabPage()
    Public Files As New FakeOpenFile()
    Private m_form As New Form()

    Public Sub New()
        Page.ObjectName = "Page1"
        m_form.ClientSize = New Drawing.Size(460, 660)
        m_form.Controls.Add(Tab)
        m_form.Show()
        GetType(TabPage).GetField("OpenFile", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Tab, Files)
        Tab.m_kernel = Kernel
        Tab.LoadWindowState()
        Tab.Reset(Page)
    End Sub

    ''' <summary>The fifteen background settings, in the page's order.</summary>
    Public Function Settings() As Object()
        Dim Fixed, HoriOffsetMode, HoriOffsetPX, VertiOffsetMode, VertiOffsetPX, SizeWidthPX, SizeHeightPX As Boolean
        Dim Repeat, HoriMode, VertiMode, SizeMode, HoriOffsetValue, VertiOffsetValue, SizeWidthValue, SizeHeightValue As Integer
        Page.GetBackgroundAdvancedSettings(Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX)
        Return New Object() {Repeat, Fixed, HoriMode, VertiMode, SizeMode, HoriOffsetMode, HoriOffsetValue, HoriOffsetPX, VertiOffsetMode, VertiOffsetValue, VertiOffsetPX, SizeWidthValue, SizeWidthPX, SizeHeightValue, SizeHeightPX}
    End Function

    Public Function Masks() As List(Of String)
        Dim n As Integer, image As String = "", colour As String = ""
        Dim list As New List(Of String)
        Page.GetNMasks(n)
        For i As Integer = 0 To n - 1
            Page.GetMask(i, image, colour)
            list.Add(image & "=" & colour)
        Next
        Return list
    End Function

    Public Function Pushes() As Integer
        Return Kernel.Calls.FindAll(Function(c) c.StartsWith("PushUndoModifyObject")).Count
    End Function

    ''' <summary>Types a key in a control, as the key is released.</summary>
    Public Shared Sub Key(ctrl As Control, k As Keys)
        GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctrl, New Object() {New KeyEventArgs(k)})
    End Sub

    ''' <summary>Leaves a control, as when the focus moves on.</summary>
    Public Shared Sub Leave(ctrl As Control)
        GetType(Control).GetMethod("OnLostFocus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctrl, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>Picks a colour in the combo's own list.</summary>
    Public Shared Sub Pick(combo As UCLibColorCombo, colour As String)
        combo.Controls.OfType(Of ComboBox)().First().SelectedItem = colour
    End Sub

    Public Shared Function WriteImage(width As Integer, height As Integer) As String
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "page-" & width & "x" & height & ".png")
        Using bmp As New Drawing.Bitmap(width, height)
            bmp.Save(file, Drawing.Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_form.Dispose()
    End Sub
End Class
