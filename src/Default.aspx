<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="Default.aspx.vb" Inherits="NortaZa._Default" %>
<!DOCTYPE html>
<html>
<head><title>Specials</title></head>
<body>
    <form id="form1" runat="server">
        <asp:Repeater ID="myRepeaterUL" runat="server">
            <HeaderTemplate><ul></HeaderTemplate>
            <ItemTemplate>
                <li><a href="<%# Eval("URL") %>"><%# Eval("Desc") %></a> <%# Eval("Dates") %> <%# Eval("BasePrice") %> <%# Eval("Tax") %> <%# Eval("Rating") %></li>
            </ItemTemplate>
            <FooterTemplate></ul></FooterTemplate>
        </asp:Repeater>
    </form>
</body>
</html>
