Imports System.Web.UI

Namespace Controls

    ''' <summary>
    ''' 通用标记控件：Tag 指定输出的元素
    ''' </summary>
    Public Class WebControl
        Inherits System.Web.UI.WebControls.WebControl

        ''' <summary>
        ''' Defaults to Span, so a control with no Tag set renders a span.
        ''' </summary>
        Private _Tag As HtmlTextWriterTag = HtmlTextWriterTag.Span

        ''' <summary>
        ''' 输出的元素
        ''' </summary>
        Public Property Tag() As HtmlTextWriterTag
            Get
                Return Me._Tag
            End Get
            Set(ByVal value As HtmlTextWriterTag)
                Me._Tag = value
            End Set
        End Property

        ''' <summary>
        ''' 文本(input 元素为 value)
        ''' </summary>
        Public Property Text() As String

        ''' <summary>
        ''' input 元素的 type
        ''' </summary>
        Public Property Type() As WebControlType = WebControlType.text

        ''' <summary>
        ''' a 元素的 href
        ''' </summary>
        Public Property NavigateUrl() As String

        Protected Overrides ReadOnly Property TagKey() As HtmlTextWriterTag
            Get
                ' Base rendering takes the element from TagKey, so changing Tag changes the
                ' emitted element.
                Return Me._Tag
            End Get
        End Property

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            If Me._Tag = HtmlTextWriterTag.Input Then
                ' The enum member name becomes the attribute text, so the default
                ' WebControlType.text renders type="text".
                writer.AddAttribute(HtmlTextWriterAttribute.Type, Me.Type.ToString())
                ' For input, Text goes into value because RenderContents skips it for that tag.
                If Me.Text IsNot Nothing Then writer.AddAttribute(HtmlTextWriterAttribute.Value, Me.Text)
            ElseIf Me._Tag = HtmlTextWriterTag.A AndAlso Me.NavigateUrl IsNot Nothing Then
                ' href is written only for A with a non-null NavigateUrl; other tags ignore
                ' NavigateUrl.
                writer.AddAttribute(HtmlTextWriterAttribute.Href, Me.NavigateUrl)
            End If
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            If Me._Tag <> HtmlTextWriterTag.Input AndAlso Me.Text IsNot Nothing Then
                ' Encoded text comes before any child controls, which the base call renders after
                ' it.
                writer.WriteEncodedText(Me.Text)
            End If
            MyBase.RenderContents(writer)
        End Sub

    End Class

End Namespace
