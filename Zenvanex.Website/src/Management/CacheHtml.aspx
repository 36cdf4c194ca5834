<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.CacheHtml" %>
<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title>生成静态页</title>
</head>
<body>
    <form id="form1" runat="server">
        <h3>生成静态页 <asp:Label ID="Label1" runat="server" /> <span id="progress"></span></h3>
        <table border="1" cellspacing="0" cellpadding="3">
            <tr><td>首页</td><td><asp:ImageButton ID="imgBtn_Index" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布首页" />
                <asp:ImageButton ID="imgBtn_HDIndex" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布高清首页" /></td></tr>
            <tr><td>频道列表</td><td><asp:ImageButton ID="imgBtn_ChannelsAll" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布频道列表" />
                <asp:ImageButton ID="imgBtn_HDChannelsAll" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布高清频道列表" /></td></tr>
            <tr><td>专辑列表</td><td><asp:ImageButton ID="imgBtn_AlbumsAll" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布专辑列表" />
                <asp:ImageButton ID="imgBtn_AlbumsHDAll" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布高清专辑列表" /></td></tr>
            <tr><td>所有视频</td><td><asp:ImageButton ID="imgBtn_AllVedios" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布所有视频列表" />
                <asp:ImageButton ID="imgBtn_AllHDVedios" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布所有高清视频列表" /></td></tr>
            <tr><td>其他页</td><td><asp:ImageButton ID="imgBtn_AllOtherSystem" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布其他系统模板页" />
                <asp:LinkButton ID="imgBtn_ALLALL" runat="server">发布全部</asp:LinkButton></td></tr>
            <tr><td>列表页</td><td><asp:ImageButton ID="imgBtn_ListAll" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布全部列表页" />
                <asp:DropDownList ID="ddl_channel" runat="server" />
                <asp:ImageButton ID="imgBtn_List" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布该频道列表页" /></td></tr>
            <tr><td>播放页</td><td><asp:ImageButton ID="imgBtn_PlayerAll" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布全部播放页" />
                视频ID <asp:TextBox ID="txt_PlayerID" runat="server" />
                <asp:ImageButton ID="imgBtn_PlayerID" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="按ID发布" /><br />
                日期 <input type="text" id="txt_StartDate" runat="server" /> 到 <input type="text" id="txt_EndData" runat="server" />
                <asp:ImageButton ID="imgBtn_PlayerDate" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="按日期发布" /><br />
                <asp:DropDownList ID="ddl_PlayerChannel" runat="server" />
                <asp:ImageButton ID="imgBtn_PlayerChannel" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="按频道发布" /></td></tr>
            <tr><td>高清列表页</td><td><asp:ImageButton ID="imgBtn_HDList" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布全部高清列表页" />
                <asp:DropDownList ID="ddl_HDListChannel" runat="server" />
                <asp:ImageButton ID="imgBtn_HDListChannel" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布该频道高清列表页" /></td></tr>
            <tr><td>高清播放页</td><td><asp:ImageButton ID="imgBtn_HDPlayerAll" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布全部高清播放页" />
                视频ID <asp:TextBox ID="txt_HDPlayerID" runat="server" />
                <asp:ImageButton ID="imgBtn_HDPlayerID" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="按ID发布" /><br />
                日期 <input type="text" id="txt_StartDate_HDPlayer" runat="server" /> 到 <input type="text" id="txt_EndData_HDPlayer" runat="server" />
                <asp:ImageButton ID="imgBtn_HDPlayerDate" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="按日期发布" /><br />
                <asp:DropDownList ID="ddl_HDPlayerChannel" runat="server" />
                <asp:ImageButton ID="imgBtn_HDPlayerChannel" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="按频道发布" /></td></tr>
            <tr><td>用户主页</td><td><asp:ImageButton ID="imgBtn_UserAll" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布全部用户主页" />
                用户名 <input type="text" id="txt_UserID" runat="server" />
                <asp:ImageButton ID="imgBtn_UserID" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="按用户发布" /><br />
                日期 <input type="text" id="txt_startDate_User" runat="server" /> 到 <input type="text" id="txt_endDate_User" runat="server" />
                <asp:ImageButton ID="imgBtn_UserDate" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="按日期发布" /></td></tr>
            <tr><td>专辑内容页</td><td><asp:ImageButton ID="imgBtn_AlbumAll" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布全部专辑内容页" />
                <asp:DropDownList ID="ddl_Album" runat="server" />
                <asp:ImageButton ID="imgBtn_AlbumByID" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布该专辑" /></td></tr>
            <tr><td>高清专辑内容页</td><td><asp:ImageButton ID="imgBtn_AlbumHDAll" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布全部高清专辑内容页" />
                <asp:DropDownList ID="ddl_AlbumHD" runat="server" />
                <asp:ImageButton ID="imgBtn_AlbumHDByID" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布该高清专辑" /></td></tr>
            <tr><td>自定义模板</td><td><asp:ImageButton ID="imgBtn_Templates" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布全部自定义模板" />
                <asp:DropDownList ID="ddl_Template" runat="server" />
                <asp:ImageButton ID="imgBtn_TemplateByID" runat="server" ImageUrl="~/Skins/default/images/nothing.jpg" AlternateText="发布该模板" /></td></tr>
        </table>
    </form>
    <script type="text/javascript">
        // While a publish runs (a button posts the form), the progress of jinDu.ashx.
        document.getElementById("form1").onclick = function (e) {
            var t = e.target;
            if (t.type != "image" && t.tagName != "A") return;
            setInterval(function () {
                var x = new XMLHttpRequest();
                x.open("GET", "/jinDu.ashx?t=" + new Date().getTime(), true);
                x.onload = function () { document.getElementById("progress").textContent = "进度 " + x.responseText + "%"; };
                x.send();
            }, 500);
        };
    </script>
</body>
</html>
