<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.FrameLeft" %>
<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title>菜单</title>
</head>
<body>
    <ul>
        <li><a href="/Management/CacheHtml.aspx" target="FrameMain">生成静态页</a></li>
        <li><a href="/Management/DT_CountList.aspx" target="FrameMain">统计</a></li>
        <li><a href="/Management/LogList.aspx" target="FrameMain">日志</a></li>
        <li><a href="/Management/RoleList.aspx" target="FrameMain">角色</a></li>
        <li><a href="/Management/Userlist.aspx" target="FrameMain">用户</a></li>
        <li><a href="/Management/Media/MediaList.aspx" target="FrameMain">视频</a></li>
        <li><a href="/Management/Comment/Commentlist.aspx" target="FrameMain">评论</a></li>
        <li><a href="/Management/MediaAdsList.aspx" target="FrameMain">广告</a></li>
        <li><a href="/Management/MediaChannelsList.aspx" target="FrameMain">频道</a></li>
        <li><a href="/Management/MediaAlbums/MediaAlbumsList.aspx" target="FrameMain">专辑</a></li>
    </ul>
</body>
</html>
