<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/User.Master" Inherits="Zenvanex.Website.Member" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>个人空间</h3>
    <% If Not EnableAutenticated Then %><p><a href="AddMessage.aspx?UserName=<%= Server.UrlEncode(Request.Params("UserName")) %>">发短消息</a></p><% End If %>
    <p>
        <asp:LinkButton ID="LinkButton1" runat="server">全部</asp:LinkButton> |
        <asp:LinkButton ID="LinkButton2" runat="server">好友的视频</asp:LinkButton> |
        <asp:LinkButton ID="LinkButton3" runat="server">最新</asp:LinkButton> |
        <asp:LinkButton ID="LinkButton4" runat="server">最多播放</asp:LinkButton> |
        <asp:LinkButton ID="LinkButton5" runat="server">最多评论</asp:LinkButton> |
        <asp:LinkButton ID="LinkButton6" runat="server">最新专辑</asp:LinkButton> |
        <asp:LinkButton ID="LinkButton7" runat="server">最热专辑</asp:LinkButton>
    </p>
    <asp:Repeater ID="Repeater1" runat="server">
        <ItemTemplate>
            <div>
                <a href="<%# Zenvanex.Output.Items.Cache_New.GetPagePath(Eval("ID").ToString()) %>"><img src="<%# getImgPath(Eval("AlbumID").ToString()) %>" alt="" width="120" /></a>
                <%# Eval("Name") %> | <%# Eval("UserName") %> | <%# Eval("UploadDate") %> | 播放 <%# Eval("TotalView") %> | 评论 <%# Eval("CommentCount") %>
            </div>
        </ItemTemplate>
    </asp:Repeater>
    <zv:PageControl ID="page2" runat="server" />
</asp:Content>
