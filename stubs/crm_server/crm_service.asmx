<%@ WebService Class="CrmServer.Crm_Service" %>
