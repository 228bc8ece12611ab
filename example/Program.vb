' Example host: does the host program's part and no more. It shows the page tab and a PropertyGrid for one page,
' joined as the host joins them; the kernel stand-in prints each call that the plug-in makes to it.
Module Program
    Sub Main()
        Dim kernel As New LMHypKernelWrp10.CLMKernel()
        Dim page As New LMHypPageWRP10.CLMPage()
        page.ObjectName = "Page1"
        page.FileName = "index.html"
        page.CaptionTitle = "My first page"

        Dim form As New Form()
        form.Text = "LMWebCreatorPageRes10 example host"
        form.ClientSize = New Drawing.Size(780, 650)
        Dim tab As New LMWebCreatorPageRes10.TabPage()
        form.Controls.Add(tab)
        Dim grid As New PropertyGrid()
        grid.SetBounds(450, 5, 320, 640)
        form.Controls.Add(grid)

        tab.m_kernel = kernel
        tab.LoadWindowState()
        tab.Reset(page)
        Dim properties As New LMWebCreatorPageRes10.NETComClass()
        properties.Init(kernel, grid)
        properties.SetObject(page)

        Application.Run(form)
        tab.Finish()
    End Sub
End Module
