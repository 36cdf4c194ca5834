<%@ WebHandler Language="VB" Class="Zenvanex.Website.GetConfig" %>
