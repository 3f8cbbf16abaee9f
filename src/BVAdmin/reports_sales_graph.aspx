<%@ Page AutoEventWireup="false" Inherits="reports_sales_graph" %>
