<%@ WebService Class="WebServices2" %>
