<%@ Control Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.PageControl" %>
<div class="pager">
    <a href="<%= PageUrl(1) %>">首页</a>
    <a href="<%= PageUrl(PageIndex - 1) %>">上一页</a>
    第 <%= PageIndex %> / <%= Math.Max(PageCount, 1) %> 页
    <a href="<%= PageUrl(PageIndex + 1) %>">下一页</a>
    <a href="<%= PageUrl(PageCount) %>">尾页</a>
</div>
