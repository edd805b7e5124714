<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="Thumbs.aspx.vb" Inherits="ThumbsDbViewer_VBDemo.Thumbs" %>
<html>
<body>
<form id="form1" runat="server"><asp:PlaceHolder ID="plcThumbs" runat="server" /></form>
</body>
</html>
