<%@ WebService Class="WebFarmServices" %>
