<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/User.Master" Inherits="Zenvanex.Website.MyVideoUpdate" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>修改视频</h3>
    <table>
        <tr><td>名称</td><td><input type="text" id="videoName" runat="server" /></td></tr>
        <tr><td>频道</td><td><select id="channalid" runat="server"></select></td></tr>
        <tr><td>专辑</td><td><select id="albumid" runat="server"></select></td></tr>
        <tr><td>选项</td><td>
            <input type="checkbox" id="ifUpload" runat="server" />允许下载
            <input type="checkbox" id="ifBest" runat="server" />推荐
            <input type="checkbox" id="ifTop" runat="server" />置顶</td></tr>
        <tr><td>标签</td><td><input type="text" id="videoTag" runat="server" /></td></tr>
        <tr><td>介绍</td><td><textarea id="videoDetail" runat="server"></textarea></td></tr>
    </table>
    <asp:ImageButton ID="imgbtUpdate" runat="server" AlternateText="保存" />
    <a href="MyUserVideos.aspx">返回</a>
</asp:Content>
