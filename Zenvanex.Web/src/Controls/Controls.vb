Imports System
Imports System.ComponentModel
Imports System.Web.UI.WebControls

Imports System.Web.UI
Imports System.Web.Util


Namespace Controls


    ''' <summary>
    ''' Abstract WebControl base whose Page is retyped to Zenvanex.Web.Page. Because the member is
    ''' shadowed, the typed version is used only when the control is referenced as this type or a
    ''' subclass.
    ''' </summary>
    Public MustInherit Class ControlBase

        Inherits WebControl

        ''' <summary>
        ''' 重写
        ''' </summary>
        ''' <remarks>修改page属性为Zenvanex.Web.Page</remarks>
        <Browsable(False)> _
        Public Shadows Property Page() As Zenvanex.Web.Page
            Get
                ' DirectCast throws if the hosting page is not a Zenvanex.Web.Page; before the
                ' control has a page it returns Nothing.
                Return DirectCast(MyBase.Page, Zenvanex.Web.Page)
            End Get
            Set(ByVal value As Zenvanex.Web.Page)
                MyBase.Page = value
            End Set
        End Property

        ''' <summary>
        ''' 重写
        ''' </summary>
        ''' <remarks>修改IdSeparator属性为不可见</remarks>
        <EditorBrowsable(EditorBrowsableState.Always), Browsable(False)> _
        Protected Shadows ReadOnly Property IdSeparator() As Char
            Get
                ' Returns the inherited separator unchanged; only its visibility and designer
                ' attributes differ.
                Return MyBase.IdSeparator
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Adds nothing to ControlBase.
    ''' </summary>
    Public MustInherit Class WebControlBase
        Inherits ControlBase
    End Class

    ''' <summary>
    ''' Repeats ControlBase's two shadows on CompositeControl, which cannot also derive from
    ''' ControlBase.
    ''' </summary>
    Public MustInherit Class CompositeControlBase
        Inherits CompositeControl
        ''' <summary>
        ''' 重写
        ''' </summary>
        ''' <remarks>修改page属性为Zenvanex.Web.Page</remarks>
        <Browsable(False)> _
        Public Shadows Property Page() As Zenvanex.Web.Page
            Get
                ' Same cast as ControlBase.Page, throwing for any other page type.
                Return DirectCast(MyBase.Page, Zenvanex.Web.Page)
            End Get
            Set(ByVal value As Zenvanex.Web.Page)
                MyBase.Page = value
            End Set
        End Property

        ''' <summary>
        ''' 重写
        ''' </summary>
        ''' <remarks>修改IdSeparator属性为不可见</remarks>
        <EditorBrowsable(EditorBrowsableState.Always), Browsable(False)> _
        Protected Shadows ReadOnly Property IdSeparator() As Char
            Get
                Return MyBase.IdSeparator
            End Get
        End Property
    End Class

End Namespace
