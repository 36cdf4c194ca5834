<%@ WebHandler Language="VB" Class="Zenvanex.Website.AmlPage" %>
