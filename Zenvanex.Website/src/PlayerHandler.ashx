<%@ WebHandler Language="VB" Class="Zenvanex.Website.PlayerHandler" %>
