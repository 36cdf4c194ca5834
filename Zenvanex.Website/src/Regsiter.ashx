<%@ WebHandler Language="VB" Class="Zenvanex.Website.Regsiter" %>
