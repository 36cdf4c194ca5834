<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website._Default1" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Frameset//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-frameset.dtd">
<html>
<head>
    <meta charset="utf-8" />
    <title>后台管理</title>
</head>
<frameset rows="60,*,30">
    <frame src="FrameTop.aspx" name="FrameTop" scrolling="no" />
    <frameset cols="200,*">
        <frame src="FrameLeft.aspx" name="FrameLeft" />
        <frame src="FrameMain.aspx" name="FrameMain" />
    </frameset>
    <frame src="FrameBotton.aspx" name="FrameBotton" scrolling="no" />
</frameset>
</html>
