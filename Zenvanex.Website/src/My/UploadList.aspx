<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/User.Master" Inherits="Zenvanex.Website.UploadList" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>上传</h3>
    <ul>
        <li><a href="Upload2.aspx">上传视频</a></li>
        <li><a href="Upload2.aspx?isHd=true">上传高清视频</a></li>
        <li><a href="Upload2.aspx?t=a">上传音频</a></li>
    </ul>
</asp:Content>
