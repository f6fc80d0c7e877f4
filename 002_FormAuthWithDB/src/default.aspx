<%@ Page AutoEventWireup="false" Inherits="FormAuthWithDB._default" %>
