<%@ Page AutoEventWireup="false" Inherits="EmployeeStatus.myStatus" %>
<html>
<head><title>My Status</title></head>
<body>
<h1><asp:Label id="Label1" runat="server">My Status</asp:Label></h1>
<form runat="server">
<p><asp:Label id="Label2" runat="server">Name</asp:Label><br><asp:TextBox id="TextBoxName" runat="server" /></p>
<p><asp:Label id="Label3" runat="server">Currently</asp:Label><br>
<asp:DropDownList id="DropDownListCurrently" runat="server">
<asp:ListItem>In the office</asp:ListItem>
<asp:ListItem>Out of the office</asp:ListItem>
<asp:ListItem>Working from home</asp:ListItem>
<asp:ListItem>On leave</asp:ListItem>
</asp:DropDownList></p>
<p>Back<br><asp:TextBox id="TextBoxBack" runat="server" /></p>
<p>How to reach me<br><asp:TextBox id="TextBoxReach" runat="server" /></p>
<p>Emergency contact<br><asp:TextBox id="TextBoxEmergency" runat="server" /></p>
<p>Last updated: <asp:Label id="LastUpdatedLabel" runat="server" /></p>
<asp:Button id="Button1" runat="server" Text="Save" />
</form>
</body>
</html>
