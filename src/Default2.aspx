<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="Default2.aspx.vb" Inherits="NortaZa.WebForm1" %>
<!DOCTYPE html>
<html>
<head><title>My IP address</title></head>
<body>
    <form id="form1" runat="server"></form>
</body>
</html>
