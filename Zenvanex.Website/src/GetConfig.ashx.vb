' Answers the config parameter with a one-element JSON array holding a single value field: a fixed
' authentication path for authentPath, or all Strings items joined by commas; any other key leaves
' the value Nothing.
Imports Zenvanex.Web.AjaxPage
Imports Zenvanex.Web.Site
Imports Zenvanex.Web.Passport
Imports System.Text
Imports Zenvanex.Web

Public Class GetConfig
    Inherits AjaxPage

    Protected Overrides Function GetResponseString() As String
        Dim _config As String = Me.Request.Params("config")
        Dim value As String = Nothing
        Select Case _config
            Case "authentPath"
                value = "/Authenticate.ashx"
            Case "Strings"
                Dim a As String = ""
                For Each item As Web.StringsItem In Web.Strings.GetInstance
                    a = a & item.Value & ","
                Next

                ' Drops the comma after the last item, so items A and B build A,B, and become A,B.
                value = a.TrimEnd(","c)
        End Select

        Dim jsonStr = New StringBuilder
        jsonStr.Append("[")
        jsonStr.Append("{")

        Append(jsonStr, "value", value, True)

        jsonStr.Append("}")
        jsonStr.Append("]")

        Return jsonStr.ToString
    End Function
End Class
