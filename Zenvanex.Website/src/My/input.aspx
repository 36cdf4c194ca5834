<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.AudioImage" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>设置封面</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <div style="display:none">
            <asp:TextBox ID="txtID" runat="server" /><asp:TextBox ID="txtType" runat="server" />
            <asp:TextBox ID="txtIsHD" runat="server" /><asp:TextBox ID="txtIndex" runat="server" />
        </div>
        封面图片: <asp:TextBox ID="ImageUrl" runat="server" />
        <a href="javascript:void(0)" onclick="Zenvanex.FullScreen('page-uploader')">选择图片</a>
        <asp:ImageButton ID="imgbt_update" runat="server" AlternateText="设置" />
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
