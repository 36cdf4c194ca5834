Imports Microsoft.VisualBasic
Imports System
Imports System.Text
Imports System.Web
Imports System.Web.UI

''' <summary>
''' Base for pages that return a generated string instead of markup; a subclass supplies
''' GetResponseString, and the Load handler writes that string to the response.
''' </summary>
Public MustInherit Class AjaxPage
    Inherits System.Web.UI.Page

    ' Methods
    Protected MustOverride Function GetResponseString() As String

    ' Page_Load is wired by Handles: a handler page made without markup (WebHandler) must not wire it again by name.
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Response.Write(Me.GetResponseString)
    End Sub

    ''' <summary>
    ''' Appends one "name":value pair of a JSON object, with a leading comma unless isFirst is set;
    ''' e.g. name "id", value 5 and isFirst True give "id":5.
    ''' </summary>
    Public Sub Append(ByRef str As StringBuilder, ByVal name As String, ByVal val As Object, Optional ByVal isFirst As Boolean = False)
        If Not (isFirst) Then
            str.Append(",")
        End If
        str.Append(("""" & name & """:"))
        If TypeOf (val) Is Integer Then
            str.Append(val).Append("")
        Else
            ' Any non-Integer value, Long and Boolean included, is quoted. Backslashes are escaped
            ' before quotes so the escapes added for quotes are not doubled, and Nothing becomes
            ' "".
            str.Append("""").Append(Convert.ToString(val).Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n")).Append("""")
        End If
    End Sub

    Private Sub Page_PreInit(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreInit

    End Sub

End Class
