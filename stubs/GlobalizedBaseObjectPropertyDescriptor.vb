' Stand-in for the host program's property descriptor (LMWebCreatorKernelRes10): it wraps basePropertyDescriptor, which
' belongs either to the object the grid shows or to the host object m_object, and reads and writes it on its owner.
Namespace LMWebCreatorKernelRes10
    Public Class GlobalizedBaseObjectPropertyDescriptor
        Inherits PropertyDescriptor

        Public m_object As Object
        Public basePropertyDescriptor As PropertyDescriptor

        Public Sub New()
            MyBase.New("GlobalizedBaseObjectPropertyDescriptor", Nothing)
        End Sub

        Private Function Owner(ByVal component As Object) As Object
            If basePropertyDescriptor.ComponentType.IsInstanceOfType(component) Then Return component
            Return m_object
        End Function

        Public Overrides ReadOnly Property Name As String
            Get
                Return basePropertyDescriptor.Name
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayName As String
            Get
                Return basePropertyDescriptor.DisplayName
            End Get
        End Property

        Public Overrides ReadOnly Property Attributes As AttributeCollection
            Get
                Return basePropertyDescriptor.Attributes
            End Get
        End Property

        Public Overrides ReadOnly Property Category As String
            Get
                Return basePropertyDescriptor.Category
            End Get
        End Property

        Public Overrides ReadOnly Property Converter As TypeConverter
            Get
                Return basePropertyDescriptor.Converter
            End Get
        End Property

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return basePropertyDescriptor.ComponentType
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return basePropertyDescriptor.PropertyType
            End Get
        End Property

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return basePropertyDescriptor.IsReadOnly
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return basePropertyDescriptor.GetValue(Owner(component))
        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            basePropertyDescriptor.SetValue(Owner(component), value)
        End Sub

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class
End Namespace
