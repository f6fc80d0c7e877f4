<%@ Application Inherits="PassAuth.Global" %>
