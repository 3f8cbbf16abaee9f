<%@ Page AutoEventWireup="false" %>
<html><head><title>Store Not Configured</title></head>
<body><h1>Store Not Configured</h1><p>The store has no working database connection yet.</p>
<p><a href="ConfigureDefault.aspx">Set up the database</a></p></body></html>
