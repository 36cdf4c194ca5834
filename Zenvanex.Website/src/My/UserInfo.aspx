<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/User.Master" Inherits="Zenvanex.Website.UserInfo" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <script type="text/javascript" src="/JS/User/UserInfo.js"></script>
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <h3>个人资料</h3>
    <table>
        <tr><td>用户名</td><td><span id="lbl_username" runat="server"></span></td></tr>
        <tr><td>Email</td><td><span id="lbl_email" runat="server"></span></td></tr>
        <tr><td>注册时间</td><td><span id="lbl_date" runat="server"></span></td></tr>
        <tr><td>真实姓名</td><td><input type="text" id="uname" runat="server" /></td></tr>
        <tr><td>昵称</td><td><input type="text" id="unick" runat="server" /></td></tr>
        <tr><td>性别</td><td><select id="selectSex" runat="server"><option value="1">男</option><option value="0">女</option></select></td></tr>
        <tr><td>头像</td><td><input type="text" id="ImageUrl" runat="server" />
            <a href="javascript:void(0)" onclick="Zenvanex.FullScreen('page-uploader')">上传头像</a></td></tr>
        <tr><td>QQ</td><td><input type="text" id="uqq" runat="server" /></td></tr>
        <tr><td>电话</td><td><input type="text" id="utel" runat="server" /></td></tr>
        <tr><td>生日</td><td><input type="text" id="ubirthday" runat="server" /></td></tr>
        <tr><td>省份/城市</td><td><asp:DropDownList ID="Province" runat="server" /> <asp:DropDownList ID="City" runat="server" /></td></tr>
    </table>
    <asp:ImageButton ID="imgbt_update" runat="server" AlternateText="保存" />
    <div id="page-uploader" style="display:none">
        <asp:UpdatePanel ID="UploaderPanel" runat="server">
            <ContentTemplate>
                <zv:Uploader ID="Uploader" runat="server" />
            </ContentTemplate>
        </asp:UpdatePanel>
    </div>
</asp:Content>
