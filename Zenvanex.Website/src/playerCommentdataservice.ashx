<%@ WebHandler Language="VB" Class="Zenvanex.Website.CommentHandler" %>
