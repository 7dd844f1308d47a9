<%@ Page AutoEventWireup="false" Inherits="EmployeeStatus.othersStatus" %>
<html>
<head><title>Others' Status</title></head>
<body>
<h1><asp:Label id="Label1" runat="server">Others' Status</asp:Label></h1>
<asp:Label id="Label2" runat="server" />
</body>
</html>
