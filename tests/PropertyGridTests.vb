Imports LMHypPageWRP10

''' <summary>
''' xUnit makes a new instance of the class for each test, so m_page and m_grid start fresh every
''' time.
''' </summary>
Public Class PropertyGridTests
    Private m_page As New CLMPage()
    Private m_grid As New PropertyGrid()

    ''' <summary>Joins NETComClass to the grid as the host does, and reads what the grid shows.</summary>
    Private Function Shown() As PropertyDescriptorCollection
        Dim obj As New NETComClass()
        obj.Init(New LMHypKernelWrp10.CLMKernel(), m_grid)
        obj.SetObject(m_page)
        ' Filtering with BrowsableAttribute.Yes keeps only what the grid would list. Names that
        ' are filtered out give Nothing from the collection's name indexer, which lets tests
        ' assert their absence.
        Return TypeDescriptor.GetProperties(m_grid.SelectedObject, New Attribute() {BrowsableAttribute.Yes})
    End Function

    <Fact> Public Sub PaddingAndAlignmentEditableSizeReadOnlyElementSettingsHidden()
        Dim props = Shown()
        ' The stub base marks these Browsable(False), yet the test expects them listed, editable
        ' and in CAT_CHILDREN_ALIGNMENT.
        For Each name In {"Padding", "Padding_Left", "Padding_Top", "Padding_Right", "Padding_Bottom", "IsChildsAlign"}
            Assert.Equal("CAT_CHILDREN_ALIGNMENT", props(name).Category)
            Assert.False(props(name).IsReadOnly, name)
        Next
        ' The component is the grid's object, which is an instance of the descriptor's
        ' ComponentType, so the stub wrapper's Owner writes to that object and not to the page.
        props("Padding").SetValue(m_grid.SelectedObject, 5)
        Assert.Equal(5, props("Padding").GetValue(m_grid.SelectedObject))
        Assert.True(props("Width").IsReadOnly And props("Height").IsReadOnly)
        ' The stub base leaves these browsable; NETComClass is expected to hide them.
        For Each name In {"Name", "Clear", "Visible", "PublishOnInternet", "Delai_App", "Delai_DisApp", "Effect", "ToolTip", "RollOver"}
            Assert.Null(props(name))
        Next
        Dim obj As NETComClass = m_grid.SelectedObject
        ' A write through the base type must read back the same through NETComClass, so hiding a
        ' property must not cut it off from its stored value.
        CType(obj, LMWebCreatorKernelRes10.ClassBasePropertiesObject).PublishOnInternet = False
        Assert.False(obj.PublishOnInternet)
    End Sub

    <Fact> Public Sub PasswordFieldsFollowIsPasswordAndMetatagsFollowUseProjectMeta()
        Dim props = Shown()
        ' locked is a lambda, so each call reads IsReadOnly again from the same descriptors.
        ' Read-only state therefore has to be worked out when it is queried, not fixed when Shown
        ' ran.
        Dim locked = Function() {"PageLogin", "PagePassword", "TimeSession", "PasswordPageError"}.Select(Function(n) props(n).IsReadOnly).ToArray()
        Assert.Equal({True, True, True, True}, locked())
        Assert.False(props("Metatags").IsReadOnly)
        ' These properties belong to CLMPage, which the grid object is not, so the wrapper's Owner
        ' sends the writes to m_page.
        props("IsPassword").SetValue(m_grid.SelectedObject, True)
        props("UseProjectMeta").SetValue(m_grid.SelectedObject, True)
        Assert.True(m_page.IsPassword)
        Assert.Equal({False, False, False, False}, locked())
        ' Metatags goes the other way: it is editable while UseProjectMeta is False and read-only
        ' once it is True.
        Assert.True(props("Metatags").IsReadOnly)
        props("PageLogin").SetValue(m_grid.SelectedObject, "admin")
        Assert.Equal("admin", m_page.PageLogin)
    End Sub
End Class
