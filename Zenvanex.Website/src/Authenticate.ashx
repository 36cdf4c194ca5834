<%@ WebHandler Language="VB" Class="Zenvanex.Website.Authenticate" %>
