<%@ WebHandler Language="VB" Class="Zenvanex.Website.jinDu" %>
