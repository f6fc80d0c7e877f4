<%@ Page AutoEventWireup="false" Inherits="FormAuth._default" %>
