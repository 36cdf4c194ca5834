<%@ WebHandler Language="VB" Class="Zenvanex.Website.allhdListPage" %>
