' Stand-in for the host program's base of the objects shown in its PropertyGrid (LMWebCreatorKernelRes10): plain values,
' and a type descriptor that shows Me's properties, then the host object's, each wrapped in the plug-in's descriptor.
Namespace LMWebCreatorKernelRes10
    Public Class ClassBasePropertiesObject
        Implements ICustomTypeDescriptor

        Protected m_kernel As Object
        Protected m_propertygrid As PropertyGrid
        Protected m_object As Object

        <Browsable(False)> Public Overridable Property Padding As Integer
        <Browsable(False)> Public Overridable Property Padding_Left As Integer
        <Browsable(False)> Public Overridable Property Padding_Top As Integer
        <Browsable(False)> Public Overridable Property Padding_Right As Integer
        <Browsable(False)> Public Overridable Property Padding_Bottom As Integer
        <Browsable(False)> Public Overridable Property IsChildsAlign As String = ""
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Name As String = ""
        Public Property Clear As String = ""
        Public Property Visible As Boolean = True
        Public Property PublishOnInternet As Boolean = True
        Public Property ToolTip As String = ""
        Public Property RollOver As String = ""
        Public Property Delai_App As String = ""
        Public Property Delai_DisApp As String = ""
        Public Property Effect As String = ""

        Public Overridable Sub Init(ByVal _kernel As Object, ByVal _propertygrid As PropertyGrid)
            m_kernel = _kernel
            m_propertygrid = _propertygrid
        End Sub

        Public Sub SetObjectBase(ByVal obj As Object)
            m_object = obj
            m_propertygrid.SelectedObject = Me
        End Sub

        ' The plug-in's ObjectPropertyDescriptor, looked up by name beside the class of Me, else the plain one.
        Private Function Wrap(ByVal pd As PropertyDescriptor) As PropertyDescriptor
            Dim t As Type = Me.GetType().Assembly.GetType(Me.GetType().Namespace & ".ObjectPropertyDescriptor")
            Dim wrapper As GlobalizedBaseObjectPropertyDescriptor
            If t Is Nothing Then
                wrapper = New GlobalizedBaseObjectPropertyDescriptor()
            Else
                wrapper = Activator.CreateInstance(t)
            End If
            wrapper.m_object = m_object
            wrapper.basePropertyDescriptor = pd
            Return wrapper
        End Function

        Public Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Dim list As New PropertyDescriptorCollection(Nothing)
            For Each pd As PropertyDescriptor In TypeDescriptor.GetProperties(Me, attributes, True)
                list.Add(Wrap(pd))
            Next
            If m_object IsNot Nothing Then
                For Each pd As PropertyDescriptor In TypeDescriptor.GetProperties(m_object, attributes)
                    list.Add(Wrap(pd))
                Next
            End If
            Return list
        End Function

        Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Return GetProperties(Nothing)
        End Function

        Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
            Return Me
        End Function

        Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
            Return TypeDescriptor.GetAttributes(Me, True)
        End Function

        Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
            Return TypeDescriptor.GetClassName(Me, True)
        End Function

        Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
            Return TypeDescriptor.GetComponentName(Me, True)
        End Function

        Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
            Return TypeDescriptor.GetConverter(Me, True)
        End Function

        Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
            Return TypeDescriptor.GetDefaultEvent(Me, True)
        End Function

        Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
            Return Nothing
        End Function

        Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
            Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
        End Function

        Public Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, attributes, True)
        End Function

        Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, True)
        End Function
    End Class
End Namespace
