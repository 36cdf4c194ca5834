<%@ WebHandler Language="VB" Class="Zenvanex.Website.PageService" %>
