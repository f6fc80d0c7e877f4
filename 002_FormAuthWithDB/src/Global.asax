<%@ Application Inherits="FormAuthWithDB.Global" %>
