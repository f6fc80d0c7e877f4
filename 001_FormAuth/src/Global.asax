<%@ Application Inherits="FormAuth.Global" %>
