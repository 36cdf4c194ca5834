<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.UpdateMediaAlbums" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>修改专辑</title>
</head>
<body>
    <form id="Form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <h3>修改专辑</h3>
        <table>
            <tr><td>编号</td><td><asp:TextBox ID="txtID" runat="server" ReadOnly="true" /></td></tr>
            <tr><td>名称</td><td><asp:TextBox ID="txtAlbName" runat="server" /></td></tr>
            <tr><td>图片</td><td><asp:TextBox ID="txtImgUrl" runat="server" />
                <a href="javascript:void(0)" onclick="Zenvanex.FullScreen('page-uploader')">选择图片</a></td></tr>
            <tr><td>频道</td><td><asp:DropDownList ID="rpdChan" runat="server" /></td></tr>
            <tr><td>标签</td><td><asp:TextBox ID="txtTag" runat="server" /></td></tr>
            <tr><td>审核</td><td>
                <asp:RadioButtonList ID="IsApproved" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
                    <asp:ListItem Value="1" Selected="True">是</asp:ListItem>
                    <asp:ListItem Value="0">否</asp:ListItem>
                </asp:RadioButtonList></td></tr>
            <tr><td>推荐</td><td>
                <asp:RadioButtonList ID="IsBest" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
                    <asp:ListItem Value="1">是</asp:ListItem>
                    <asp:ListItem Value="0" Selected="True">否</asp:ListItem>
                </asp:RadioButtonList></td></tr>
            <tr><td>用户名</td><td><asp:TextBox ID="txtUserName" runat="server" /></td></tr>
            <tr><td>介绍</td><td><asp:TextBox ID="txtDetail" runat="server" TextMode="MultiLine" /></td></tr>
        </table>
        <p>
            <asp:ImageButton ID="btnSumbit" runat="server" AlternateText="提交" ImageUrl="~/Skins/default/images/nothing.jpg" />
            <asp:ImageButton ID="imgChong" runat="server" AlternateText="重置" ImageUrl="~/Skins/default/images/nothing.jpg" OnClientClick="this.form.reset();return false;" />
            <a href="MediaAlbumsList.aspx">返回</a>
        </p>
        <div id="page-uploader" style="display:none">
            <asp:UpdatePanel ID="UploaderPanel" runat="server">
                <ContentTemplate>
                    <zv:Uploader ID="Uploader" runat="server" />
                </ContentTemplate>
            </asp:UpdatePanel>
        </div>
    </form>
</body>
</html>
