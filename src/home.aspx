<%@ Page AutoEventWireup="false" Inherits="EmployeeStatus.WebForm1" %>
<html>
<head><title>Employee Status</title></head>
<body>
<h1><asp:Label id="Label1" runat="server">Employee Status</asp:Label></h1>
<p><asp:Label id="Label2" runat="server">Set where you are and how to reach you, and see your colleagues' statuses.</asp:Label></p>
<p><asp:HyperLink id="HyperLink1" runat="server" NavigateUrl="myStatus.aspx">My Status</asp:HyperLink></p>
<p><asp:HyperLink id="HyperLink2" runat="server" NavigateUrl="othersStatus.aspx">Others' Status</asp:HyperLink></p>
</body>
</html>
