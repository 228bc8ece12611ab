' Adapts a base property object for COM clients and a Windows Forms PropertyGrid. It exposes the
' base's values through overriding or shadowing members whose attributes decide what the grid
' shows. Padding and child alignment stay editable under a localized category. Size is shown
' read-only, and behavior members are hidden. SetObject and Init hand the wrapped object, kernel
' and grid to the base class.
Imports System.Runtime.InteropServices
Imports LMWebCreatorKernelRes10
Imports System.Windows.Forms

''' <summary>
''' The three GUIDs repeat ClassId, InterfaceId and EventsId below, and both copies must stay
''' identical.
''' </summary>
<ComClass("45F6580D-4335-41BF-AA5F-381765C5D28E", "9AC27B0C-ABD4-4FEA-9388-207E7090862A", "D4889509-3810-41E3-8F7D-2609F71CE0D6")> _
Public Class NETComClass
    Inherits ClassBasePropertiesObject

    Public m_ResMan As Resources.ResourceManager

    Public Sub New()
        ' Strings are looked up under the "LMWebCreatorPageRes10.strings" base name in this
        ' class's own assembly, so the resource file must be embedded there.
        m_ResMan = New Resources.ResourceManager("LMWebCreatorPageRes10.strings", Me.GetType().Assembly)
    End Sub


    ' These GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "45F6580D-4335-41BF-AA5F-381765C5D28E"
    Public Const InterfaceId As String = "9AC27B0C-ABD4-4FEA-9388-207E7090862A"
    Public Const EventsId As String = "D4889509-3810-41E3-8F7D-2609F71CE0D6"


    ''' <summary>
    ''' The result is always True, whatever SetObjectBase does; only an exception from the base call
    ''' signals failure to the caller.
    ''' </summary>
    Public Function SetObject(ByRef obj As Object) As Boolean
        SetObjectBase(obj)
        Return True
    End Function

    ''' <summary>
    ''' This only forwards to the base, so any setup this class needs beyond the base belongs here.
    ''' </summary>
    Public Overrides Sub Init(_kernel As Object, _propertygrid As PropertyGrid)
        MyBase.Init(_kernel, _propertygrid)
    End Sub

    ''' <summary>
    ''' Browsable(False) keeps RollOver out of the grid, and with no setter it is read-only through
    ''' this type.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public ReadOnly Property RollOver() As String
        Get
            Return MyBase.RollOver
        End Get
    End Property

    #Region "Margin"
    #End Region

    #Region "Padding"
    ''' <summary>
    ''' Each padding member forwards get and set unchanged to the base, so range checks, if any,
    ''' happen there. Browsable(True) with the category attribute places them in the grid beside
    ''' IsChildsAlign.
    ''' </summary>
    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT"), System.ComponentModel.Browsable(True)> Public Overrides Property Padding() As Integer
        Get
            Return MyBase.Padding
        End Get
        Set(value As Integer)
            MyBase.Padding = value
        End Set
    End Property
    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT"), System.ComponentModel.Browsable(True)> Public Overrides Property Padding_Left() As Integer
        Get
            Return MyBase.Padding_Left
        End Get
        Set(value As Integer)
            MyBase.Padding_Left = value
        End Set
    End Property
    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT"), System.ComponentModel.Browsable(True)> Public Overrides Property Padding_Top() As Integer
        Get
            Return MyBase.Padding_Top
        End Get
        Set(value As Integer)
            MyBase.Padding_Top = value
        End Set
    End Property
    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT"), System.ComponentModel.Browsable(True)> Public Overrides Property Padding_Right() As Integer
        Get
            Return MyBase.Padding_Right
        End Get
        Set(value As Integer)
            MyBase.Padding_Right = value
        End Set
    End Property
    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT"), System.ComponentModel.Browsable(True)> Public Overrides Property Padding_Bottom() As Integer
        Get
            Return MyBase.Padding_Bottom
        End Get
        Set(value As Integer)
            MyBase.Padding_Bottom = value
        End Set
    End Property
    #End Region

    #Region "Size"
    ''' <summary>
    ''' Shadows with ReadOnly removes the setter for callers typed as this class, so the grid shows
    ''' Width as read-only. Code holding a base-typed reference still reaches the base property.
    ''' </summary>
    <GlobalizedCategoryAttribute("CAT_DIMENSIONS")> Public Shadows ReadOnly Property Width() As String
        Get
            Return MyBase.Width
        End Get
    End Property
    <GlobalizedCategoryAttribute("CAT_DIMENSIONS")> Public Shadows ReadOnly Property Height() As String
        Get
            Return MyBase.Height
        End Get
    End Property
    #End Region

    #Region "Child Alignment"
    ''' <summary>
    ''' The alignment is a String, passed to and from the base without conversion.
    ''' </summary>
    <GlobalizedCategoryAttribute("CAT_CHILDREN_ALIGNMENT"), System.ComponentModel.Browsable(True)> Public Overrides Property IsChildsAlign() As String
        Get
            Return MyBase.IsChildsAlign
        End Get
        Set(value As String)
            MyBase.IsChildsAlign = value
        End Set
    End Property
    #End Region

    #Region "Behavior"

    ''' <summary>
    ''' These Shadows ReadOnly members hide base behavior properties from the grid and drop their
    ''' setters when accessed through this type.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public Shadows ReadOnly Property Name() As String
        Get
            Return MyBase.Name
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public Shadows ReadOnly Property Clear() As String
        Get
            Return MyBase.Clear
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public Shadows ReadOnly Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public Shadows ReadOnly Property PublishOnInternet() As Boolean
        Get
            Return MyBase.PublishOnInternet
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public Shadows ReadOnly Property Delai_App() As String
        Get
            Return MyBase.Delai_App
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Public Shadows ReadOnly Property Delai_DisApp() As String
        Get
            Return MyBase.Delai_DisApp
        End Get
    End Property

    ''' <summary>
    ''' The empty setter discards any assigned value, so Effect read through this type always
    ''' returns the base's current value.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public Shadows Property Effect() As String
        Get
            Return MyBase.Effect
        End Get
        Set(value As String)

        End Set
    End Property
    #End Region

    ''' <summary>
    ''' Like RollOver, ToolTip is hidden from the grid and has no setter here.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public ReadOnly Property ToolTip() As String
        Get
            Return MyBase.ToolTip
        End Get
    End Property

End Class
