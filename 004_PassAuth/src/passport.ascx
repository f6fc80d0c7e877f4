<%@ Control AutoEventWireup="false" Inherits="PassAuth.passport" %>
