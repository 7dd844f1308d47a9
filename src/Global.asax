<%@ Application Inherits="EmployeeStatus.Global" %>
