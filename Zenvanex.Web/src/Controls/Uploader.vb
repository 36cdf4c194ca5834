Imports System.Web
Imports System.Web.UI
Namespace Controls
''' <summary>
''' Renders a fixed-width div holding a per-user image browser. It has a header with the user name
''' and a type select, an iframe upload form, a list of the files in the user's images folder with
''' select and delete links, a hover preview box and submit/cancel buttons. CreateChildControls
''' builds the static tree, OnLoad handles deletes and rebuilds the file list, and OnPreRender wires
''' the iframe source, the button scripts and the shared __show function.
''' </summary>
<ToolboxData("<{0}:Uploader runat=server></{0}:Uploader>")> _
Public Class Uploader
    Inherits CompositeControlBase

    Private WithEvents Header As WebControl
    Private WithEvents UserSpan As WebControl
    Private WithEvents Type As WebControl
    Private WithEvents Images As WebControl
    Private WithEvents ShowDiv As WebControl
    Protected WithEvents UpDiv As WebControl
    Protected WithEvents ListDiv As WebControl
    Protected WithEvents ButtonDiv As WebControl
    Protected WithEvents Up As WebControl
    Protected WithEvents List As WebControl
    Protected WithEvents Submit As WebControl
    Protected WithEvents Cancel As WebControl
    ''' <summary>
    ''' The value is kept in ViewState so it survives postbacks. A null or empty value falls back to
    ''' navigating to the site root. OnPreRender assigns it as the Cancel button's onclick.
    ''' </summary>
    Public Property CancelScript As String
        Get
            Dim o As String = CStr(ViewState("CancelScript"))
            If ZenvaNex.String.IsNullOrEmpty(o) Then
                o = "window.location.href='/'"
            End If
            Return o
        End Get
        Set(value As String)
            ViewState("CancelScript") = value
        End Set
    End Property
    ''' <summary>
    ''' Used as a String.Format pattern in OnLoad, where {0} receives the file's root-relative URL.
    ''' Literal braces in the script must be doubled or String.Format throws. The empty default
    ''' yields an empty onclick.
    ''' </summary>
    Public Property SelectItemScript As String
        Get
            Dim o As String = CStr(ViewState("SelectItemScript"))
            If ZenvaNex.String.IsNullOrEmpty(o) Then
                o = ""
            End If
            Return o
        End Get
        Set(value As String)
            ViewState("SelectItemScript") = value
        End Set
    End Property
    ''' <summary>
    ''' Used as a String.Format pattern for each delete link's NavigateUrl, where {0} receives
    ''' "updel" plus the file URL. OnLoad deletes only when the postback event argument starts with
    ''' "updel", so this script has to produce such a postback.
    ''' </summary>
    Public Property DeleteItemScript As String
        Get
            Dim o As String = CStr(ViewState("DeleteItemScript"))
            If ZenvaNex.String.IsNullOrEmpty(o) Then
                o = ""
            End If
            Return o
        End Get
        Set(value As String)
            ViewState("DeleteItemScript") = value
        End Set
    End Property
    ''' <summary>
    ''' EnsureChildControls runs first because the child controls are created lazily, and Header is
    ''' Nothing until CreateChildControls has run; the three Css properties below follow the same
    ''' rule.
    ''' </summary>
    Public Property HeaderCss As String
        Get
            EnsureChildControls()
            Return Header.CssClass
        End Get
        Set(value As String)
            EnsureChildControls()
            Header.CssClass = value
        End Set
    End Property
    Public Property UpFrameCss As String
        Get
            EnsureChildControls()
            Return UpDiv.CssClass
        End Get
        Set(value As String)
            EnsureChildControls()
            UpDiv.CssClass = value
        End Set
    End Property
    Public Property ListCss As String
        Get
            EnsureChildControls()
            Return ListDiv.CssClass
        End Get
        Set(value As String)
            EnsureChildControls()
            ListDiv.CssClass = value
        End Set
    End Property
    Public Property ButtonCss As String
        Get
            EnsureChildControls()
            Return ButtonDiv.CssClass
        End Get
        Set(value As String)
            EnsureChildControls()
            ButtonDiv.CssClass = value
        End Set
    End Property
    ''' <summary>
    ''' The 500px width is added before the base call so it lands on the outer div's start tag.
    ''' </summary>
    Public Overrides Sub RenderBeginTag(ByVal writer As System.Web.UI.HtmlTextWriter)
        writer.AddStyleAttribute("width", "500px")
        MyBase.RenderBeginTag(writer)
    End Sub
    ''' <summary>
    ''' Controls.Clear keeps repeated calls from duplicating children. Header is added first and the
    ''' four frame divs last, which fixes the render order: header, upload frame, list, preview,
    ''' buttons. The __show script relies on the ul being ListDiv's only child.
    ''' </summary>
    Protected Overrides Sub CreateChildControls()
        Me.Controls.Clear()
        Header = New WebControl
        Header.Tag = HtmlTextWriterTag.Div
        Header.Style.Add("float", "left")
        Header.Style.Add("width", "100%")
        Header.Style.Add("padding", "2px 0px")
        Me.Controls.Add(Header)

        UserSpan = New WebControl
        UserSpan.Tag = HtmlTextWriterTag.Span
        ' The name comes from the current request's identity, so an anonymous request shows an
        ' empty name.
        UserSpan.Text = System.Web.HttpContext.Current.User.Identity.Name & " - 资源管理器"
        UserSpan.Style.Add("float", "left")
        UserSpan.Style.Add("margin-left", "6px")
        UserSpan.Style.Add("font-size", "14px")
        UserSpan.Style.Add("font-weight", "bold")
        Header.Controls.Add(UserSpan)

        ' The select offers only "images", preselected, which matches the hard-coded images folder
        ' in OnLoad and t=images in OnPreRender.
        Type = New WebControl
        Type.Tag = HtmlTextWriterTag.Select
        Type.ID = "Type"
        Type.Style.Add("float", "right")
        Type.Style.Add("margin-right", "6px")
        Header.Controls.Add(Type)
        Images = New WebControl
        Images.Tag = HtmlTextWriterTag.Option
        Images.Text = "图片"
        Images.Attributes.Add("value", "images")
        Images.Attributes.Add("selected", "selected")
        Type.Controls.Add(Images)

        UpDiv = New WebControl
        UpDiv.Tag = HtmlTextWriterTag.Div
        UpDiv.Style.Add("float", "left")
        UpDiv.Style.Add("width", "100%")
        UpDiv.Style.Add("margin-top", "12px")


        ' The fixed ID gives ListDiv a stable ClientID, which the __show script looks up;
        ' ShowDiv's "Show" ID serves the same purpose.
        ListDiv = New WebControl
        ListDiv.Tag = HtmlTextWriterTag.Div
        ListDiv.Style.Add("float", "left")
        ListDiv.Style.Add("width", "250px")
        ' Together with the next line, this allows vertical scrolling only.
        ListDiv.Style.Add("overflow", "scroll")
        ListDiv.Style.Add("overflow-x", "hidden")
        ListDiv.Style.Add("margin-top", "12px")
        ListDiv.ID = "List"

        ShowDiv = New WebControl
        ShowDiv.Tag = HtmlTextWriterTag.Div
        ShowDiv.Style.Add("float", "left")
        ShowDiv.Style.Add("width", "230px")
        ShowDiv.Style.Add("height", "180px")
        ShowDiv.Style.Add("padding", "10px")
        ShowDiv.Style.Add("margin-top", "12px")
        ShowDiv.ID = "Show"

        ButtonDiv = New WebControl
        ButtonDiv.Tag = HtmlTextWriterTag.Div
        ButtonDiv.Style.Add("float", "left")
        ButtonDiv.Style.Add("width", "100%")


        ' The iframe gets its src in OnPreRender, with a fresh uploadId on each render.
        Up = New WebControl
        Up.Tag = HtmlTextWriterTag.Iframe
        Up.Attributes.Add("scrolling", "no")
        Up.Attributes.Add("frameborder", "0")
        Up.Style.Add("float", "none")
        Up.Style.Add("height", "25px")
        Up.Style.Add("width", "100%")
        Up.ID = "Frame"
        UpDiv.Controls.Add(Up)

        List = New WebControl
        List.Tag = HtmlTextWriterTag.Ul
        List.Style.Add("float", "left")
        List.Style.Add("width", "100%")
        List.Style.Add("height", "200px")
        ' ViewState is off because OnLoad clears and rebuilds the list items on every request.
        List.EnableViewState = False
        ListDiv.Controls.Add(List)

        Submit = New WebControl
        Submit.Tag = HtmlTextWriterTag.Input
        Submit.Type = WebControlType.Submit
        Submit.Style.Add("margin", "12px 6px 0px 6px")
        Submit.Text = "上传"
        ButtonDiv.Controls.Add(Submit)

        Cancel = New WebControl
        Cancel.Tag = HtmlTextWriterTag.Input
        Cancel.Type = WebControlType.Button
        Cancel.Style.Add("margin", "12px 6px 0px 6px")
        Cancel.Text = "取消"
        ButtonDiv.Controls.Add(Cancel)

        MyBase.Controls.Add(UpDiv)
        MyBase.Controls.Add(ListDiv)
        MyBase.Controls.Add(ShowDiv)
        MyBase.Controls.Add(ButtonDiv)

    End Sub

    ''' <summary>
    ''' The delete runs before the list is built, so a deleted file is already gone from the list in
    ''' the same response.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As System.EventArgs)
        MyBase.OnLoad(e)
        If Page.IsPostBack AndAlso Page.PostEventArgument.StartsWith("updel") Then
            ' Strips the prefix, e.g. "updel/Uploads/u1/images/a.png" becomes
            ' "/Uploads/u1/images/a.png".
            Dim file As String = Page.PostEventArgument.Substring("updel".Length)
            Try
                ' The path is normalised to end in exactly one separator, so the prefix test on
                ' the next lines cannot match a sibling folder. For example, ...\images2\a.png
                ' does not start with ...\images\.
                Dim baseDir As String = IO.Path.GetFullPath(Page.Server.MapPath("/Uploads/" & HttpContext.Current.User.Identity.Name & "/images/")).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
                ' GetFullPath resolves any ".." segments before the prefix comparison, so only
                ' files that truly sit under the user's images folder are deleted. Any exception
                ' is caught and ignored, and the list is built anyway.
                Dim target As String = IO.Path.GetFullPath(Page.Server.MapPath(file))
                If target.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then
                    IO.File.Delete(target)
                End If
            Catch ex As Exception

            End Try
        End If

        EnsureChildControls()
        List.Controls.Clear()

        ' Directory.GetFiles throws when the folder does not exist, and this empty default then
        ' gives an empty list.
        Dim files As String() = New String() {}
        Try
            files = IO.Directory.GetFiles(Page.Server.MapPath("~/Uploads/" & HttpContext.Current.User.Identity.Name & "/images/"))
        Catch ex As Exception
        End Try

        For Each f As String In files
            Dim Line As New WebControl
            Line.Tag = HtmlTextWriterTag.Li
            Line.Style.Add("float", "left")
            Line.Style.Add("width", "100%")
            Line.Style.Add("height", "20px")

            Dim Name As New WebControl
            Name.Tag = HtmlTextWriterTag.A
            Name.Text = IO.Path.GetFileName(f)
            ' The URL is root-relative and built from the user name and file name. It feeds both
            ' the select script and the delete argument.
            Dim src As String = "/Uploads/" & HttpContext.Current.User.Identity.Name & "/images/" & Name.Text
            Name.NavigateUrl = "javascript:void(0)"
            Name.Attributes.Add("onclick", String.Format(SelectItemScript, src))
            ' __show is the function registered in OnPreRender. It highlights the row and previews
            ' the image.
            Name.Attributes.Add("onmouseenter", "__show(this,'" & src & "')")
            Name.Style.Add("float", "left")
            Name.Style.Add("height", "100%")
            Name.Style.Add("text-align", "left")
            Name.Style.Add("text-decoration", "none")
            Name.Style.Add("margin-left", "6px")
            Line.Controls.Add(Name)

            Dim Delete As New WebControl
            Delete.Tag = HtmlTextWriterTag.A
            Delete.Text = "删除"
            Delete.Style.Add("float", "left")
            Delete.Style.Add("color", "red")
            Delete.Style.Add("margin-left", "6px")
            Delete.NavigateUrl = String.Format(DeleteItemScript, "updel" & src)
            Line.Controls.Add(Delete)

            List.Controls.Add(Line)
        Next

    End Sub
    ''' <summary>
    ''' A new GUID without dashes is generated on every render, so each page view gives the iframe
    ''' its own uploadId. UploaderList.axd passes it on to Uploader.axd.
    ''' </summary>
    Protected Overrides Sub OnPreRender(e As System.EventArgs)
        EnsureChildControls()

        Dim guidstr As String = Guid.NewGuid.ToString.Replace("-", "")
        Up.Attributes.Add("src", "/UploaderList.axd?uploadId=" & guidstr & "&t=images&w=100%")
        ' Submits the framed document's uploadForm instead of the page, and "return false" cancels
        ' the page submit. This needs the iframe's document to expose uploadForm.
        Submit.Attributes.Add("onclick", "Zenvanex.$('" & Up.ClientID & "').contentWindow.uploadForm.submit();return false;")
        Cancel.Attributes.Add("onclick", CancelScript)
        MyBase.OnPreRender(e)

        Dim sb As New System.Text.StringBuilder
        ' On hover, __show resets every row to black text on white, marks the hovered row blue
        ' with white text, and loads the image into ShowDiv at 230x180, matching that div's size.
        sb.AppendLine("function __show(el,src){")
        sb.AppendLine("var es=Zenvanex.$('" & ListDiv.ClientID & "').children[0].children;")
        sb.AppendLine("for(var i=0;i<es.length;i++){")
        sb.AppendLine("es[i].children[0].style.color='black';")
        sb.AppendLine("es[i].style.backgroundColor='white';")
        sb.AppendLine("}")
        sb.AppendLine("el.parentNode.style.backgroundColor='blue';")
        sb.AppendLine("el.style.color='white';")
        sb.AppendLine("var s=Zenvanex.$('" & ShowDiv.ClientID & "');")
        sb.AppendLine("s.innerHTML='<img src=""' + src + '"" style=""margin:0px;width:230px;height:180px;float:left;border:0px;padding:0px;display:inline;"" />';")
        sb.AppendLine("}")
        ' The registration key is fixed per type, so the function is emitted once per page.
        Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "__show", sb.ToString, True)
    End Sub
    ''' <summary>
    ''' Makes the outer element a div, which carries the width from RenderBeginTag.
    ''' </summary>
    Protected Overrides ReadOnly Property TagKey As System.Web.UI.HtmlTextWriterTag
        Get
            Return System.Web.UI.HtmlTextWriterTag.Div
        End Get
    End Property
End Class
End Namespace
