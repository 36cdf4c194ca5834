<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/User.Master" Inherits="Zenvanex.Website.MyAlbumAdd" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>添加专辑</h3>
    <asp:ScriptManager ID="ScriptManager1" runat="server" />
    <table>
        <tr><td><asp:Label ID="lblHD" runat="server" Text="高清专辑" /></td><td><asp:CheckBox ID="chkIsHD" runat="server" AutoPostBack="true" /></td></tr>
        <tr><td>名称</td><td><input type="text" id="txtAlbName" runat="server" /></td></tr>
        <tr><td>频道</td><td><select id="rpdChan" runat="server"></select></td></tr>
        <tr><td>图片</td><td><input type="text" id="txtImgUrl" runat="server" />
            <a href="javascript:void(0)" onclick="Zenvanex.FullScreen('page-uploader')">选择图片</a></td></tr>
        <tr><td>标签</td><td><input type="text" id="txtTag" runat="server" /></td></tr>
        <tr><td><asp:Label ID="Label1" runat="server" />介绍</td><td><textarea id="txtDetail" runat="server"></textarea></td></tr>
    </table>
    <asp:ImageButton ID="imgbtUpdate" runat="server" AlternateText="保存" />
    <a href="MyAlbum.aspx">返回</a>
    <div id="page-uploader" style="display:none">
        <asp:UpdatePanel ID="UploaderPanel" runat="server">
            <ContentTemplate>
                <zv:Uploader ID="Uploader" runat="server" />
            </ContentTemplate>
        </asp:UpdatePanel>
    </div>
</asp:Content>
