<%@ WebHandler Language="VB" Class="Zenvanex.Website.ChanListPage" %>
