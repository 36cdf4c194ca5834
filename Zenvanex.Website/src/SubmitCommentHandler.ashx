<%@ WebHandler Language="VB" Class="Zenvanex.Website.SubmitCommentHandler" %>
