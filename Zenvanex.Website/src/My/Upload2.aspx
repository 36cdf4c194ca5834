<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/User.Master" Inherits="Zenvanex.Website.Upload2" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <h3>上传</h3>
    <table>
        <tr><td><%= TypeName %></td><td><asp:TextBox ID="txtName" runat="server" /></td></tr>
        <tr><td>频道</td><td><asp:DropDownList ID="selChannel" runat="server" /></td></tr>
        <tr><td>专辑</td><td><asp:DropDownList ID="selAlbum" runat="server" /></td></tr>
        <tr><td>选项</td><td>
            <asp:CheckBox ID="chkDownload" runat="server" Text="允许下载" />
            <asp:CheckBox ID="chkUserBest" runat="server" Text="推荐" />
            <asp:CheckBox ID="chkUserTop" runat="server" Text="置顶" /></td></tr>
        <tr><td>截图时间(秒)</td><td><asp:TextBox ID="second" runat="server" Text="3" /></td></tr>
        <tr><td>标签</td><td><asp:TextBox ID="txtTag" runat="server" /></td></tr>
        <tr><td>介绍</td><td><asp:TextBox ID="txtDetail" runat="server" TextMode="MultiLine" /></td></tr>
        <tr><td>文件</td><td><zv:FileUpload ID="FileUpload" runat="server" /></td></tr>
    </table>
    <p><%= FormatText %></p>
    <asp:ImageButton ID="ImageButton1" runat="server" AlternateText="上传" />
</asp:Content>
