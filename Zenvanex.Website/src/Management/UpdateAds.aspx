<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.UpdateAds" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>修改广告</title>
</head>
<body>
    <form id="form1" runat="server">
        <h3>修改广告</h3>
        <table>
            <tr><td>名称</td><td><asp:TextBox ID="txtAdsName" runat="server" /></td></tr>
            <tr><td>路径</td><td><asp:TextBox ID="txtAdsPath" runat="server" /></td></tr>
            <tr><td>类型</td><td><asp:DropDownList ID="ddlType" runat="server" /></td></tr>
            <tr><td>播放时长(秒)</td><td><asp:TextBox ID="txtShowTime" runat="server" Text="5" /></td></tr>
            <tr><td>开始时间</td><td><asp:TextBox ID="txtStartTime" runat="server" /></td></tr>
            <tr><td>结束时间</td><td><asp:TextBox ID="txtEndTime" runat="server" /></td></tr>
        </table>
        <p>
            <asp:ImageButton ID="ImageButton1" runat="server" AlternateText="提交" ImageUrl="~/Skins/default/images/nothing.jpg" />
            <asp:HyperLink ID="HyperLink2" runat="server" NavigateUrl="MediaAdsList.aspx">返回</asp:HyperLink>
        </p>
    </form>
</body>
</html>
