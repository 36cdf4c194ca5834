<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.ImageList" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>截图</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:Timer ID="Timer1" runat="server" Interval="3000" Enabled="false" />
        <div style="display:none">
            <asp:TextBox ID="txtID" runat="server" /><asp:TextBox ID="txtType" runat="server" />
            <asp:TextBox ID="txtIsHD" runat="server" /><asp:TextBox ID="txtIndex" runat="server" />
        </div>
        截图时间(秒): <asp:TextBox ID="txtTime" runat="server" Text="3" />
        <asp:Button ID="btnPrint" runat="server" Text="截图" />
        <div>
            <asp:Repeater ID="Repeater1" runat="server">
                <ItemTemplate>
                    <span>
                        <img src="<%# FileServer.Domain & "Images/" & Container.DataItem %>" alt="" width="120" />
                        <asp:LinkButton ID="lbSet" runat="server" CommandName="Set" CommandArgument="<%# Container.DataItem %>">设为封面</asp:LinkButton>
                        <asp:LinkButton ID="lbDel" runat="server" CommandName="Del" CommandArgument="<%# Container.DataItem %>" OnClientClick="return confirm('确定删除？');">删除</asp:LinkButton>
                    </span>
                </ItemTemplate>
            </asp:Repeater>
        </div>
    </form>
</body>
</html>
