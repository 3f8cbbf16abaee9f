<%-- Stand-in for the vendor's EvdaNos headline service; its class is StandIns.EvdaNosService in Stubs.dll. --%>
<%@ WebService Class="StandIns.EvdaNosService" %>
