<%@ Page AutoEventWireup="false" Inherits="PayPal" %>
