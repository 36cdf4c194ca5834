<%@ Page Language="VB" %>
<%-- The message page that the logouts redirect to: shows msg, then goes to returnurl after v seconds. --%>
<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <meta http-equiv="refresh" content="<%= Val(Request.QueryString("v")) %>;url=<%= HttpUtility.HtmlAttributeEncode(Request.QueryString("returnurl")) %>" />
    <title>提示</title>
</head>
<body>
    <p><%= HttpUtility.HtmlEncode(Request.QueryString("msg")) %></p>
    <p><a href="<%= HttpUtility.HtmlAttributeEncode(Request.QueryString("returnurl")) %>">返回</a></p>
</body>
</html>
