<%@ Application Inherits="AuthSample.Global" %>
