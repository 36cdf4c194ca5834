' stubs/Ajax: a small replacement of Ajax.NET (assembly Ajax, namespace Ajax), which no registry serves.
' Utility.RegisterTypeForAjax(Type) adds the client scripts of a type; <AjaxMethod()> marks the Public
' Functions a page offers; PageHandlerFactory (ajax/*.ashx) writes the common script and each type's proxy
' (Class.Method(args..., callback), the callback reading res.value) and runs a method by name with the
' posted arguments, answering {"value":...,"error":...} as JSON.
Imports System.Web.Script.Serialization

<AttributeUsage(AttributeTargets.Method)>
Public Class AjaxMethodAttribute
    Inherits Attribute
End Class

Public Class Utility
    Public Shared Sub RegisterTypeForAjax(ByVal type As Type)
        Dim page As Page = TryCast(HttpContext.Current.Handler, Page)
        If page Is Nothing Then Return
        page.ClientScript.RegisterClientScriptInclude(GetType(Utility), "ajax", VirtualPathUtility.ToAbsolute("~/ajax/common.ashx"))
        page.ClientScript.RegisterClientScriptInclude(type, type.FullName, VirtualPathUtility.ToAbsolute("~/ajax/" & type.FullName & "," & type.Assembly.GetName().Name & ".ashx"))
    End Sub
End Class

Public Class PageHandlerFactory
    Implements IHttpHandlerFactory, IHttpHandler

    Private Const Common As String = "function ajax_invoke(url, method, a) {" & vbLf &
        " var args = Array.prototype.slice.call(a), cb = null;" & vbLf &
        " if (args.length && typeof args[args.length - 1] == 'function') cb = args.pop();" & vbLf &
        " var x = new XMLHttpRequest();" & vbLf &
        " x.open('POST', url, cb != null);" & vbLf &
        " x.setRequestHeader('Content-Type', 'application/x-www-form-urlencoded');" & vbLf &
        " var done = function () { var r; try { r = JSON.parse(x.responseText); } catch (e) { r = { value: null, error: x.responseText }; } r.request = x; return r; };" & vbLf &
        " if (cb) x.onreadystatechange = function () { if (x.readyState == 4) cb(done()); };" & vbLf &
        " x.send('_method=' + encodeURIComponent(method) + '&_args=' + encodeURIComponent(JSON.stringify(args)));" & vbLf &
        " return cb ? null : done();" & vbLf & "}" & vbLf

    Public Function GetHandler(ByVal context As HttpContext, ByVal requestType As String, ByVal url As String, ByVal pathTranslated As String) As IHttpHandler Implements IHttpHandlerFactory.GetHandler
        Return Me
    End Function

    Public Sub ReleaseHandler(ByVal handler As IHttpHandler) Implements IHttpHandlerFactory.ReleaseHandler
    End Sub

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim name As String = IO.Path.GetFileNameWithoutExtension(context.Request.FilePath)
        If String.Compare(name, "common", True) = 0 Then
            context.Response.ContentType = "text/javascript"
            context.Response.Write(Common)
            Return
        End If
        Dim type As Type = System.Type.GetType(name, True, True)
        Dim method As String = context.Request.Form("_method")
        If method Is Nothing Then
            context.Response.ContentType = "text/javascript"
            context.Response.Write(Proxy(type, context.Request.FilePath))
            Return
        End If
        Dim json As New JavaScriptSerializer()
        Dim answer As New Dictionary(Of String, Object)
        Try
            answer("value") = Invoke(type, method, json.DeserializeObject(If(context.Request.Form("_args"), "[]")))
            answer("error") = Nothing
        Catch ex As Exception
            If TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing Then ex = ex.InnerException
            answer("value") = Nothing
            answer("error") = ex.Message
        End Try
        context.Response.ContentType = "application/json"
        context.Response.Write(json.Serialize(answer))
    End Sub

    Private Shared Function Methods(ByVal type As Type) As List(Of MethodInfo)
        Methods = New List(Of MethodInfo)
        For Each m As MethodInfo In type.GetMethods(BindingFlags.Public Or BindingFlags.Instance)
            If m.IsDefined(GetType(AjaxMethodAttribute), True) Then Methods.Add(m)
        Next
    End Function

    Private Shared Function Proxy(ByVal type As Type, ByVal url As String) As String
        Dim s As New Text.StringBuilder("var " & type.Name & " = {" & vbLf)
        For Each m As MethodInfo In Methods(type)
            s.AppendFormat(" {0}: function () {{ return ajax_invoke('{1}', '{0}', arguments); }},{2}", m.Name, url, vbLf)
        Next
        Return s.Append(" url: '" & url & "'" & vbLf & "};" & vbLf).ToString()
    End Function

    Private Shared Function Invoke(ByVal type As Type, ByVal name As String, ByVal args As Object()) As Object
        Dim m As MethodInfo = Methods(type).Find(Function(x) x.Name = name)
        If m Is Nothing Then Throw New MissingMethodException(type.FullName, name)
        Dim ps As ParameterInfo() = m.GetParameters()
        Dim values(ps.Length - 1) As Object
        For i As Integer = 0 To ps.Length - 1
            If i >= args.Length Then
                values(i) = If(ps(i).IsOptional, ps(i).DefaultValue, Nothing)
            ElseIf ps(i).ParameterType.IsArray Then
                Dim items As Object() = If(TryCast(args(i), Object()), New Object() {args(i)})
                Dim a As Array = Array.CreateInstance(ps(i).ParameterType.GetElementType(), items.Length)
                For j As Integer = 0 To items.Length - 1
                    a.SetValue(Convert.ChangeType(items(j), ps(i).ParameterType.GetElementType()), j)
                Next
                values(i) = a
            ElseIf args(i) IsNot Nothing Then
                values(i) = Convert.ChangeType(args(i), ps(i).ParameterType)
            End If
        Next
        Return m.Invoke(Activator.CreateInstance(type), values)
    End Function
End Class
