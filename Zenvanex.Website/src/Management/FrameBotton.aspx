<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.FrameBotton" %>
<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title>Zenvanex</title>
</head>
<body>
    <p>Zenvanex</p>
</body>
</html>
