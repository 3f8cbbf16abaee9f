<%@ Page AutoEventWireup="false" Inherits="affiliate1" %>
