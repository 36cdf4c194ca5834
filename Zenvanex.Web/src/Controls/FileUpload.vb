Imports System.Web.UI

Namespace Controls

    ''' <summary>
    ''' 上传到文件服务器的文件选择控件
    ''' </summary>
    ''' <remarks>
    ''' 客户端: Zenvanex.Web.Controls.FileUploads.Item(ClientID).Submit() 把文件提交到
    ''' ServerUrl &amp; "Upload.axd?returnurl=" &amp; ReturnUrl，文件服务器保存后转到 ReturnUrl?files=a.ext,b.ext。
    ''' </remarks>
    <ToolboxData("<{0}:FileUpload runat=server></{0}:FileUpload>")> _
    Public Class FileUpload
        Inherits WebControlBase

        ''' <summary>
        ''' 文件服务器地址
        ''' </summary>
        Public Property ServerUrl() As String
            Get
                ' Nothing until assigned; OnPreRender writes it into the startup script as is.
                Return CStr(ViewState("ServerUrl"))
            End Get
            Set(ByVal value As String)
                ViewState("ServerUrl") = value
            End Set
        End Property

        ''' <summary>
        ''' 上传完成后返回的地址
        ''' </summary>
        Public Property ReturnUrl() As String
            Get
                Return CStr(ViewState("ReturnUrl"))
            End Get
            Set(ByVal value As String)
                ViewState("ReturnUrl") = value
            End Set
        End Property

        ''' <summary>
        ''' 是否可以选择多个文件
        ''' </summary>
        Public Property Multiline() As Boolean
            Get
                ' ViewState yields Nothing for an unset key, so the default is False.
                Return CBool(If(ViewState("Multiline"), False))
            End Get
            Set(ByVal value As Boolean)
                ViewState("Multiline") = value
            End Set
        End Property

        Protected Overrides ReadOnly Property TagKey() As HtmlTextWriterTag
            Get
                ' The outer element is a div holding the file input and its hidden iframe.
                Return HtmlTextWriterTag.Div
            End Get
        End Property

        Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
            MyBase.OnPreRender(e)
            ' Keyed by ClientID, so each FileUpload on a page registers its own script. The ID,
            ' ServerUrl and ReturnUrl go into single-quoted script literals without escaping, so
            ' none of them may contain a single quote or backslash.
            Me.Page.ClientScript.RegisterStartupScript(Me.GetType(), Me.ClientID, _
                "Zenvanex.Web.Controls.FileUploads.Add('" & Me.ClientID & "','" & Me.ServerUrl & "','" & Me.ReturnUrl & "');", True)
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "file")
            writer.AddAttribute(HtmlTextWriterAttribute.Name, "file")
            ' With Multiline the input gets the multiple attribute; every control names its input
            ' file.
            If Me.Multiline Then writer.AddAttribute("multiple", "multiple")
            writer.RenderBeginTag(HtmlTextWriterTag.Input)
            writer.RenderEndTag()
            ' The frame name comes from ClientID, e.g. a control with ClientID up1 gets up1_frame,
            ' so two controls never share a frame.
            writer.AddAttribute(HtmlTextWriterAttribute.Name, Me.ClientID & "_frame")
            writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none")
            writer.RenderBeginTag(HtmlTextWriterTag.Iframe)
            writer.RenderEndTag()
        End Sub

    End Class

End Namespace
