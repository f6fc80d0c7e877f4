<%@ Page AutoEventWireup="false" Inherits="AuthSample.WebForm1" %>
