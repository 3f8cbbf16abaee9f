<%-- Stand-in for the vendor's bug report service; its class is StandIns.GarbeTorBugReporterService in Stubs.dll. --%>
<%@ WebService Class="StandIns.GarbeTorBugReporterService" %>
