<%@ WebHandler Language="VB" Class="Zenvanex.Website.Login1" %>
